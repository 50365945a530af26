Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace eBook.BusinessLayer
    ''' <summary>
    ''' One document of a book: its header row (dtEnc) and its lines (dtDet), as the book's header
    ''' and detail tables hold them. SetNumDocto loads a document, or with 0 starts a new one; Save
    ''' writes it back (a new document gets the next number) and Delete removes it.
    ''' </summary>
    Public Class CLS_Book_Document
        Public Property Book As CLS_BookInfo
        Public Property ConnectionString As String
        ''' <summary>The number (Num_Doc) of the document held; 0 for a new one.</summary>
        Public Property NumDocto As Integer
        Public Property dtEnc As DataTable
        Public Property dtDet As DataTable

        Public Sub New()
        End Sub

        Public Sub New(ByVal Book As CLS_BookInfo)
            Me.Book = Book
        End Sub

        Public Sub New(ByVal Book As CLS_BookInfo, ByVal ConnectionString As String)
            Me.Book = Book
            Me.ConnectionString = ConnectionString
        End Sub

        Private ReadOnly Property Connection As String
            Get
                Return If(String.IsNullOrEmpty(ConnectionString), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, ConnectionString)
            End Get
        End Property

        ''' <summary>The book's header table.</summary>
        Public ReadOnly Property HeaderTable As String
            Get
                Return New CLS_MAESTRA With {.ConnectionString = Connection}.GetHeaderTableName(Book.Name)
            End Get
        End Property

        ''' <summary>The book's detail table.</summary>
        Public ReadOnly Property DetailTable As String
            Get
                Return New CLS_MAESTRA With {.ConnectionString = Connection}.GetDetailTableName(Book.Name)
            End Get
        End Property

        ''' <summary>
        ''' Loads the document with that number; with 0 (or a number no document has) dtEnc holds
        ''' one new empty header row and dtDet no lines.
        ''' </summary>
        Public Sub SetNumDocto(ByVal DocumentNumber As Integer)
            Load(HeaderTable, DetailTable, DocumentNumber)
            NumDocto = If(dtEnc.Rows.Count > 0, DocumentNumber, 0)
            If dtEnc.Rows.Count = 0 Then dtEnc.Rows.Add(dtEnc.NewRow())
        End Sub

        ''' <summary>
        ''' Loads the document with that number, keeping only the header and the lines that also
        ''' meet their condition (SQL over the table's columns); an empty condition keeps them all.
        ''' </summary>
        Public Sub SetNumDocto(ByVal DocumentNumber As Integer, ByVal HeaderCondition As String, ByVal DetailCondition As String)
            Load(HeaderTable, DetailTable, DocumentNumber, HeaderCondition, DetailCondition)
            NumDocto = If(dtEnc.Rows.Count > 0, DocumentNumber, 0)
            If dtEnc.Rows.Count = 0 Then dtEnc.Rows.Add(dtEnc.NewRow())
        End Sub

        ''' <summary>
        ''' Takes a copy of a document of another book (or of this one) as a new document of this
        ''' book: the copy has no number until it is saved.
        ''' </summary>
        Public Sub ImportDocument(ByVal SourceBookId As Integer, ByVal DocumentNumber As Integer)
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = Connection}
            Load(Maestra.GetHeaderTableName(New CLS_Conf_Bloq(Connection).GetBook(SourceBookId).Name),
                 Maestra.GetDetailTableName(New CLS_Conf_Bloq(Connection).GetBook(SourceBookId).Name), DocumentNumber)
            NumDocto = 0
        End Sub

        Private Sub Load(ByVal Header As String, ByVal Detail As String, ByVal DocumentNumber As Integer, Optional ByVal HeaderCondition As String = "", Optional ByVal DetailCondition As String = "")
            dtEnc = GetTable(Connection, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0{2}", Header, DocumentNumberField, If(String.IsNullOrEmpty(HeaderCondition), "", " AND (" & HeaderCondition & ")")), DocumentNumber)
            dtEnc.TableName = Header
            dtDet = GetTable(Connection, String.Format("SELECT * FROM [{0}] WHERE [{1}] = @p0{3} ORDER BY [{2}]", Detail, DocumentNumberField, LineNumberField, If(String.IsNullOrEmpty(DetailCondition), "", " AND (" & DetailCondition & ")")), DocumentNumber)
            dtDet.TableName = Detail
        End Sub

        ''' <summary>
        ''' Writes the header row and replaces the lines; a new document is numbered then. Returns
        ''' the document's number.
        ''' </summary>
        Public Function Save() As Integer
            If dtEnc Is Nothing OrElse dtEnc.Rows.Count = 0 Then SetNumDocto(NumDocto)
            Dim Values As List(Of CLS_FieldValues) = FieldValues(dtEnc.Rows(0))
            Dim Lines As New List(Of List(Of CLS_FieldValues))
            For Each Line As DataRow In dtDet.Rows
                If Line.RowState <> DataRowState.Deleted Then Lines.Add(FieldValues(Line))
            Next
            If NumDocto = 0 Then
                NumDocto = InsertinBook(Book.Name, Values, Lines, Connection)
            Else
                UpdateinBook(Book.Name, Values, Lines, NumDocto, Connection)
            End If
            Return NumDocto
        End Function

        ''' <summary>Removes the document and its lines; True when there was one.</summary>
        Public Function Delete() As Boolean
            Execute(Connection, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", DetailTable, DocumentNumberField), NumDocto)
            Return Execute(Connection, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", HeaderTable, DocumentNumberField), NumDocto) > 0
        End Function

        ''' <summary>The row's columns other than the book's own numbering columns.</summary>
        Private Shared Function FieldValues(ByVal Row As DataRow) As List(Of CLS_FieldValues)
            Dim Values As New List(Of CLS_FieldValues)
            For Each Column As DataColumn In Row.Table.Columns
                If IsFixedColumn(Column.ColumnName, Row.Table.TableName) Then Continue For
                Values.Add(New CLS_FieldValues(Column.ColumnName, Row(Column)))
            Next
            Return Values
        End Function
    End Class
End Namespace
