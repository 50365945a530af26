Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>Accounting policy (póliza) configurations, kept in the policy book.</summary>
    Public Class CLS_PolicyDAL
        Inherits CLS_BookDAL(Of CLS_PolicyConfigInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return New eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL().BookName
            End Get
        End Property

        Public Function GetAllConfigurations() As List(Of CLS_PolicyConfigInfo)
            Return GetAll()
        End Function

        Public Function GetPolicyInfo(ByVal ConfigId As Integer) As CLS_PolicyConfigInfo
            Return GetById(ConfigId)
        End Function

        Public Function GetPolicyInfo(ByVal Code As String) As CLS_PolicyConfigInfo
            Return Record(Column("Code") & " = @p0", Code)
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return HelpTable("Code", "Name")
        End Function

        Public Function Insert(ByVal PolicyConfigInfo As CLS_PolicyConfigInfo) As Integer
            Return InsertRecord(PolicyConfigInfo)
        End Function

        Public Function Update(ByVal PolicyConfigInfo As CLS_PolicyConfigInfo) As Integer
            Return UpdateRecord(PolicyConfigInfo)
        End Function

        ''' <summary>
        ''' The live documents of the policy's book grouped by its group fields, with how many
        ''' documents each group holds.
        ''' </summary>
        Public Function GetGroupHelpDocuments(ByVal PolicyConfigInfo As CLS_PolicyConfigInfo, ByVal PolicyFieldList As List(Of CLS_PolicyFieldConfigInfo)) As DataTable
            Dim Groups As List(Of String) = PolicyFieldList.Where(Function(f) f.IsGroup).Select(Function(f) "[" & f.FieldName & "]").ToList()
            Dim Table As String = Functions.GetHeaderTableName(PolicyConfigInfo.BookId, ConnectionString)
            Dim Sql As String = String.Format("SELECT {1}COUNT(*) AS [Documentos] FROM [{0}] WHERE COALESCE([{2}], 0) = 0", Table, String.Concat(Groups.Select(Function(g) g & ", ")), Functions.StatusField)
            If Groups.Count > 0 Then Sql &= " GROUP BY " & String.Join(", ", Groups)
            Return GetTable(ConnectionString, Sql)
        End Function
    End Class
End Namespace
