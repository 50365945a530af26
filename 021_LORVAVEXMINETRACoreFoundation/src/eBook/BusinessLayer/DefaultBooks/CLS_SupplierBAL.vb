Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>The suppliers' book (eSupplier), its structure and its default integrator.</summary>
    Public Class CLS_SupplierBAL
        Inherits CLS_BaseDefaultBook

        Public Const BookName As String = "eSupplier"
        Public Const TemplateVersion As String = "4.2.0.2"
        Public Const DefaultIntegradorCode As String = "eIntegradorProveedores"

        Private ReadOnly m_DataLayer As New CLS_SupplierDAL

        Public Overrides ReadOnly Property Book_Name As String
            Get
                Return BookName
            End Get
        End Property

        ''' <summary>The suppliers' fields have no helps.</summary>
        Public Overrides Sub VerifyHelpinFields()
        End Sub

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Proveedores", TemplateVersion, "supplierImg", PartyFields)
        End Function

        ''' <summary>The supplier with this RFC, or Nothing.</summary>
        Public Function GetEntityObjectByRfc(ByVal Rfc As String) As CLS_SupplierInfo
            Return m_DataLayer.GetByRfc(Rfc)
        End Function

        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Return DefaultBookStructure.GetOrCreateIntegrador(DefaultIntegradorCode, BookName, "Integrador Proveedores", "Integrador default del sistema para ver Proveedores.")
        End Function

        Public Const SupplierUsersBookName As String = "eSupplierUser"

        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        ''' <summary>The suppliers matching every property the filter sets (read outside the caller's transaction).</summary>
        Public Function FindBy(ByVal Filter As CLS_SupplierInfo, Optional ByVal Transaction As Object = Nothing) As List(Of CLS_SupplierInfo)
            Return m_DataLayer.Search(Filter)
        End Function

        ''' <summary>Updates the supplier, or stores it when it has no number yet; returns its number.</summary>
        Public Function Save(ByVal SupplierInfo As CLS_SupplierInfo) As Integer
            If SupplierInfo.Id > 0 Then
                m_DataLayer.UpdateRecord(SupplierInfo)
                Return CInt(SupplierInfo.Id)
            End If
            Return m_DataLayer.InsertRecord(SupplierInfo)
        End Function

        ''' <summary>The book of the suppliers' users (eSupplierUser): the contacts' structure under that name.</summary>
        Public Function GetBookStructureSupplierUsers(ByVal AssemblyName As String) As CLS_BookStructure
            Dim Users As CLS_BookStructure = New EndUser().GetEndUserBookStructure(AssemblyName)
            Users.Book.Name = SupplierUsersBookName
            Users.Book.HeaderTableName = SupplierUsersBookName
            Users.Book.Description = "Usuarios de los proveedores"
            Users.Template.Description = SupplierUsersBookName
            Return Users
        End Function
    End Class
End Namespace
