Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>The CRM lists (table CRM_LISTCATALOG): books whose documents hang from a document of a master book.</summary>
    Public NotInheritable Class CLS_CRM_LISTCATALOG
        Public Const TableName As String = "CRM_LISTCATALOG"

        Private Sub New()
        End Sub

        Private Shared ReadOnly Property Connection As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        ''' <summary>Whether the book is a CRM list.</summary>
        Public Shared Function isCRMList(ByVal ListId As Integer) As Boolean
            Return Convert.ToInt32(GetValue(Connection, String.Format("SELECT COUNT(*) FROM [{0}] WHERE [ListBookId] = @p0", TableName), ListId)) > 0
        End Function

        ''' <summary>The master book of the list, or 0 when it has none.</summary>
        Public Shared Function GetCRMMasterBookId(ByVal ListId As Integer) As Integer
            Dim Value As Object = GetValue(Connection, String.Format("SELECT [MasterBookId] FROM [{0}] WHERE [ListBookId] = @p0", TableName), ListId)
            Return If(Value Is Nothing OrElse IsDBNull(Value), 0, Convert.ToInt32(Value))
        End Function
    End Class

    ''' <summary>The fields of each CRM list and the book each comes from (table CRM_LISTMASTERFIELDS).</summary>
    Public NotInheritable Class CLS_CRM_LISTMASTERFIELDS
        Public Const TableName As String = "CRM_LISTMASTERFIELDS"

        Private Sub New()
        End Sub

        ''' <summary>The list's fields: columns FieldName and BookName.</summary>
        Public Shared Function GetFieldsInfo(ByVal ListId As Integer) As DataTable
            Return GetTable(PROCNASA.GLOBAL.CONFIG.SystemConnectionString, String.Format("SELECT [FieldName], [BookName] FROM [{0}] WHERE [ListBookId] = @p0", TableName), ListId)
        End Function
    End Class
End Namespace
