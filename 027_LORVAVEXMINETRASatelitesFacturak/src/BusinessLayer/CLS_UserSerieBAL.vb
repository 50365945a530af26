Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the series each user may use: each call is handed on to CLS_UserSerieDAO.
    ''' </summary>
    Public Class CLS_UserSerieBAL

        Private dq As New CLS_UserSerieDAO

        Public Function GetUserSerie(ByVal Filtro As String) As List(Of EntityObjects.CLS_UserSerieInfo)
            Return dq.GetUserSerie(Filtro)
        End Function

    End Class

End Namespace
