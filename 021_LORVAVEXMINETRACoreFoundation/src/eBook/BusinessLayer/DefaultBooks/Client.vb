Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.DefaultBooks
    ''' <summary>The clients' book (eClient), its structure and its default integrator.</summary>
    Public Class Client
        Inherits CLS_BaseDefaultBook

        Public Const BookName As String = "eClient"
        Public Const TemplateVersion As String = "4.2.0.2"
        Public Const DefaultIntegradorCode As String = "eIntegradorClientes"

        Private ReadOnly m_DataLayer As New CLS_ClientDAL

        Public Overrides ReadOnly Property Book_Name As String
            Get
                Return BookName
            End Get
        End Property

        ''' <summary>The clients' fields have no helps.</summary>
        Public Overrides Sub VerifyHelpinFields()
        End Sub

        Public Function GetClientsBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Clientes", TemplateVersion, "clientImg", PartyFields)
        End Function

        ''' <summary>The client with this RFC, or Nothing.</summary>
        Public Function GetClient(ByVal Rfc As String) As CLS_ClientInfo
            Return m_DataLayer.GetByRfc(Rfc)
        End Function

        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Return DefaultBookStructure.GetOrCreateIntegrador(DefaultIntegradorCode, BookName, "Integrador Clientes", "Integrador default del sistema para ver Clientes.")
        End Function
    End Class
End Namespace
