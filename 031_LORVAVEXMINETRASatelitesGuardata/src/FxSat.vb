' Declares the CFDI status filter: active, cancelled, or all.
Imports System.Data.Sql
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects


Public Class FxSat


    Enum eStatusCFDI As Integer
        Active = 1
        Cancelled = 0
        All = -1
    End Enum
End Class
