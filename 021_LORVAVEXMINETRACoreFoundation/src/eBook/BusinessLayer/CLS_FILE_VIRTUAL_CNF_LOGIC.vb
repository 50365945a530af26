' Reads a book's virtual file configuration from DataLayer.CLS_FILE_VIRTUAL_CNF_DATA and exposes
' it as properties. Each constructor creates the data object, either default or for a BookId, then
' calls Show to copy every value across. The properties reflect the data at construction time.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX

Namespace eBook.BusinessLayer
Public Class CLS_FILE_VIRTUAL_CNF_LOGIC
    ''' <summary>
    ''' Shared, so it is read from PROCNASA.GLOBAL.CONFIG once for the type, not per instance.
    ''' </summary>
    Private Shared CONFIG As PROCNASA.BusinessLayer.CLS_Config99 = PROCNASA.GLOBAL.CONFIG
    Dim fs As DataLayer.CLS_FILE_VIRTUAL_CNF_DATA

    Public Sub New()
        fs = New DataLayer.CLS_FILE_VIRTUAL_CNF_DATA
        Me.Show()
    End Sub

    Public Sub New(ByVal BookId As Integer)
        fs = New DataLayer.CLS_FILE_VIRTUAL_CNF_DATA(BookId)
        ' VB names are case-insensitive, so show calls the same Show method.
        Me.show()
    End Sub

    Public Property lastImportDate() As DateTime

    Public Property lastFileImported() As String

    Public Property bookCode() As Integer

    Public Property templateCode() As Integer

    Public Property WorkSheetName() As String

    Public Property BookName() As String

    Public Property IncludeColumn() As String()

    Public Property KeyColumn() As String()

    Public Property ColumnName() As String()

    Public Property ColumnType() As String()

    Public Property ColumnCode() As Integer()

    Public Property OriginalName() As String()

    ''' <summary>
    ''' Show must run after fs is assigned, as both constructors ensure.
    ''' </summary>
    Private Sub Show()
        Me.bookCode = fs.BookCode
        Me.BookName = fs.BookName
        Me.ColumnCode = fs.ColumnCode
        Me.ColumnName = fs.ColumnName
        Me.ColumnType = fs.ColumnType
        Me.IncludeColumn = fs.IncludeColumn
        Me.KeyColumn = fs.KeyColumn
        Me.lastFileImported = fs.lastFileImported
        Me.lastImportDate = fs.LastImportDate
        Me.templateCode = fs.TemplateCode
        Me.WorkSheetName = fs.WorkSheetName
        Me.OriginalName = fs.OriginalName
    End Sub

End Class
End Namespace
