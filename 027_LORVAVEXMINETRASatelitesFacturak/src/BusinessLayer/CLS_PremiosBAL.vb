Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the prizes retention complement: each call is handed on to CLS_Premios_DAL.
    ''' </summary>
    Public Class CLS_PremiosBAL

        Private dq As New CLS_Premios_DAL

    End Class

End Namespace
