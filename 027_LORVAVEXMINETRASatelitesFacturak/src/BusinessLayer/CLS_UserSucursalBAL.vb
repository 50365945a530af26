Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.LOGIC
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the branches each user may use: each call is handed on to CLS_UserSucursalDAO.
    ''' </summary>
    Public Class CLS_UserSucursalBAL

        Private dq As New CLS_UserSucursalDAO

        Public Function GetUserSucursal(ByVal Filtro As String) As List(Of CLS_UserSucursalInfo)
            Return dq.GetUserSucursal(Filtro)
        End Function

    End Class

End Namespace
