Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Storage of documents in books. A book's header table holds one row per document, numbered
    ''' by Num_Doc (also kept in CVE_ENC and Dato_Id), with the book's Id in CVE_BLOQ and
    ''' Assem_Status 0 while the document is alive; its detail table holds the document's lines
    ''' (CONT_DET), with the document's number in Num_Doc and CVE_ENC. Both tables give the number
    ''' also as Id, the header as its table's name plus _Id and the detail as Cabecero_id; the header
    ''' gives number and book as Doc_Cve_Doc and Bok_Cve_Bol too: the names their readers use.
    ''' </summary>
    Public Module Functions

        Public Const DocumentNumberField As String = "Num_Doc"
        Public Const DocumentKeyField As String = "CVE_ENC"
        Public Const DataIdField As String = "Dato_Id"
        Public Const BookIdField As String = "CVE_BLOQ"
        Public Const StatusField As String = "Assem_Status"
        Public Const LineNumberField As String = "CONT_DET"

        ''' <summary>Values written into the template field tables for yes/no settings.</summary>
        Public Const Constante_ValorSi As String = "SI"
        Public Const Constante_ValorNo As String = "NO"
        Public Const Constante_EstadoSi As String = "SI"
        Public Const Constante_EstadoNo As String = "NO"
        Public Const Constante_FlagSi As Char = "1"c
        Public Const Constante_FlagNo As Char = "0"c

        ''' <summary>Field types of a template besides TEXTO, FECHA, CLAVE and NUMERO.</summary>
        Public Const Constant_FieldTime As String = "HORA"
        Public Const Constant_FieldCheck As String = "SINO"

        ''' <summary>Columns of the table description getTableSchema returns.</summary>
        Public Const Constant_FieldColumn As String = "COLUMN_NAME"
        Public Const Constant_FieldDataType As String = "DATA_TYPE"
        Public Const Constant_FieldLenght As String = "CHARACTER_MAXIMUM_LENGTH"

        ''' <summary>The fixed columns of a header table (the satellites' CVE_ENC to CONT_ENC first).</summary>
        Friend Function HeaderFixedFields(ByVal TableName As String) As String()
            Return {"[CVE_ENC] INT NULL", "[CVE_BLOQ] INT NULL", "[Num_Doc] INT NOT NULL PRIMARY KEY", "[FHA_ALTA] DATETIME NULL", "[FHA_CAMBIO] DATETIME NULL", "[USUARIO] NVARCHAR(50) NULL",
                    "[ULTIMOUSR] NVARCHAR(50) NULL", "[ACTUALIZADO] BIT NULL", "[NUMDOCPADRE] INT NULL", "[BLQPADRE] INT NULL", "[CONT_ENC] INT NULL", "[Dato_Id] INT NULL",
                    "[Assem_Status] INT NOT NULL DEFAULT 0", "[Id] AS ([Num_Doc])", String.Format("[{0}_Id] AS ([Num_Doc])", TableName), "[Doc_Cve_Doc] AS ([Num_Doc])", "[Bok_Cve_Bol] AS ([CVE_BLOQ])"}
        End Function
        Friend ReadOnly DetailFixedFields As String() = {
            "[CVE_BLOQ] INT NULL", "[CVE_ENC] INT NULL", "[Num_Doc] INT NOT NULL", "[FHA_ALTA] DATETIME NULL", "[FHA_CAMBIO] DATETIME NULL", "[ACTUALIZADO] BIT NULL",
            "[USUARIO] NVARCHAR(50) NULL", "[CONT_DET] INT NULL", "[Id] AS ([Num_Doc])", "[Cabecero_id] AS ([Num_Doc])"}

        ''' <summary>Names a template field may not take, because the book tables fill them.</summary>
        Public ReadOnly Property ReservedNames As String()
            Get
                Return {DocumentNumberField, DocumentKeyField, DataIdField, BookIdField, StatusField, LineNumberField, "Id", "Doc_Cve_Doc", "Bok_Cve_Bol", "Cabecero_id"}
            End Get
        End Property

        ''' <summary>Whether the table fills the column itself: a value given for it is not written.</summary>
        Friend Function IsFixedColumn(ByVal Name As String, ByVal TableName As String) As Boolean
            Return Array.Exists(ReservedNames, Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase)) OrElse String.Equals(Name, TableName & "_Id", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>The columns of a new book table: the fixed ones, then those of the fields that are not one of them.</summary>
        Friend Function ColumnList(ByVal FixedFields As String(), ByVal Fields As IEnumerable(Of String)) As String
            Dim Name As Func(Of String, String) = Function(d) d.Substring(0, d.IndexOf("]"c) + 1)
            ' A column is made once per name, whatever its case, as SQL Server names columns.
            Return String.Join(", ", FixedFields.Concat(Fields.Where(Function(f) Not FixedFields.Any(Function(x) String.Equals(Name(x), Name(f), StringComparison.OrdinalIgnoreCase))).
                GroupBy(Name, StringComparer.OrdinalIgnoreCase).Select(Function(g) g.First())))
        End Function

        Private Function Connection(ByVal ConnectionString As String) As String
            Return If(String.IsNullOrEmpty(ConnectionString), PROCNASA.GLOBAL.CONFIG.SystemConnectionString, ConnectionString)
        End Function

        Public Function GetHeaderTableName(ByVal BookName As String, Optional ByVal ConnectionString As String = Nothing) As String
            Return New CLS_MAESTRA With {.ConnectionString = Connection(ConnectionString)}.GetHeaderTableName(BookName)
        End Function

        Public Function GetHeaderTableName(ByVal BookId As Integer, Optional ByVal ConnectionString As String = Nothing) As String
            Dim Book = New CLS_Conf_Bloq(Connection(ConnectionString)).GetBook(BookId)
            If Book Is Nothing Then Return String.Empty
            Return If(String.IsNullOrEmpty(Book.HeaderTableName), String.Format("T_{0}", Book.Id), Book.HeaderTableName)
        End Function

        Public Function GetDetailTableName(ByVal BookName As String, Optional ByVal ConnectionString As String = Nothing) As String
            Return New CLS_MAESTRA With {.ConnectionString = Connection(ConnectionString)}.GetDetailTableName(BookName)
        End Function

        ''' <summary>The given columns of the rows of a table that meet the filter.</summary>
        Public Function GetSimpleQueryTable(ByVal Fields As String(), ByVal TableName As String, ByVal Filter As String, Optional ByVal ConnectionString As String = Nothing) As DataTable
            Dim Sql As String = String.Format("SELECT {0} FROM [{1}]", String.Join(", ", Fields.Select(Function(f) "[" & f & "]")), TableName)
            If Not String.IsNullOrWhiteSpace(Filter) Then Sql &= " WHERE " & Filter
            Return GetTable(Connection(ConnectionString), Sql)
        End Function

        ''' <summary>
        ''' The folio series key of a book as stored (encoded): the SerialKey of the latest folio line (the
        ''' series' lines, where CLS_SerieDAO writes it) of an active series, empty when there is none.
        ''' </summary>
        Public Function GetFolioSerie(ByVal BookName As String, Optional ByVal ConnectionString As String = Nothing) As String
            Dim Rows = GetTable(Connection(ConnectionString), String.Format("SELECT d.[SerialKey] FROM [{0}] d INNER JOIN [{1}] h ON h.[{2}] = d.[{2}] WHERE h.[ACTIVE] = 1 ORDER BY d.[{2}] DESC, d.[{3}] DESC",
                                                                     GetDetailTableName(BookName, ConnectionString), GetHeaderTableName(BookName, ConnectionString), DocumentNumberField, LineNumberField))
            Return If(Rows.Rows.Count = 0 OrElse IsDBNull(Rows.Rows(0)(0)), String.Empty, CStr(Rows.Rows(0)(0)))
        End Function

        ''' <summary>Name, type and length of each column of the table.</summary>
        Public Function getTableSchema(ByVal TableName As String, Optional ByVal ConnectionString As String = Nothing) As DataTable
            Return GetTable(Connection(ConnectionString), String.Format("SELECT [{0}], [{1}], [{2}] FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @p0 ORDER BY ORDINAL_POSITION",
                                                                      Constant_FieldColumn, Constant_FieldDataType, Constant_FieldLenght), TableName)
        End Function

        ''' <summary>
        ''' Stores a new document in the book, with its lines when given, and returns its number.
        ''' </summary>
        Public Function InsertinBook(ByVal BookName As String, ByVal Values As List(Of CLS_FieldValues), Optional ByVal Details As List(Of List(Of CLS_FieldValues)) = Nothing, Optional ByVal ConnectionString As String = Nothing) As Integer
            Dim Conn As String = Connection(ConnectionString)
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = Conn}
            Dim Table As String = Maestra.GetHeaderTableName(BookName)
            Dim BookId As Integer = New CLS_Conf_Bloq(Conn).GetBookId(BookName)
            ' The next number is past the last document and not below the book's folio (the one the
            ' satellites' own SQL takes and advances through dbCONF_BLOQ), which then moves past it.
            Dim Number As Integer = Convert.ToInt32(Value(Conn, String.Format("SELECT COALESCE(MAX([{1}]), 0) + 1 FROM [{0}]", Table, DocumentNumberField)))
            Number = Math.Max(Number, Convert.ToInt32(If(Value(Conn, String.Format("SELECT COALESCE([ActualFolio], 0) FROM [{0}] WHERE [Id] = @p0", CLS_Conf_Bloq.TableName), BookId), 0)))
            Run(Conn, String.Format("UPDATE [{0}] SET [ActualFolio] = @p0 WHERE [Id] = @p1", CLS_Conf_Bloq.TableName), Number + 1, BookId)
            Dim Names As New List(Of String) From {DocumentNumberField, DocumentKeyField, DataIdField, BookIdField, StatusField}
            Dim Parameters As New List(Of Object) From {Number, Number, Number, BookId, 0}
            For Each Field As CLS_FieldValues In Values
                If Names.Contains(Field.FieldName, StringComparer.OrdinalIgnoreCase) OrElse IsFixedColumn(Field.FieldName, Table) Then Continue For
                Names.Add(Field.FieldName)
                Parameters.Add(Field.DatabaseValue())
            Next
            Run(Conn, String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", Table, String.Join(", ", Names.Select(Function(n) "[" & n & "]")),
                                        String.Join(", ", Enumerable.Range(0, Names.Count).Select(Function(i) "@p" & i.ToString()))), Parameters.ToArray())
            SaveDetails(Conn, Maestra.GetDetailTableName(BookName), BookId, Number, Details)
            Return Number
        End Function

        Public Function InsertinBook(ByVal BookId As Integer, ByVal Values As List(Of CLS_FieldValues), Optional ByVal Details As List(Of List(Of CLS_FieldValues)) = Nothing, Optional ByVal ConnectionString As String = Nothing) As Integer
            Return InsertinBook(New CLS_Conf_Bloq(Connection(ConnectionString)).GetBook(BookId).Name, Values, Details, ConnectionString)
        End Function

        ''' <summary>
        ''' Writes the values over the document's header and, when lines are given, replaces its
        ''' lines; returns the rows of the header changed.
        ''' </summary>
        Public Function UpdateinBook(ByVal BookName As String, ByVal Values As List(Of CLS_FieldValues), Optional ByVal Details As List(Of List(Of CLS_FieldValues)) = Nothing, Optional ByVal DocumentId As Long = 0, Optional ByVal ConnectionString As String = Nothing) As Integer
            Dim Conn As String = Connection(ConnectionString)
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = Conn}
            Dim Table As String = Maestra.GetHeaderTableName(BookName)
            Dim Sets As New List(Of String)
            Dim Parameters As New List(Of Object) From {CInt(DocumentId)}
            For Each Field As CLS_FieldValues In Values
                If IsFixedColumn(Field.FieldName, Table) Then Continue For
                Sets.Add(String.Format("[{0}] = @p{1}", Field.FieldName, Parameters.Count))
                Parameters.Add(Field.DatabaseValue())
            Next
            Dim Changed As Integer = 0
            If Sets.Count > 0 Then
                Changed = Run(Conn, String.Format("UPDATE [{0}] SET {1} WHERE [{2}] = @p0", Table, String.Join(", ", Sets), DocumentNumberField), Parameters.ToArray())
            End If
            If Details IsNot Nothing Then
                Dim DetailTable As String = Maestra.GetDetailTableName(BookName)
                Run(Conn, String.Format("DELETE FROM [{0}] WHERE [{1}] = @p0", DetailTable, DocumentNumberField), CInt(DocumentId))
                SaveDetails(Conn, DetailTable, New CLS_Conf_Bloq(Conn).GetBookId(BookName), CInt(DocumentId), Details)
            End If
            Return Changed
        End Function

        Public Function UpdateinBook(ByVal BookId As Integer, ByVal Values As List(Of CLS_FieldValues), Optional ByVal Details As List(Of List(Of CLS_FieldValues)) = Nothing, Optional ByVal DocumentId As Long = 0, Optional ByVal ConnectionString As String = Nothing) As Integer
            Return UpdateinBook(New CLS_Conf_Bloq(Connection(ConnectionString)).GetBook(BookId).Name, Values, Details, DocumentId, ConnectionString)
        End Function

        Private Sub SaveDetails(ByVal Conn As String, ByVal DetailTable As String, ByVal BookId As Integer, ByVal Number As Integer, ByVal Details As List(Of List(Of CLS_FieldValues)))
            If Details Is Nothing Then Exit Sub
            Dim Line As Integer = 0
            For Each Detail As List(Of CLS_FieldValues) In Details
                Line += 1
                Dim Names As New List(Of String) From {DocumentNumberField, LineNumberField, DocumentKeyField, BookIdField}
                Dim Parameters As New List(Of Object) From {Number, Line, Number, BookId}
                For Each Field As CLS_FieldValues In Detail
                    If Names.Contains(Field.FieldName, StringComparer.OrdinalIgnoreCase) OrElse IsFixedColumn(Field.FieldName, DetailTable) Then Continue For
                    Names.Add(Field.FieldName)
                    Parameters.Add(Field.DatabaseValue())
                Next
                Run(Conn, String.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", DetailTable, String.Join(", ", Names.Select(Function(n) "[" & n & "]")),
                                            String.Join(", ", Enumerable.Range(0, Names.Count).Select(Function(i) "@p" & i.ToString()))), Parameters.ToArray())
            Next
        End Sub

        ''' <summary>The caller's transaction that this thread's book writes join (set by the overloads that take one).</summary>
        <ThreadStatic> Private Joined As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction

        Private Function JoinedCommand(ByVal Sql As String, ByVal Values() As Object) As SqlClient.SqlCommand
            Dim Command As New SqlClient.SqlCommand(Sql, Joined.Connection, Joined.Transaction)
            For i As Integer = 0 To Values.Length - 1
                Command.Parameters.AddWithValue("@p" & i.ToString(), If(Values(i), DBNull.Value))
            Next
            Return Command
        End Function

        Private Function Run(ByVal Conn As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Integer
            If Joined Is Nothing Then Return Execute(Conn, Sql, Values)
            Using Command As SqlClient.SqlCommand = JoinedCommand(Sql, Values)
                Return Command.ExecuteNonQuery()
            End Using
        End Function

        Private Function Value(ByVal Conn As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As Object
            If Joined Is Nothing Then Return GetValue(Conn, Sql, Values)
            Using Command As SqlClient.SqlCommand = JoinedCommand(Sql, Values)
                Dim Result As Object = Command.ExecuteScalar()
                Return If(IsDBNull(Result), Nothing, Result)
            End Using
        End Function

        ''' <summary>Stores a new document as InsertinBook does, inside the caller's transaction.</summary>
        Public Function InsertinBook(ByVal BookName As String, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction, Optional ByVal ConnectionString As String = Nothing) As Integer
            Joined = Transaction
            Try
                Return InsertinBook(BookName, Values, Details, ConnectionString)
            Finally
                Joined = Nothing
            End Try
        End Function

        ''' <summary>Changes a document as UpdateinBook does, inside the caller's transaction.</summary>
        Public Function UpdateinBook(ByVal BookName As String, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), ByVal DocumentId As Long, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction, Optional ByVal ConnectionString As String = Nothing) As Integer
            Joined = Transaction
            Try
                Return UpdateinBook(BookName, Values, Details, DocumentId, ConnectionString)
            Finally
                Joined = Nothing
            End Try
        End Function

        Public Function UpdateinBook(ByVal BookId As Integer, ByVal Values As List(Of CLS_FieldValues), ByVal Details As List(Of List(Of CLS_FieldValues)), ByVal DocumentId As Long, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction, Optional ByVal ConnectionString As String = Nothing) As Integer
            Return UpdateinBook(New CLS_Conf_Bloq(Connection(ConnectionString)).GetBook(BookId).Name, Values, Details, DocumentId, Transaction, ConnectionString)
        End Function

    End Module
End Namespace
