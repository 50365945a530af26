Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBOOK.Forms
    ''' <summary>
    ''' The subset window: the rows of the subset's source (a report, or the documents of a book or
    ''' log book) and, when the subset has a detail source, the detail rows related to the selected
    ''' row (RelationShipFieldEnc of the row = RelationShipFieldDet of the detail). The processes,
    ''' editing and layouts of the book engine's subset screen are not in this build: the window
    ''' lists the rows read-only.
    ''' </summary>
    Public Class xEBC560013
        Inherits DevExpress.XtraEditors.XtraForm

        Friend WithEvents RowsGrid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .Name = "RowsGrid", .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Friend WithEvents DetailGrid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .Name = "DetailGrid"}

        Private ReadOnly Subset As CLS_SubsetInfo
        Private ReadOnly Answers As Hashtable
        Private Detail As DataView

        ''' <summary>Whether the user may change the grid's layout.</summary>
        Public Property AllowEditLayout As Boolean

        Public Sub New(ByVal Subset As CLS_SubsetInfo)
            Me.New(Subset, New Hashtable)
        End Sub

        ''' <summary>The subset with the answers to its report's questions.</summary>
        Public Sub New(ByVal Subset As CLS_SubsetInfo, ByVal Answers As Hashtable)
            Me.Subset = Subset
            Me.Answers = Answers
            Name = "xEBC560013"
            ClientSize = New Size(900, 550)
            StartPosition = FormStartPosition.CenterScreen
            If Subset.SourceDetail Then
                Dim Split As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
                Split.Panel1.Controls.Add(RowsGrid)
                Split.Panel2.Controls.Add(DetailGrid)
                Controls.Add(Split)
            Else
                Controls.Add(RowsGrid)
            End If
        End Sub

        Private Sub xEBC560013_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Text = Subset.Title
            RowsGrid.AllowUserToOrderColumns = AllowEditLayout
            RowsGrid.DataSource = SourceRows(Subset.SourceType, Subset.SourceId)
            If Subset.SourceDetail Then
                Detail = SourceRows(Subset.SourceTypeDetail, Subset.SourceIdDetail).DefaultView
                DetailGrid.DataSource = Detail
                ShowDetail()
            End If
        End Sub

        Private Sub RowsGrid_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RowsGrid.SelectionChanged
            If Detail IsNot Nothing Then ShowDetail()
        End Sub

        Private Sub ShowDetail()
            Dim Row As DataGridViewRow = RowsGrid.CurrentRow
            Dim Key As Object = If(Row Is Nothing OrElse Not RowsGrid.Columns.Contains(Subset.RelationShipFieldEnc), Nothing, Row.Cells(Subset.RelationShipFieldEnc).Value)
            Detail.RowFilter = If(Key Is Nothing OrElse IsDBNull(Key), "1 = 0", String.Format("[{0}] = '{1}'", Subset.RelationShipFieldDet, Convert.ToString(Key).Replace("'", "''")))
        End Sub

        ''' <summary>
        ''' The rows of a source: the documents of the book SourceId (a log book or a book), or of the
        ''' book of the view SourceId; else the rows of the report SourceId for the answers given.
        ''' </summary>
        Private Function SourceRows(ByVal SourceType As CLS_SubsetInfo.eSubSetSourceType, ByVal SourceId As Integer) As DataTable
            Dim ConnectionString As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
            Select Case SourceType
                Case CLS_SubsetInfo.eSubSetSourceType.Bitacora, CLS_SubsetInfo.eSubSetSourceType.Book,
                     CLS_SubsetInfo.eSubSetSourceType.View, CLS_SubsetInfo.eSubSetSourceType.GuardataView, CLS_SubsetInfo.eSubSetSourceType.BookTemplateView
                    Dim BookId As Integer = If(SourceType = CLS_SubsetInfo.eSubSetSourceType.Bitacora OrElse SourceType = CLS_SubsetInfo.eSubSetSourceType.Book, SourceId, New CLS_Template(SourceId).BookId)
                    Dim TableName As String = New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(New CLS_Book().GetBookName(BookId))
                    Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}]", TableName), ConnectionString)
                Case Else
                    Dim Reports As New CLS_ReportBAL
                    Dim Report As CLS_ReportInfo = Reports.GetReport(SourceId)
                    If Not String.IsNullOrWhiteSpace(Report.StoredProcedure) Then Return Reports.GetReportTableFromStoredProcedure(Report, Answers)
                    Return Reports.GetReportTable(Report.SQLStatement, Answers)
            End Select
        End Function

    End Class
End Namespace
