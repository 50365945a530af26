Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid

''' <summary>
''' Window of the invoicing forms: a ribbon page (General) whose Actualizar button reads again
''' the rows the form lists (LoadData) into its grid. The operation and series the caller names
''' narrow what a form shows.
''' </summary>
Public Class eFacturasForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    Public ReadOnly RibbonPageGeneral As New RibbonPage("General")
    Protected ReadOnly GeneralGroup As New RibbonPageGroup("Acciones")
    Protected ReadOnly RefreshButton As New BarButtonItem With {.Caption = "Actualizar"}
    Protected ReadOnly DataGrid As New GridControl With {.Dock = DockStyle.Fill}
    Protected ReadOnly DataView As New GridView

    Public Property ViewOperation As String = String.Empty

    Public Property ViewSeries As String = String.Empty

    Public Sub New()
        Name = [GetType]().Name
        Text = Name
        Dim category As New RibbonPageCategory With {.Text = "eFacturas"}
        category.Pages.Add(RibbonPageGeneral)
        RibbonControl.PageCategories.Add(category)
        RibbonPageGeneral.Groups.Add(GeneralGroup)
        AddButton(RefreshButton, AddressOf ShowData)
        DataView.OptionsBehavior.Editable = False
        DataGrid.MainView = DataView
        ClientPanel.Controls.Add(DataGrid)
        Size = New Size(900, 560)
    End Sub

    ''' <summary>Puts a button on the form's ribbon page that runs the action.</summary>
    Protected Sub AddButton(ByVal button As BarButtonItem, ByVal action As Action)
        RibbonControl.Items.Add(button)
        GeneralGroup.ItemLinks.Add(button)
        AddHandler button.ItemClick, Sub(sender, e) Run(action)
    End Sub

    ''' <summary>Runs an action of the form; its failure is shown, the window stays.</summary>
    Protected Sub Run(ByVal action As Action)
        Try
            Cursor = Cursors.WaitCursor
            action()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>The rows the form lists; Nothing when it lists none.</summary>
    Protected Overridable Function LoadData() As Object
        Return Nothing
    End Function

    Protected Sub ShowData()
        DataGrid.DataSource = LoadData()
    End Sub

    ''' <summary>The row the user is on, or Nothing.</summary>
    Protected Function SelectedRow() As DataRow
        Dim view = TryCast(DataView.GetFocusedRow(), DataRowView)
        Return If(view Is Nothing, Nothing, view.Row)
    End Function

    ''' <summary>The documents of a book of the engine, by the book's name.</summary>
    Protected Shared Function BookDocuments(ByVal bookName As String) As DataTable
        Dim connection As String = LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString
        Dim table As String = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = connection}.GetHeaderTableName(bookName)
        Return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM [{0}]", table), connection)
    End Function

    Private Sub eFacturasForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Run(AddressOf ShowData)
    End Sub

End Class
