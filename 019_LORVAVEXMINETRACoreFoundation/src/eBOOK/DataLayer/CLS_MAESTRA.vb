Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' The tables behind the books: which header and detail table holds a book's documents, and
    ''' their creation with the fixed fields and the fields of the book's template.
    ''' </summary>
    Public Class CLS_MAESTRA

        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        ''' <summary>
        ''' The header table of the book: the one its catalogue entry names, T_Id when it names
        ''' none, or the book's own name for a book the catalogue does not hold.
        ''' </summary>
        Public Function GetHeaderTableName(ByVal LibraryName As String) As String
            Dim Book As CLS_BookInfo = New CLS_Conf_Bloq(ConnectionString).GetBook(LibraryName)
            If Book Is Nothing Then Return LibraryName
            Return If(String.IsNullOrEmpty(Book.HeaderTableName), String.Format("T_{0}", Book.Id), Book.HeaderTableName)
        End Function

        ''' <summary>The header table of Guardata's gMaestra book.</summary>
        Public Function GetHeaderTableName() As String
            Return GetHeaderTableName(My.Resources.gMaestraTableResources.TableName)
        End Function

        ''' <summary>The header table of the book, for a caller inside a transaction (the catalogue is read on its own connection).</summary>
        Public Function GetHeaderTableName(ByVal BookName As String, ByVal Transaction As LORVAVEX.EVRERA.DataAccess.CLS_SqlCommandWithTransaction) As String
            Return GetHeaderTableName(BookName)
        End Function

        ''' <summary>The detail table of the book (TD_Id when its entry names none, the name plus _DET for a book the catalogue does not hold).</summary>
        Public Function GetDetailTableName(ByVal BookName As String) As String
            Dim Book As CLS_BookInfo = New CLS_Conf_Bloq(ConnectionString).GetBook(BookName)
            If Book Is Nothing Then Return BookName & "_DET"
            Return If(String.IsNullOrEmpty(Book.DetailTableName), String.Format("TD_{0}", Book.Id), Book.DetailTableName)
        End Function

        ''' <summary>The detail table of the book with this number.</summary>
        Public Function GetDetailTableName(ByVal BookId As Integer) As String
            Dim Book As CLS_BookInfo = New CLS_Conf_Bloq(ConnectionString).GetBook(BookId)
            Return If(Book Is Nothing, String.Format("TD_{0}", BookId), GetDetailTableName(Book.Name))
        End Function

        ''' <summary>The book whose header table this is (0 when none).</summary>
        Public Function GetBookIdbyTableName(ByVal TableName As String) As Integer
            Dim Id As Integer = Convert.ToInt32(GetValue(ConnectionString, String.Format("SELECT [Id] FROM [{0}] WHERE [HeaderTableName] = @p0", CLS_Conf_Bloq.TableName), TableName))
            If Id = 0 AndAlso TableName IsNot Nothing AndAlso TableName.StartsWith("T_", StringComparison.OrdinalIgnoreCase) Then Integer.TryParse(TableName.Substring(2), Id)
            Return Id
        End Function

        ''' <summary>Creates the header table with the fixed fields and the header fields of the template; 1 when created, 0 when it existed.</summary>
        Public Function CreateTabEnc(ByVal HeaderTableName As String, ByVal TemplateId As Integer) As Integer
            Return CreateTable(HeaderTableName, Functions.HeaderFixedFields(HeaderTableName), TemplateFields(TemplateId, "E"c))
        End Function

        ''' <summary>Creates the detail table with the fixed fields and the detail fields of the template.</summary>
        Public Function CreateTabDet(ByVal DetailTableName As String, ByVal TemplateId As Integer) As Integer
            Return CreateTable(DetailTableName, Functions.DetailFixedFields, TemplateFields(TemplateId, "D"c))
        End Function

        ''' <summary>Creates the book's header and detail tables with the fixed fields only, when they are missing.</summary>
        Public Function CreateBookTablesOnlyFixedFields(ByVal BookId As Integer) As Boolean
            Dim Book As CLS_BookInfo = New CLS_Conf_Bloq(ConnectionString).GetBook(BookId)
            If Book Is Nothing Then Return False
            Dim HeaderTableName As String = If(String.IsNullOrEmpty(Book.HeaderTableName), String.Format("T_{0}", Book.Id), Book.HeaderTableName)
            CreateTable(HeaderTableName, Functions.HeaderFixedFields(HeaderTableName), New List(Of String))
            CreateTable(If(String.IsNullOrEmpty(Book.DetailTableName), String.Format("TD_{0}", Book.Id), Book.DetailTableName), Functions.DetailFixedFields, New List(Of String))
            Return True
        End Function

        ''' <summary>Adds to the book's tables the columns of the template's fields they lack.</summary>
        Friend Sub AddMissingColumns(ByVal Book As CLS_BookInfo, ByVal TemplateId As Integer)
            Dim Tables As New Dictionary(Of Char, String) From {
                {"E"c, If(String.IsNullOrEmpty(Book.HeaderTableName), String.Format("T_{0}", Book.Id), Book.HeaderTableName)},
                {"D"c, If(String.IsNullOrEmpty(Book.DetailTableName), String.Format("TD_{0}", Book.Id), Book.DetailTableName)}}
            For Each Pair As KeyValuePair(Of Char, String) In Tables
                If Not PROCNASA.DataAccess.SqlHelper.TableExists(Pair.Value, ConnectionString) Then Continue For
                For Each Definition As String In TemplateFields(TemplateId, Pair.Key)
                    Dim Column As String = Definition.Substring(1, Definition.IndexOf("]"c) - 1)
                    If Not Functions.IsFixedColumn(Column, Pair.Value) AndAlso Not PROCNASA.DataAccess.SqlHelper.TableContainsColumn(Pair.Value, Column, ConnectionString) Then
                        Execute(ConnectionString, String.Format("ALTER TABLE [{0}] ADD {1}", Pair.Value, Definition))
                    End If
                Next
            Next
        End Sub

        ''' <summary>Column definitions of the template's fields of one section: dates and times as DATETIME, checks (SINO) as BIT, numbers as FLOAT (the types the books' readers convert from), the rest as text.</summary>
        Private Function TemplateFields(ByVal TemplateId As Integer, ByVal Section As Char) As List(Of String)
            Dim Result As New List(Of String)
            For Each Row As DataRow In GetTable(ConnectionString, String.Format("SELECT [Nombre], [Longitud], [F_Obs] FROM [{0}] WHERE [Cve_Doc] = @p0 AND [Tipo_Sec] = @p1", CLS_DOC_GRL01.TableName), TemplateId, CStr(Section)).Rows
                Dim Kind As String = Convert.ToString(Row("F_Obs"))
                Result.Add(String.Format("[{0}] {1} NULL", Row("Nombre"), If(Kind = "1" OrElse Kind = "2", "DATETIME", If(Kind = "3", "BIT", String.Format("NVARCHAR({0})", Math.Max(1, Convert.ToInt32(If(IsDBNull(Row("Longitud")), 50, Row("Longitud")))))))))
            Next
            For Each Row As DataRow In GetTable(ConnectionString, String.Format("SELECT [Nombre] FROM [{0}] WHERE [Cve_Doc] = @p0 AND [Tipo_Sec] = @p1", CLS_Doc_Num03.TableName), TemplateId, CStr(Section)).Rows
                Result.Add(String.Format("[{0}] FLOAT NULL", Row("Nombre")))
            Next
            For Each Row As DataRow In GetTable(ConnectionString, String.Format("SELECT [FieldName] FROM [{0}] WHERE [TemplateId] = @p0 AND [SectionType] = @p1", CLS_DOC_CVE02.TableName), TemplateId, CStr(Section)).Rows
                Result.Add(String.Format("[{0}] NVARCHAR(50) NULL", Row("FieldName")))
            Next
            Return Result
        End Function

        Private Function CreateTable(ByVal TableName As String, ByVal FixedFields As String(), ByVal Fields As List(Of String)) As Integer
            If PROCNASA.DataAccess.SqlHelper.TableExists(TableName, ConnectionString) Then Return 0
            Execute(ConnectionString, String.Format("CREATE TABLE [{0}] ({1})", TableName, Functions.ColumnList(FixedFields, Fields)))
            Return 1
        End Function
    End Class
End Namespace
