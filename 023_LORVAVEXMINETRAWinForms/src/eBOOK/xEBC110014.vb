Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBOOK

    ''' <summary>
    ''' Window of a book: the documents it holds. Capturing and editing documents is the work of
    ''' the book engine, which this build does not include; this window lists them read-only.
    ''' </summary>
    Public Class xEBC110014
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents DocumentsGrid As DataGridView

        Public Property BookId As Integer

        ''' <summary>Shows only the document DocumentNumber of the book.</summary>
        Public Property OnlyOneDocument As Boolean

        Public Property DocumentNumber As Integer

        ''' <summary>Link to the book's documentation that the program hands on (its argument "b").</summary>
        Public Property UrlDocumentation As String

        ''' <summary>
        ''' The book engine's button that deletes the document shown; this window lists documents
        ''' read-only and deletes none.
        ''' </summary>
        Public ReadOnly Property DeleteDocumentBarButtonItem As New DevExpress.XtraBars.BarButtonItem

        Public Sub New()
            DocumentsGrid = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .Name = "DocumentsGrid"}
            ClientSize = New Size(800, 500)
            Controls.Add(DocumentsGrid)
            Name = "xEBC110014"
            StartPosition = FormStartPosition.CenterParent
        End Sub

        Private Sub xEBC110014_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Dim bookName As String = New CLS_Book().GetBookName(BookId)
            Text = bookName
            Dim connection As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
            Dim tableName As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = connection}.GetHeaderTableName(bookName)
            If OnlyOneDocument Then
                DocumentsGrid.DataSource = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}] WHERE [{1}] = @Num_Doc", tableName, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.DocumentNumberField),
                                                                                              New Hashtable From {{"@Num_Doc", DocumentNumber}}, connection, 0)
                Exit Sub
            End If
            DocumentsGrid.DataSource = LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteDatatable(String.Format("SELECT * FROM [{0}]", tableName), connection)
        End Sub

    End Class

End Namespace
