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
    End Class
End Namespace
