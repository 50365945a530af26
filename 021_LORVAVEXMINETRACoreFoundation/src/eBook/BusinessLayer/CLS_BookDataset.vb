Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' The documents of a book that match a filter, as two tables to read and edit: HeaderTable
    ''' (one row per document) and DetailsTable (their lines). Update writes the changes back: a
    ''' new header row becomes a new document with the next number, and a new line goes to the
    ''' document whose row_guid its parent_row_guid names (or whose Num_Doc it carries).
    ''' The filter is a condition on the header table, or a whole SELECT statement.
    ''' </summary>
    Public Class CLS_BookDataset
        Public Const RowGuidColumn As String = "row_guid"
        Public Const ParentRowGuidColumn As String = "parent_row_guid"

        Public Property HeaderTable As DataTable
        Public Property DetailsTable As DataTable
        Public ReadOnly Property BookName As String
        Public ReadOnly Property ConnectionString As String

        Private Transact As CLS_SqlCommandWithTransaction
        Private ReadOnly HeaderName As String
        Private ReadOnly DetailName As String
        Private ReadOnly BookId As Integer

        Public Sub New(ByVal BookName As String)
            Me.New(BookName, CStr(Nothing), Nothing, Nothing)
        End Sub

        Public Sub New(ByVal BookName As String, ByVal Filter As String)
            Me.New(BookName, Filter, Nothing, Nothing)
        End Sub

        Public Sub New(ByVal BookName As String, ByVal Filter As String, ByVal Transaction As CLS_SqlCommandWithTransaction)
            Me.New(BookName, Filter, Transaction, Nothing)
        End Sub

        Public Sub New(ByVal BookId As Integer, ByVal Filter As String)
            Me.New(New CLS_Conf_Bloq().GetBook(BookId).Name, Filter, Nothing, Nothing)
        End Sub

        ''' <summary>OrderBy sorts the documents (empty: by number); Details False leaves the lines out.</summary>
        Public Sub New(ByVal BookId As Integer, ByVal Filter As String, ByVal OrderBy As String, ByVal Details As Boolean)
            Me.New(New CLS_Conf_Bloq().GetBook(BookId).Name, Filter, Nothing, Nothing, OrderBy, Details)
        End Sub

        Public Sub New(ByVal BookName As String, ByVal Filter As String, ByVal Transaction As CLS_SqlCommandWithTransaction, ByVal ConnectionString As String,
                       Optional ByVal OrderBy As String = Nothing, Optional ByVal Details As Boolean = True)
            Me.BookName = BookName
            Me.ConnectionString = If(String.IsNullOrEmpty(ConnectionString), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, ConnectionString)
            Transact = Transaction
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}
            HeaderName = Maestra.GetHeaderTableName(BookName)
            DetailName = Maestra.GetDetailTableName(BookName)
            BookId = New CLS_Conf_Bloq(Me.ConnectionString).GetBookId(BookName)

            Dim Sql As String
            If Filter IsNot Nothing AndAlso Filter.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                Sql = Filter
            Else
                Sql = String.Format("SELECT * FROM [{0}]", HeaderName)
                If Not String.IsNullOrWhiteSpace(Filter) Then Sql &= " WHERE " & Filter
                Sql &= " ORDER BY " & If(String.IsNullOrWhiteSpace(OrderBy), "[" & DocumentNumberField & "]", OrderBy)
            End If
            HeaderTable = Query(Sql)
            HeaderTable.TableName = HeaderName
            HeaderTable.Columns.Add(RowGuidColumn, GetType(Integer))

            If Details AndAlso SqlHelper.TableExists(DetailName, Me.ConnectionString) AndAlso HeaderTable.Columns.Contains(DocumentNumberField) Then
                Dim Numbers As IEnumerable(Of Integer) = From Row As DataRow In HeaderTable.Rows Where Not IsDBNull(Row(DocumentNumberField)) Select Convert.ToInt32(Row(DocumentNumberField))
                DetailsTable = Query(String.Format("SELECT * FROM [{0}] WHERE [{1}] IN ({2}) ORDER BY [{1}], [{3}]", DetailName, DocumentNumberField,
                                                   If(Numbers.Any(), String.Join(", ", Numbers), "NULL"), LineNumberField))
            Else
                DetailsTable = New DataTable
            End If
            DetailsTable.TableName = DetailName
            DetailsTable.Columns.Add(ParentRowGuidColumn, GetType(Integer))
            HeaderTable.AcceptChanges()
            DetailsTable.AcceptChanges()
        End Sub

        ''' <summary>Writes the changes as Update does, inside the caller's transaction.</summary>
        Public Function Update(ByVal Transaction As CLS_SqlCommandWithTransaction) As Integer
            Transact = Transaction
            Return Update()
        End Function

        ''' <summary>
        ''' Writes the changes of both tables: new, changed and removed documents and lines. Returns
        ''' the number of rows written.
        ''' </summary>
        Public Function Update() As Integer
            Dim Written As Integer = 0
            Dim NumberOfGuid As New Dictionary(Of Integer, Integer)
            For Each Row As DataRow In HeaderTable.Rows.Cast(Of DataRow)().ToList()
                Select Case Row.RowState
                    Case DataRowState.Added
                        Dim Number As Integer = Convert.ToInt32(Run(String.Format("SELECT COALESCE(MAX([{1}]), 0) + 1 FROM [{0}]", HeaderName, DocumentNumberField)))
                        Dim Values As New Dictionary(Of String, Object) From {{DocumentNumberField, Number}, {DocumentKeyField, Number}, {DataIdField, Number}, {BookIdField, BookId}, {StatusField, 0}}
                        AddColumns(Row, Values)
                        Insert(HeaderName, Values)
                        If HeaderTable.Columns.Contains(DocumentNumberField) Then Row(DocumentNumberField) = Number
                        If Not IsDBNull(Row(RowGuidColumn)) Then NumberOfGuid(Convert.ToInt32(Row(RowGuidColumn))) = Number
                        Written += 1
                    Case DataRowState.Modified
                        Dim Values As New Dictionary(Of String, Object)
                        AddColumns(Row, Values)
                        Written += Change(HeaderName, Values, Row(DocumentNumberField), Nothing)
                    Case DataRowState.Deleted
                        Dim Number As Object = Row(DocumentNumberField, DataRowVersion.Original)
                        If SqlHelper.TableExists(DetailName, ConnectionString) Then Run(String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", DetailName, DocumentNumberField), Number)
                        Run(String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", HeaderName, DocumentNumberField), Number)
                        Written += 1
                End Select
            Next
            For Each Row As DataRow In DetailsTable.Rows.Cast(Of DataRow)().ToList()
                Select Case Row.RowState
                    Case DataRowState.Added
                        Dim Number As Integer
                        If DetailsTable.Columns.Contains(DocumentNumberField) AndAlso Not IsDBNull(Row(DocumentNumberField)) Then
                            Number = Convert.ToInt32(Row(DocumentNumberField))
                        ElseIf Not IsDBNull(Row(ParentRowGuidColumn)) AndAlso NumberOfGuid.ContainsKey(Convert.ToInt32(Row(ParentRowGuidColumn))) Then
                            Number = NumberOfGuid(Convert.ToInt32(Row(ParentRowGuidColumn)))
                        Else
                            Throw New InvalidOperationException("Una línea nueva no indica a qué documento pertenece.")
                        End If
                        Dim Line As Integer = Convert.ToInt32(Run(String.Format("SELECT COALESCE(MAX([{2}]), 0) + 1 FROM [{0}] WHERE [{1}] = @p0", DetailName, DocumentNumberField, LineNumberField), Number))
                        Dim Values As New Dictionary(Of String, Object) From {{DocumentNumberField, Number}, {LineNumberField, Line}, {DocumentKeyField, Number}, {BookIdField, BookId}}
                        AddColumns(Row, Values)
                        Insert(DetailName, Values)
                        Written += 1
                    Case DataRowState.Modified
                        Dim Values As New Dictionary(Of String, Object)
                        AddColumns(Row, Values)
                        Written += Change(DetailName, Values, Row(DocumentNumberField), Row(LineNumberField))
                    Case DataRowState.Deleted
                        Run(String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0 AND [{2}] = @p1", DetailName, DocumentNumberField, LineNumberField),
                            Row(DocumentNumberField, DataRowVersion.Original), Row(LineNumberField, DataRowVersion.Original))
                        Written += 1
                End Select
            Next
            HeaderTable.AcceptChanges()
            DetailsTable.AcceptChanges()
            Return Written
        End Function

        ''' <summary>The row's own columns: not the numbering columns nor the two link columns.</summary>
        Private Shared Sub AddColumns(ByVal Row As DataRow, ByVal Values As Dictionary(Of String, Object))
            For Each Column As DataColumn In Row.Table.Columns
                If Column.ColumnName = RowGuidColumn OrElse Column.ColumnName = ParentRowGuidColumn Then Continue For
                If IsFixedColumn(Column.ColumnName, Row.Table.TableName) Then Continue For
                Values(Column.ColumnName) = Row(Column)
            Next
        End Sub

        Private Sub Insert(ByVal Table As String, ByVal Values As Dictionary(Of String, Object))
            Dim Names As List(Of String) = Values.Keys.ToList()
            Run(String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", Table, String.Join(", ", Names.Select(Function(n) "[" & n & "]")),
                              String.Join(", ", Enumerable.Range(0, Names.Count).Select(Function(i) "@p" & i.ToString()))), Values.Values.ToArray())
        End Sub

        Private Function Change(ByVal Table As String, ByVal Values As Dictionary(Of String, Object), ByVal Number As Object, ByVal Line As Object) As Integer
            If Values.Count = 0 Then Return 0
            Dim Names As List(Of String) = Values.Keys.ToList()
            Dim Parameters As New List(Of Object)(Values.Values) From {Number}
            Dim Sql As String = String.Format("UPDATE [{0}] SET {1} WHERE [{2}] = @p{3}", Table, String.Join(", ", Enumerable.Range(0, Names.Count).Select(Function(i) String.Format("[{0}] = @p{1}", Names(i), i))),
                                              DocumentNumberField, Names.Count)
            If Line IsNot Nothing Then
                Sql &= String.Format(" AND [{0}] = @p{1}", LineNumberField, Names.Count + 1)
                Parameters.Add(Line)
            End If
            Run(Sql, Parameters.ToArray())
            Return 1
        End Function

        ''' <summary>Runs the statement in the caller's transaction when there is one.</summary>

        ' The kinds of books and procedures the satellites open datasets of, and the columns and
        ' original field types those datasets name.
        Public Const NOMINA_BOOK_LABEL As String = "Nomina"

        Public Enum eBookTypes
            Regular
            Nomina
            ''' <summary>A plain book of records, as the satellites name a regular one.</summary>
            Recordset = Regular
        End Enum

        Public Enum ProcedureName
            procGetBooksGuardata
        End Enum

        Public NotInheritable Class Fields
            Public Const idGuardata As String = "idGuardata"
            Public Const CFDI_Id As String = "CFDI_Id"
            Public Const IdBookReference As String = "IdBookReference"
        End Class

        Public NotInheritable Class OriginalTypes
            Public Const AlphaNumericKey As String = "AlphaNumericKey"
            Public Const ImportQueryWizard As String = "ImportQueryWizard"
            Public Const InsertQueryWizard As String = "InsertQueryWizard"
            Public Const Jack As String = "Jack"
            Public Const Provider As String = "Provider"
            Public Const ProvidersProducts As String = "ProvidersProducts"
            Public Const QRCode As String = "QRCode"
            Public Const account As String = "account"
            Public Const complement As String = "complement"
            Public Const product As String = "product"
            Public Const report As String = "report"
            Public Const subset As String = "subset"
        End Class

        ''' <summary>The documents of a book of that kind (all kinds are read alike).</summary>
        Public Sub New(ByVal BookName As String, ByVal BookType As eBookTypes, ByVal Transaction As CLS_SqlCommandWithTransaction, ByVal ConnectionString As String)
            Me.New(BookName, CStr(Nothing), Transaction, ConnectionString)
        End Sub

        ''' <summary>The rows the stored procedure returns, as the header table (Executor names the way procedures are run: EXEC).</summary>
        Public Sub New(ByVal Executor As String, ByVal Procedure As ProcedureName)
            ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            HeaderTable = Query(String.Format("EXEC [{0}]", Procedure.ToString()))
        End Sub
        Private Function Run(ByVal Sql As String, ByVal ParamArray Values As Object()) As Object
            If Transact Is Nothing Then Return Common.DataLayer.ModDataHelper.GetValue(ConnectionString, Sql, Values)
            Using Command As New SqlCommand(Sql, Transact.Connection, Transact.Transaction)
                AddParameters(Command, Values)
                Return Command.ExecuteScalar()
            End Using
        End Function

        Private Function Query(ByVal Sql As String) As DataTable
            If Transact Is Nothing Then Return Common.DataLayer.ModDataHelper.GetTable(ConnectionString, Sql)
            Using Command As New SqlCommand(Sql, Transact.Connection, Transact.Transaction), Adapter As New SqlDataAdapter(Command)
                Dim Result As New DataTable
                Adapter.Fill(Result)
                Return Result
            End Using
        End Function

        Private Shared Sub AddParameters(ByVal Command As SqlCommand, ByVal Values As Object())
            For i As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@p" & i.ToString(), If(Values(i), DBNull.Value))
            Next
        End Sub
    End Class
End Namespace
