Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.DataLayer.InternalBooks
    ''' <summary>
    ''' Tree views over books (book Book_TreeStructCfg): each names the book and the field that
    ''' holds a document's parent.
    ''' </summary>
    Public Class CLS_BookTreeStructCfg
        Inherits CLS_BookDAL(Of CLS_BookTreeStructCfgInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "Book_TreeStructCfg"
            End Get
        End Property

        Public Function GetEntityObject(ByVal Id As Integer) As CLS_BookTreeStructCfgInfo
            Return GetById(Id)
        End Function

        Public Function Insert(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Integer
            Return InsertRecord(TreeCfg)
        End Function

        Public Function Update(ByVal TreeCfg As CLS_BookTreeStructCfgInfo) As Integer
            Return UpdateRecord(TreeCfg)
        End Function

        Public Function Delete(ByVal Id As Integer) As Boolean
            Return DeleteRecord(Id) > 0
        End Function

        Public Function FindBy(ByVal TreeCfgInfo As CLS_BookTreeStructCfgInfo) As List(Of CLS_BookTreeStructCfgInfo)
            Return Search(TreeCfgInfo)
        End Function

        Public Function GetSimpleReport() As DataTable
            Return HelpTable("BookId", "Code", "Title", "ParentFieldName")
        End Function

        Public Function GetSimpleHelpTable() As DataTable
            Return HelpTable("Code", "Title")
        End Function

        ''' <summary>The live documents of the book: number, parent and the configured fields.</summary>
        Public Function GetSimpleTreeView(ByVal BookId As Integer, ByVal ParentFieldName As String, ByVal FieldCfg As List(Of CLS_BookTreeStructFieldInfo)) As DataTable
            Dim Fields As New List(Of String) From {"[" & Functions.DocumentNumberField & "]", "[" & ParentFieldName & "]"}
            If FieldCfg IsNot Nothing Then Fields.AddRange(FieldCfg.Select(Function(f) "[" & f.FieldName & "]").Distinct())
            Return GetTable(ConnectionString, String.Format("SELECT {1} FROM [{0}] WHERE COALESCE([{2}], 0) = 0 ORDER BY [{3}]",
                                                            Functions.GetHeaderTableName(BookId, ConnectionString), String.Join(", ", Fields), Functions.StatusField, Functions.DocumentNumberField))
        End Function

        ''' <summary>Writes each row's parent back into the book.</summary>
        Public Function UpdateTreeHierarchy(ByVal BookId As Integer, ByVal ParentFieldName As String, ByVal Rows() As DataRow) As Boolean
            Dim Table As String = Functions.GetHeaderTableName(BookId, ConnectionString)
            For Each Row As DataRow In Rows
                Execute(ConnectionString, String.Format("UPDATE [{0}] SET [{1}] = @p1 WHERE [{2}] = @p0", Table, ParentFieldName, Functions.DocumentNumberField), Row(Functions.DocumentNumberField), Row(ParentFieldName))
            Next
            Return True
        End Function
    End Class

    ''' <summary>The fields each tree view shows (book Book_TreeStructFields).</summary>
    Public Class CLS_BookTreeStructFields
        Inherits CLS_BookDAL(Of CLS_BookTreeStructFieldInfo)

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return "Book_TreeStructFields"
            End Get
        End Property

        Public Overloads Shared Function GetEntityObject(ByVal Id As Integer) As CLS_BookTreeStructFieldInfo
            Return New CLS_BookTreeStructFields().GetById(Id)
        End Function

        Public Shared Function Insert(ByVal FieldCfg As CLS_BookTreeStructFieldInfo) As Integer
            Return New CLS_BookTreeStructFields().InsertRecord(FieldCfg)
        End Function

        Public Shared Function Update(ByVal FieldCfg As CLS_BookTreeStructFieldInfo) As Integer
            Call New CLS_BookTreeStructFields().UpdateRecord(FieldCfg)
            Return FieldCfg.Id
        End Function

        Public Shared Function FindBy(ByVal FieldCfgInfo As CLS_BookTreeStructFieldInfo) As List(Of CLS_BookTreeStructFieldInfo)
            Return New CLS_BookTreeStructFields().Search(FieldCfgInfo)
        End Function

        ''' <summary>Removes the fields of the tree view.</summary>
        Public Shared Sub ClearPreviousFields(ByVal TreeCfgId As Integer)
            Dim Data As New CLS_BookTreeStructFields()
            Execute(Data.ConnectionString, String.Format("DELETE FROM [{0}] WHERE {1} = @p0", Data.Table(), Data.Column("TreeCfgId")), TreeCfgId)
        End Sub
    End Class
End Namespace
