Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Guardata
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Business

    ''' <summary>
    ''' The records of one of the Guardata program's settings books (web service, multi-company, import procedures),
    ''' for which the first commit holds no data class: each a document of the book, its columns the entity's.
    ''' </summary>
    Friend Class CLS_GuardataSettingsBook(Of T As New)
        Inherits CoreFoundation.Common.DataLayer.CLS_BookDAL(Of T)

        Private ReadOnly Name As String

        Public Sub New(ByVal BookName As String)
            Name = BookName
        End Sub

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return Name
            End Get
        End Property

        ''' <summary>Inserts the record when it has no number, else updates it; returns its number.</summary>
        Public Function Save(ByVal Entity As T, ByVal Id As Integer) As Integer
            If Id > 0 Then
                UpdateRecord(Entity)
                Return Id
            End If
            Return InsertRecord(Entity)
        End Function

        ''' <summary>The book's rows with their number (NUM_DOC) that meet the condition on @Value.</summary>
        Public Function Rows(ByVal Condition As String, ByVal Value As Object) As DataTable
            Return SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}] WHERE {1}", Table(), Condition), New Hashtable From {{"@Value", Value}}, ConnectionString, 0)
        End Function
    End Class

    Partial Public Class CLS_gConfiguracionWS_BAL

        Private ReadOnly dq As New CLS_GuardataSettingsBook(Of CLS_gConfiguracionWS_Info)(BookName)

        ''' <summary>The web service's settings: the book's first record, Nothing when it holds none.</summary>
        Public Function GetEntityObject() As CLS_gConfiguracionWS_Info
            Return dq.GetAll().FirstOrDefault()
        End Function

        Public Function Save(ByVal Info As CLS_gConfiguracionWS_Info) As Integer
            Return dq.Save(Info, Info.Id)
        End Function

    End Class

    Partial Public Class CLS_gConfigMultiempresa_BAL

        Private ReadOnly dq As New CLS_GuardataSettingsBook(Of CLS_gConfigMultiempresa_Info)(BookName)

        ''' <summary>Every project linked to a company's folder.</summary>
        Public Function GetAllEntityObject() As List(Of CLS_gConfigMultiempresa_Info)
            Return dq.GetAll()
        End Function

        ''' <summary>Deletes every link; the window writes the whole list again after it.</summary>
        Public Sub Delete()
            For Each Info As CLS_gConfigMultiempresa_Info In dq.GetAll()
                dq.DeleteRecord(Info.Id)
            Next
        End Sub

        Public Function Save(ByVal Info As CLS_gConfigMultiempresa_Info) As Integer
            Return dq.Save(Info, Info.Id)
        End Function

    End Class

    Partial Public Class CLS_Conf_Import_SPBAL

        Private ReadOnly dq As New CLS_GuardataSettingsBook(Of CLS_Conf_Import_SPInfo)(BookName)

        ''' <summary>The saved connections of one kind (multi-company or not), with their number (NUM_DOC).</summary>
        Public Function GetEntityObjectList(ByVal MultiEmpresa As Boolean) As DataTable
            Return dq.Rows("[MultiEmpresa] = @Value", MultiEmpresa)
        End Function

        ''' <summary>The FenreVik cancellation connections (those naming a cancellations table) of one kind (MultiEmpresa 1: multi-company), with their number.</summary>
        Public Function GetEntityObjectListCancelados(ByVal MultiEmpresa As Integer) As DataTable
            Return dq.Rows("[MultiEmpresa] = @Value AND ISNULL([TablaCancelaciones], '') <> ''", MultiEmpresa = 1)
        End Function

        Public Function Save(ByVal Info As CLS_Conf_Import_SPInfo) As Integer
            Return dq.Save(Info, Info.Id)
        End Function

        Public Function Delete(ByVal Id As Integer) As Integer
            Return dq.DeleteRecord(Id)
        End Function

    End Class

End Namespace
