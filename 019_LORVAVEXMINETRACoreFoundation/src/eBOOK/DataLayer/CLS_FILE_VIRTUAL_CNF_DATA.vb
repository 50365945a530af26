Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' How a virtual book is imported from a worksheet (table FILE_VIRTUAL_CNF, one row per
    ''' column of the book): the worksheet, the last file imported and each column's name, type,
    ''' whether it is taken and whether it is a key.
    ''' </summary>
    Public Class CLS_FILE_VIRTUAL_CNF_DATA
        Public Const TableName As String = "FILE_VIRTUAL_CNF"

        Public Property BookCode As Integer
        Public Property BookName As String = String.Empty
        Public Property TemplateCode As Integer
        Public Property WorkSheetName As String = String.Empty
        Public Property LastImportDate As DateTime
        Public Property lastFileImported As String = String.Empty
        Public Property ColumnCode As Integer() = {}
        Public Property ColumnName As String() = {}
        Public Property ColumnType As String() = {}
        Public Property IncludeColumn As String() = {}
        Public Property KeyColumn As String() = {}
        Public Property OriginalName As String() = {}

        Public Sub New()
        End Sub

        ''' <summary>Loads the configuration of the book.</summary>
        Public Sub New(ByVal BookId As Integer)
            Dim Rows As DataRowCollection = GetTable(PROCNASA.GLOBAL.CONFIG.SystemConnectionString, String.Format("SELECT * FROM [{0}] WHERE [BookCode] = @p0 ORDER BY [ColumnCode]", TableName), BookId).Rows
            If Rows.Count = 0 Then Exit Sub
            Dim Text As Func(Of DataRow, String, String) = Function(r, c) If(IsDBNull(r(c)), String.Empty, CStr(r(c)))
            With Rows(0)
                BookCode = BookId
                BookName = Text(Rows(0), "BookName")
                TemplateCode = If(IsDBNull(.Item("TemplateCode")), 0, CInt(.Item("TemplateCode")))
                WorkSheetName = Text(Rows(0), "WorkSheetName")
                If Not IsDBNull(.Item("LastImportDate")) Then LastImportDate = CDate(.Item("LastImportDate"))
                lastFileImported = Text(Rows(0), "LastFileImported")
            End With
            Dim All As IEnumerable(Of DataRow) = Rows.Cast(Of DataRow)()
            ColumnCode = All.Select(Function(r) CInt(r("ColumnCode"))).ToArray()
            ColumnName = All.Select(Function(r) Text(r, "ColumnName")).ToArray()
            ColumnType = All.Select(Function(r) Text(r, "ColumnType")).ToArray()
            IncludeColumn = All.Select(Function(r) Text(r, "IncludeColumn")).ToArray()
            KeyColumn = All.Select(Function(r) Text(r, "KeyColumn")).ToArray()
            OriginalName = All.Select(Function(r) Text(r, "OriginalName")).ToArray()
        End Sub
    End Class
End Namespace
