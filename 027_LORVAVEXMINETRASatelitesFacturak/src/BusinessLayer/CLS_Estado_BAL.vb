Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the states catalogue: each call is handed on to CLS_Estado_DAL.
    ''' </summary>
    Public Class CLS_Estado_BAL

        Private dq As New CLS_Estado_DAL

    End Class

End Namespace
