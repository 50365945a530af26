Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' The catalogue of books (table CONF_BLOQ of the book database): name, template, folios and
    ''' the tables that hold each book's documents.
    ''' </summary>
    Public Class CLS_Conf_Bloq
        Public Const TableName As String = "CONF_BLOQ"


        ' The catalogue column of a book's name, and the names of the monthly invoicing books
        ' (kind, year and month).
        Public Const BookName_FieldName As String = "Name"
        Public Const BookName_Facturacion As String = "{0}_{1}_{2}"
        Public Const BookName_Regular As String = "Facturacion"
        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Public Sub New()
        End Sub

        Public Sub New(ByVal ConnectionString As String)
            If Not String.IsNullOrEmpty(ConnectionString) Then Me.ConnectionString = ConnectionString
        End Sub

        Public Function GetBook(ByVal BookId As Integer) As CLS_BookInfo
            Return FirstOrNothing(Of CLS_BookInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Id] = @p0", TableName), BookId))
        End Function

        ''' <summary>
        ''' The book of this name; else the book that an installer made under the folder this name gives after its
        ''' program's prefix (eFact_PrintTemplate: the folder PrintTemplate).
        ''' </summary>
        Public Function GetBook(ByVal BookName As String) As CLS_BookInfo
            Return If(FirstOrNothing(Of CLS_BookInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Name] = @p0", TableName), BookName)),
                      FirstOrNothing(Of CLS_BookInfo)(GetTable(ConnectionString, String.Format("SELECT * FROM [{0}] WHERE [Folder] = @p0 AND [Folder] <> ''", TableName), If(BookName, "").Substring(If(BookName, "").IndexOf("_"c) + 1))))
        End Function

        ''' <summary>The Id of the book with this name (as GetBook finds it), 0 when there is none.</summary>
        Public Function GetBookId(ByVal BookName As String) As Integer
            Return If(GetBook(BookName)?.Id, 0)
        End Function

        Public Function Insert(ByVal BookInfo As CLS_BookInfo) As Integer
            BookInfo.Id = InsertEntity(ConnectionString, TableName, BookInfo, "Id")
            Return BookInfo.Id
        End Function

        Public Function Update(ByVal BookInfo As CLS_BookInfo) As Integer
            UpdateEntity(ConnectionString, TableName, BookInfo, "Id")
            Return BookInfo.Id
        End Function

        ''' <summary>Marks the book inactive; its documents stay.</summary>
        Public Function DeleteLogic(ByVal BookId As Integer) As Integer
            Return Execute(ConnectionString, String.Format("UPDATE [{0}] SET [Status] = @p1 WHERE [Id] = @p0", TableName), BookId, CInt(CLS_BookInfo.eStatus.Inactive))
        End Function

        Public Function FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            Return ModDataHelper.FindBy(ConnectionString, TableName, Book)
        End Function

        ''' <summary>Like FindBy, for help lists (only Id, name and description are read).</summary>
        Public Function SimpleHelp_FindBy(ByVal Book As CLS_BookInfo) As List(Of CLS_BookInfo)
            Return FindBy(Book)
        End Function

        ''' <summary>The active books, for help lists.</summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [Id], [Name], [Description] FROM [{0}] WHERE [Status] = 0 ORDER BY [Name]", TableName))
        End Function

        Public Function GetSimpleHelpTable(ByVal TemplateId As Integer) As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [Id], [Name], [Description] FROM [{0}] WHERE [Status] = 0 AND [TemplateId] = @p0 ORDER BY [Name]", TableName), TemplateId)
        End Function

        Public Function GetBookSimpleReport() As DataTable
            Return GetTable(ConnectionString, String.Format("SELECT [Id], [Name], [Description], [TemplateId], [CreateDate], [CloseDate], [ActualFolio], [Status] FROM [{0}] ORDER BY [Id]", TableName))
        End Function

        ''' <summary>The number of the first active document of the book that meets the filter (0 when none does).</summary>
        Public Function GetNumDocFromFilter(ByVal BookId As Integer, ByVal FilterString As String) As Integer
            Dim Sql As String = String.Format("SELECT MIN([{1}]) FROM [{0}] WHERE [{2}] = 0", Functions.GetHeaderTableName(BookId), Functions.DocumentNumberField, Functions.StatusField)
            If Not String.IsNullOrWhiteSpace(FilterString) Then Sql &= " AND (" & FilterString & ")"
            Return Convert.ToInt32(GetValue(ConnectionString, Sql))
        End Function
    End Class
End Namespace
