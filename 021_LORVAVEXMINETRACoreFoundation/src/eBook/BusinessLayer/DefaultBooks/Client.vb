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
            Return DefaultBookStructure.Build(AssemblyName, BookName, "Clientes", TemplateVersion, "clientImg", ClientFields)
        End Function

        ''' <summary>The client with this RFC, or Nothing.</summary>
        Public Function GetClient(ByVal Rfc As String) As CLS_ClientInfo
            Return m_DataLayer.GetByRfc(Rfc)
        End Function

        Public Function GetOrCreateDefaultIntegrador() As CLS_IntegradorConfigInfo
            Return DefaultBookStructure.GetOrCreateIntegrador(DefaultIntegradorCode, BookName, "Integrador Clientes", "Integrador default del sistema para ver Clientes.")
        End Function

        Public Property ConnectionString As String
            Get
                Return m_DataLayer.ConnectionString
            End Get
            Set(value As String)
                m_DataLayer.ConnectionString = value
            End Set
        End Property

        ''' <summary>The clients matching every property the filter sets (read outside the caller's transaction).</summary>
        Public Function FindBy(ByVal Filter As CLS_ClientInfo, Optional ByVal Transaction As Object = Nothing) As List(Of CLS_ClientInfo)
            Return m_DataLayer.Search(Filter)
        End Function

        ''' <summary>Updates the client, or stores it when it has no number yet; returns its number.</summary>
        Public Function Save(ByVal ClientInfo As CLS_ClientInfo) As Integer
            If ClientInfo.Id > 0 Then
                m_DataLayer.UpdateRecord(ClientInfo)
                Return CInt(ClientInfo.Id)
            End If
            Return m_DataLayer.InsertRecord(ClientInfo)
        End Function

        ''' <summary>The help that lists the clients by key and name.</summary>
        Public Shared Function GetOrCreateHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(BookName, "Ayuda Clientes", CLS_SupplierInfo.FieldName.Clave, CLS_SupplierInfo.FieldName.RazonSocial)
        End Function

        ''' <summary>The help that lists the clients by RFC and name.</summary>
        Public Shared Function GetOrCreateRFCHelp() As Integer
            Return DefaultBookStructure.GetOrCreateHelp(BookName, "Ayuda RFC Clientes", CLS_SupplierInfo.FieldName.RFC, CLS_SupplierInfo.FieldName.RazonSocial)
        End Function

        ''' <summary>Gives the clients' book the field of their ledger account (accounts receivable), when it lacks it.</summary>
        Public Shared Sub cxcCampo_CveCtaContable()
            DefaultBookStructure.EnsureField(BookName, "CveCtaContable", "Cuenta contable", CLS_InternalBook.m_FDString, 50)
        End Sub
    End Class
End Namespace
