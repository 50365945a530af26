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

        ''' <summary>Removes the rows that Filtro (a condition on the book's columns) selects; AuditaNET's user window (xANC220010) clears a user's rows before saving the checked ones.</summary>
        Public Function DeleteByUser(ByVal Filtro As String) As Integer
            Return dq.DeleteByUser(Filtro)
        End Function

        ''' <summary>Inserts a new row (Id 0) or rewrites a stored one.</summary>
        Public Function Save(ByVal Info As CLS_UserSucursalInfo) As Integer
            If Info.Id > 0 Then Return dq.Update(Info)
            Return dq.Insert(Info)
        End Function

        Public Const BookTemplateVersion As String = "1.0.0.0"

        ''' <summary>The book CLS_UserSucursalDAO reads and writes, with a template of its fields.</summary>
        Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
            Return CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.Build(AssemblyName, CLS_UserSucursalDAO.m_BookNamePrefix, CLS_UserSucursalDAO.m_BookNamePrefix, BookTemplateVersion, CLS_UserSucursalDAO.m_BookNamePrefix, {
                ("AsignadoAUsuario", "AsignadoAUsuario", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False),
                ("Sucursal", "Sucursal", CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields.TYPE_String, 250, False)})
        End Function

    Public Property ConnectionString As String
        Get
            Return dq.ConnectionString
        End Get
        Set(value As String)
            dq.ConnectionString = value
        End Set
    End Property

    End Class

End Namespace
