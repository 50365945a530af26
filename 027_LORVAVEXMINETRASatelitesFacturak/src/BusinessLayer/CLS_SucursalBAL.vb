Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the branches (sucursales): each call is handed on to CLS_SucursalDAO.
    ''' </summary>
    Public Class CLS_SucursalBAL

        Private dq As New CLS_SucursalDAO

        Public Function GetSucursal(ByVal SucursalId As Integer) As CLS_SurcursalInfo
            Return dq.GetSucursal(SucursalId)
        End Function

        Public Function GetSucursales() As List(Of CLS_SurcursalInfo)
            Return dq.GetSucursales()
        End Function

    End Class

End Namespace
