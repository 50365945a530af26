Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer.InternalBooks
    ''' <summary>
    ''' A saved filter of a template (table TEMPLATE_FILTERS) with its conditions (table
    ''' TEMPLATE_FILTER_DETAIL, linked by FilterId).
    ''' </summary>
    Public Class CLS_TemplateFilters
        Public Const TableName As String = "TEMPLATE_FILTERS"
        Public Const DetailTableName As String = "TEMPLATE_FILTER_DETAIL"

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Property FilterId As Integer
        Public Property TemplateId As Integer
        Public Property FilterDescription As String = String.Empty
        Public Property FilterSelection As String = String.Empty
        Public Property ModifiedQuery As String = String.Empty
        Public Property FilterCollection As List(Of CLS_TemplateFilters_Detail)

        Public Sub New()
        End Sub

        ''' <summary>Loads the filter with its conditions.</summary>
        Public Sub New(ByVal FilterId As Integer)
            Dim Table As DataTable = GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [FilterId] = @p0", TableName), FilterId)
            If Table.Rows.Count = 0 Then Exit Sub
            Fill(Me, Table.Rows(0))
            FilterCollection = ToList(Of CLS_TemplateFilters_Detail)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [FilterId] = @p0 ORDER BY [Id]", DetailTableName), FilterId))
        End Sub

        Public Function Insert() As Integer
            FilterId = InsertEntity(ConnectionString, TableName, Me, "FilterId")
            SaveDetails()
            Return FilterId
        End Function

        Public Function Update() As Integer
            UpdateEntity(ConnectionString, TableName, Me, "FilterId")
            SaveDetails()
            Return FilterId
        End Function

        Private Sub SaveDetails()
            Execute(ConnectionString, String.Format("DELETE FROM [{0}] WHERE [FilterId] = @p0", DetailTableName), FilterId)
            If FilterCollection Is Nothing Then Exit Sub
            For Each Detail As CLS_TemplateFilters_Detail In FilterCollection
                Detail.Id = InsertEntity(ConnectionString, DetailTableName, Detail, "Id")
                Execute(ConnectionString, String.Format("UPDATE [{0}] SET [FilterId] = @p1 WHERE [Id] = @p0", DetailTableName), Detail.Id, FilterId)
            Next
        End Sub

        Private Shared ReadOnly Property Connection As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        Public Shared Function FilterisValidforTemplate(ByVal FilterId As Integer, ByVal TemplateId As Integer) As Boolean
            Return Convert.ToInt32(GetValue(Connection, String.Format("SELECT COUNT(*) FROM [{0}] WHERE [FilterId] = @p0 AND [TemplateId] = @p1", TableName), FilterId, TemplateId)) > 0
        End Function

        Public Shared Function FindBy(ByVal Filter As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
            Return ModDataHelper.FindBy(Connection, TableName, Filter).Select(Function(f) New CLS_TemplateFilters(f.FilterId)).ToList()
        End Function

        Public Shared Function GetSimpleHelpByTemplate(ByVal TemplateId As Integer) As DataTable
            Return GetTable(Connection, String.Format("SELECT [FilterId] AS [Id], [FilterDescription] AS [Descripcion] FROM [{0}] WHERE [TemplateId] = @p0 ORDER BY [FilterDescription]", TableName), TemplateId)
        End Function

        Public Shared Function GetSimpleHelpTable() As DataTable
            Return GetTable(Connection, String.Format("SELECT [FilterId] AS [Id], [FilterDescription] AS [Descripcion], [TemplateId] FROM [{0}] ORDER BY [FilterDescription]", TableName))
        End Function

        Public Shared Function GetFilterId(ByVal FilterDescription As String) As Integer
            Return Convert.ToInt32(GetValue(Connection, String.Format("SELECT [FilterId] FROM [{0}] WHERE [FilterDescription] = @p0", TableName), FilterDescription))
        End Function

        ''' <summary>The filters of library (common) templates, offered when a project is updated from a library.</summary>
        Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
            Return GetTable(Connection, String.Format("SELECT F.[FilterId] AS [Id], F.[FilterDescription] AS [Descripcion] FROM [{0}] F JOIN [{1}] T ON T.[Cve_Doc] = F.[TemplateId] WHERE T.[Common_Template] <> 0 ORDER BY F.[FilterDescription]",
                                                     TableName, CLS_Template.TableName))
        End Function
    End Class
End Namespace
