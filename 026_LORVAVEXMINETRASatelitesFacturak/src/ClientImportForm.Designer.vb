<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClientImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClientImportForm))
        Me.MainPage = New DevExpress.XtraBars.Ribbon.RibbonPage
        Me.MainPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup
        Me.ProcessButton = New DevExpress.XtraBars.BarButtonItem
        Me.ActionPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup
        Me.ImportButton = New DevExpress.XtraBars.BarButtonItem
        Me.PrintButton = New DevExpress.XtraBars.BarButtonItem
        Me.SmallImages = New DevExpress.Utils.ImageCollection(Me.components)
        Me.DataGrid = New DevExpress.XtraGrid.GridControl
        Me.DataView = New DevExpress.XtraGrid.Views.Grid.GridView
        Me.RfcColumn = New DevExpress.XtraGrid.Columns.GridColumn
        Me.ClientNameColumn = New DevExpress.XtraGrid.Columns.GridColumn
        Me.AmountColumn = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.SeriesColumn = New DevExpress.XtraGrid.Columns.GridColumn
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn
        Me.TotalColumn = New DevExpress.XtraGrid.Columns.GridColumn
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ProcessButton, Me.ImportButton, Me.PrintButton})
        Me.RibbonControl.LargeImages = Me.SmallImages
        Me.RibbonControl.MaxItemId = 11
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.MainPage})
        Me.RibbonControl.Size = New System.Drawing.Size(782, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.DataGrid)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(782, 417)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "application_view_tile.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "page_refresh.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "page.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "publish_at_document.gif")
        '
        'MainPage
        '
        Me.MainPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.MainPageGroup, Me.ActionPageGroup})
        Me.MainPage.Name = "RibbonPage1"
        Me.MainPage.Text = "Cargar Archivos"
        '
        'MainPageGroup
        '
        Me.MainPageGroup.ItemLinks.Add(Me.ProcessButton)
        Me.MainPageGroup.Name = "RibbonPageGroup1"
        Me.MainPageGroup.Text = "Cargar Archivo"
        '
        'ProcessButton
        '
        Me.ProcessButton.Caption = "Cargar Archivo"
        Me.ProcessButton.Id = 8
        Me.ProcessButton.LargeImageIndex = 0
        Me.ProcessButton.Name = "RibbonPageOperacionesNueva"
        '
        'ActionPageGroup
        '
        Me.ActionPageGroup.ItemLinks.Add(Me.ImportButton)
        Me.ActionPageGroup.ItemLinks.Add(Me.PrintButton)
        Me.ActionPageGroup.Name = "RibbonPageGroup2"
        Me.ActionPageGroup.Text = "Consulta"
        '
        'ImportButton
        '
        Me.ImportButton.Caption = "Eliminar"
        Me.ImportButton.Id = 9
        Me.ImportButton.LargeImageIndex = 2
        Me.ImportButton.Name = "btnEliminar"
        '
        'PrintButton
        '
        Me.PrintButton.Caption = "Agrupar"
        Me.PrintButton.Id = 10
        Me.PrintButton.LargeImageIndex = 1
        Me.PrintButton.Name = "RibbonPageGroupPrincipalBuscar"
        Me.PrintButton.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'SmallImages
        '
        Me.SmallImages.ImageSize = New System.Drawing.Size(32, 32)
        Me.SmallImages.ImageStream = CType(resources.GetObject("LargeImages.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImages.Images.SetKeyName(0, "add_page.png")
        Me.SmallImages.Images.SetKeyName(1, "refresh_icon.png")
        Me.SmallImages.Images.SetKeyName(2, "delete.png")
        '
        'DataGrid
        '
        Me.DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid.MainView = Me.DataView
        Me.DataGrid.Name = "GridControl1"
        Me.DataGrid.Size = New System.Drawing.Size(782, 417)
        Me.DataGrid.TabIndex = 6
        Me.DataGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DataView})
        '
        'DataView
        '
        Me.DataView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.RfcColumn, Me.ClientNameColumn, Me.AmountColumn, Me.GridColumn4, Me.GridColumn5, Me.SeriesColumn, Me.GridColumn7, Me.TotalColumn})
        Me.DataView.GridControl = Me.DataGrid
        Me.DataView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", Me.TotalColumn, "")})
        Me.DataView.Name = "GridView1"
        Me.DataView.OptionsBehavior.AutoExpandAllGroups = True
        '
        'RfcColumn
        '
        Me.RfcColumn.Caption = "Numero"
        Me.RfcColumn.FieldName = "NumeroCliente"
        Me.RfcColumn.Name = "GridColumn1"
        Me.RfcColumn.OptionsColumn.AllowEdit = False
        Me.RfcColumn.OptionsColumn.ReadOnly = True
        Me.RfcColumn.Visible = True
        Me.RfcColumn.VisibleIndex = 0
        '
        'ClientNameColumn
        '
        Me.ClientNameColumn.Caption = "Cliente"
        Me.ClientNameColumn.FieldName = "Nom_Cliente"
        Me.ClientNameColumn.Name = "GridColumn2"
        Me.ClientNameColumn.OptionsColumn.AllowEdit = False
        Me.ClientNameColumn.OptionsColumn.ReadOnly = True
        Me.ClientNameColumn.Visible = True
        Me.ClientNameColumn.VisibleIndex = 1
        '
        'AmountColumn
        '
        Me.AmountColumn.Caption = "Subtotal"
        Me.AmountColumn.DisplayFormat.FormatString = "c"
        Me.AmountColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.AmountColumn.FieldName = "Subtotal"
        Me.AmountColumn.Name = "GridColumn3"
        Me.AmountColumn.OptionsColumn.AllowEdit = False
        Me.AmountColumn.OptionsColumn.ReadOnly = True
        Me.AmountColumn.Visible = True
        Me.AmountColumn.VisibleIndex = 3
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "GridColumn4"
        Me.GridColumn4.DisplayFormat.FormatString = "c"
        Me.GridColumn4.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumn4.FieldName = "GridColumn4"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 4
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "FechaCompra"
        Me.GridColumn5.FieldName = "FechaCompra"
        Me.GridColumn5.GroupInterval = DevExpress.XtraGrid.ColumnGroupInterval.Value
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        Me.GridColumn5.OptionsColumn.ReadOnly = True
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 5
        '
        'SeriesColumn
        '
        Me.SeriesColumn.Caption = "GridColumn6"
        Me.SeriesColumn.FieldName = "GridColumn6"
        Me.SeriesColumn.Name = "GridColumn6"
        Me.SeriesColumn.Visible = True
        Me.SeriesColumn.VisibleIndex = 2
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Tax_ID_Number"
        Me.GridColumn7.FieldName = "Tax_ID_Number"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 6
        '
        'TotalColumn
        '
        Me.TotalColumn.Caption = "Total"
        Me.TotalColumn.FieldName = "Total"
        Me.TotalColumn.Name = "GridColumn8"
        Me.TotalColumn.Visible = True
        Me.TotalColumn.VisibleIndex = 7
        '
        'ClientImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(782, 579)
        Me.Name = "ClientImportForm"
        Me.Text = "Cargar Archivos"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProcessButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImportButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents PrintButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents MainPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents MainPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SmallImages As DevExpress.Utils.ImageCollection
    Friend WithEvents ActionPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents DataGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents DataView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RfcColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ClientNameColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents AmountColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SeriesColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalColumn As DevExpress.XtraGrid.Columns.GridColumn
End Class
