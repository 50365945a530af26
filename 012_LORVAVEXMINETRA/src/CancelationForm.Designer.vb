<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CancelationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    '''<summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CancelationForm))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.DataGrid = New DevExpress.XtraGrid.GridControl()
        Me.GridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IdentifierColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NameColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TypeColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.DateColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RowIdColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ValueColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SummaryColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CancelledColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CancelledCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.ObservationsColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.StatusColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CancelableColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.CancellationStatusColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RibbonPage = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RefreshButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImportButton = New DevExpress.XtraBars.BarButtonItem()
        Me.CancelButton = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl = New DevExpress.XtraLayout.LayoutControl()
        Me.ProgressBar = New DevExpress.XtraEditors.ProgressBarControl()
        Me.RootLayoutGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.GridLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ProgressLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CancelledCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl.SuspendLayout()
        CType(Me.ProgressBar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RootLayoutGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.ImportButton, Me.RefreshButton, Me.CancelButton})
        Me.RibbonControl.LargeImages = Me.ImageCollection
        Me.RibbonControl.MaxItemId = 13
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage})
        Me.RibbonControl.Size = New System.Drawing.Size(778, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(778, 421)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Locked.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Unlocked.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Saver.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "money2.bmp")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "info-gray-24.png")
        '
        'DataGrid
        '
        Me.DataGrid.Location = New System.Drawing.Point(7, 7)
        Me.DataGrid.MainView = Me.GridView
        Me.DataGrid.MenuManager = Me.RibbonControl
        Me.DataGrid.Name = "GridControl1"
        Me.DataGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.CancelledCheckEdit})
        Me.DataGrid.Size = New System.Drawing.Size(764, 387)
        Me.DataGrid.TabIndex = 0
        Me.DataGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView})
        '
        'GridView
        '
        Me.GridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IdentifierColumn, Me.NameColumn, Me.TypeColumn, Me.DateColumn, Me.RowIdColumn, Me.ValueColumn, Me.SummaryColumn, Me.TotalColumn, Me.CancelledColumn, Me.ObservationsColumn, Me.StatusColumn, Me.CancelableColumn, Me.CancellationStatusColumn})
        Me.GridView.GridControl = Me.DataGrid
        Me.GridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "Total", Nothing, "Folios seleccionados: {0:#,#}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", Me.SummaryColumn, "{0:c2}")})
        Me.GridView.Name = "GridView1"
        Me.GridView.OptionsBehavior.Editable = False
        Me.GridView.OptionsBehavior.ReadOnly = True
        Me.GridView.OptionsSelection.CheckBoxSelectorColumnWidth = 30
        Me.GridView.OptionsSelection.MultiSelect = True
        Me.GridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.GridView.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView.OptionsView.ShowFooter = True
        Me.GridView.OptionsView.ShowGroupPanel = False
        Me.GridView.OptionsView.ShowPreview = True
        Me.GridView.OptionsView.ShowViewCaption = True
        Me.GridView.PreviewFieldName = "Observaciones"
        Me.GridView.ViewCaption = "Comprobantes"
        '
        'IdentifierColumn
        '
        Me.IdentifierColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.IdentifierColumn.AppearanceHeader.Options.UseFont = True
        Me.IdentifierColumn.Caption = "Folio"
        Me.IdentifierColumn.FieldName = "Folio"
        Me.IdentifierColumn.Name = "FolioColumn"
        Me.IdentifierColumn.Visible = True
        Me.IdentifierColumn.VisibleIndex = 1
        '
        'NameColumn
        '
        Me.NameColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.NameColumn.AppearanceHeader.Options.UseFont = True
        Me.NameColumn.Caption = "Serie"
        Me.NameColumn.FieldName = "Serie"
        Me.NameColumn.Name = "SerieColumn"
        Me.NameColumn.Visible = True
        Me.NameColumn.VisibleIndex = 2
        '
        'TypeColumn
        '
        Me.TypeColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TypeColumn.AppearanceHeader.Options.UseFont = True
        Me.TypeColumn.Caption = "Factura"
        Me.TypeColumn.FieldName = "Factura"
        Me.TypeColumn.Name = "FacturaColumn"
        Me.TypeColumn.Visible = True
        Me.TypeColumn.VisibleIndex = 3
        '
        'DateColumn
        '
        Me.DateColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DateColumn.AppearanceHeader.Options.UseFont = True
        Me.DateColumn.Caption = "Receptor"
        Me.DateColumn.FieldName = "Receptor"
        Me.DateColumn.Name = "ReceptorColumn"
        Me.DateColumn.Visible = True
        Me.DateColumn.VisibleIndex = 4
        '
        'RowIdColumn
        '
        Me.RowIdColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RowIdColumn.AppearanceHeader.Options.UseFont = True
        Me.RowIdColumn.Caption = "Emision"
        Me.RowIdColumn.FieldName = "Emision"
        Me.RowIdColumn.Name = "FechaEmisionColumn"
        Me.RowIdColumn.Visible = True
        Me.RowIdColumn.VisibleIndex = 5
        '
        'ValueColumn
        '
        Me.ValueColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ValueColumn.AppearanceHeader.Options.UseFont = True
        Me.ValueColumn.Caption = "Moneda"
        Me.ValueColumn.FieldName = "Moneda"
        Me.ValueColumn.Name = "MonedaColumn"
        Me.ValueColumn.Visible = True
        Me.ValueColumn.VisibleIndex = 6
        '
        'SummaryColumn
        '
        Me.SummaryColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SummaryColumn.AppearanceHeader.Options.UseFont = True
        Me.SummaryColumn.Caption = "Total"
        Me.SummaryColumn.FieldName = "Total"
        Me.SummaryColumn.Name = "SerieYFolio"
        Me.SummaryColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c2}")})
        Me.SummaryColumn.Visible = True
        Me.SummaryColumn.VisibleIndex = 7
        '
        'TotalColumn
        '
        Me.TotalColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TotalColumn.AppearanceHeader.Options.UseFont = True
        Me.TotalColumn.Caption = "Estatus"
        Me.TotalColumn.FieldName = "Estatus"
        Me.TotalColumn.Name = "TotalColumn"
        Me.TotalColumn.Visible = True
        Me.TotalColumn.VisibleIndex = 8
        '
        'CancelledColumn
        '
        Me.CancelledColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.CancelledColumn.AppearanceHeader.Options.UseFont = True
        Me.CancelledColumn.Caption = "Cancelado"
        Me.CancelledColumn.ColumnEdit = Me.CancelledCheckEdit
        Me.CancelledColumn.FieldName = "Cancelado"
        Me.CancelledColumn.Name = "SaldoColumn"
        Me.CancelledColumn.Visible = True
        Me.CancelledColumn.VisibleIndex = 9
        '
        'CancelledCheckEdit
        '
        Me.CancelledCheckEdit.AutoHeight = False
        Me.CancelledCheckEdit.DisplayValueChecked = "Si"
        Me.CancelledCheckEdit.DisplayValueGrayed = "NA"
        Me.CancelledCheckEdit.DisplayValueUnchecked = "No"
        Me.CancelledCheckEdit.Name = "Cancelado"
        Me.CancelledCheckEdit.Tag = ""
        '
        'ObservationsColumn
        '
        Me.ObservationsColumn.Caption = "Observaciones"
        Me.ObservationsColumn.FieldName = "Observaciones"
        Me.ObservationsColumn.Name = "ObservacionesColumn"
        '
        'StatusColumn
        '
        Me.StatusColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.StatusColumn.AppearanceHeader.Options.UseFont = True
        Me.StatusColumn.Caption = "Estatus SAT"
        Me.StatusColumn.FieldName = "Estatus SAT"
        Me.StatusColumn.Name = "EstatusPortalSATColumn"
        Me.StatusColumn.Visible = True
        Me.StatusColumn.VisibleIndex = 10
        '
        'CancelableColumn
        '
        Me.CancelableColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.CancelableColumn.AppearanceHeader.Options.UseFont = True
        Me.CancelableColumn.Caption = "Cancelable"
        Me.CancelableColumn.FieldName = "Cancelable"
        Me.CancelableColumn.Name = "EstatusUltimaCancelacionColumn"
        Me.CancelableColumn.Visible = True
        Me.CancelableColumn.VisibleIndex = 11
        '
        'CancellationStatusColumn
        '
        Me.CancellationStatusColumn.AppearanceHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Italic)
        Me.CancellationStatusColumn.AppearanceHeader.Options.UseFont = True
        Me.CancellationStatusColumn.Caption = "Estatus cancelación"
        Me.CancellationStatusColumn.FieldName = "Estatus cancelación"
        Me.CancellationStatusColumn.Name = "FechaUltimaActualizacionColumn"
        Me.CancellationStatusColumn.Visible = True
        Me.CancellationStatusColumn.VisibleIndex = 12
        '
        'RibbonPage
        '
        Me.RibbonPage.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup})
        Me.RibbonPage.Name = "RibbonPage1"
        Me.RibbonPage.Text = "Consultas"
        '
        'RibbonPageGroup
        '
        Me.RibbonPageGroup.ItemLinks.Add(Me.RefreshButton)
        Me.RibbonPageGroup.ItemLinks.Add(Me.ImportButton)
        Me.RibbonPageGroup.ItemLinks.Add(Me.CancelButton)
        Me.RibbonPageGroup.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup.Text = "Procesos"
        '
        'RefreshButton
        '
        Me.RefreshButton.Caption = "Consultar"
        Me.RefreshButton.Id = 11
        Me.RefreshButton.ImageOptions.LargeImageIndex = 0
        Me.RefreshButton.Name = "IniciarBarButtonItem"
        ToolTipTitleItem7.Text = "Consultar"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Actualiza el estatus de los CFDI emitidos y Cancelables en el portal del SAT."
        ToolTipTitleItem9.LeftIndent = 6
        ToolTipTitleItem9.Text = "Precaución"
        SuperToolTip2.Items.Add(ToolTipTitleItem7)
        SuperToolTip2.Items.Add(ToolTipItem7)
        SuperToolTip2.Items.Add(ToolTipTitleItem9)
        Me.RefreshButton.SuperTip = SuperToolTip2
        '
        'ImportButton
        '
        Me.ImportButton.Caption = "Cancelar"
        Me.ImportButton.Id = 9
        Me.ImportButton.ImageOptions.LargeImageIndex = 2
        Me.ImportButton.Name = "CancelarBarButtonItem"
        ToolTipTitleItem10.Text = "Cancelar"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Cancela CFDI emitidos y Cancelables en el portal del SAT."
        ToolTipTitleItem11.LeftIndent = 6
        ToolTipTitleItem11.Text = "Precaución"
        SuperToolTip3.Items.Add(ToolTipTitleItem10)
        SuperToolTip3.Items.Add(ToolTipItem8)
        SuperToolTip3.Items.Add(ToolTipTitleItem11)
        Me.ImportButton.SuperTip = SuperToolTip3
        '
        'CancelButton
        '
        Me.CancelButton.Caption = "Detener"
        Me.CancelButton.Id = 12
        Me.CancelButton.ImageOptions.LargeImage = CType(resources.GetObject("DetenerBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.CancelButton.Name = "DetenerBarButtonItem"
        ToolTipTitleItem8.Text = "Detener"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Detiene el proceso en curso."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Precaución"
        SuperToolTip1.Items.Add(ToolTipTitleItem8)
        SuperToolTip1.Items.Add(ToolTipItem6)
        SuperToolTip1.Items.Add(ToolTipTitleItem12)
        Me.CancelButton.SuperTip = SuperToolTip1
        '
        'ImageCollection
        '
        Me.ImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection.Images.SetKeyName(0, "loupe.png")
        Me.ImageCollection.Images.SetKeyName(1, "gohome.png")
        Me.ImageCollection.Images.SetKeyName(2, "quit.png")
        '
        'LayoutControl
        '
        Me.LayoutControl.Controls.Add(Me.ProgressBar)
        Me.LayoutControl.Controls.Add(Me.DataGrid)
        Me.LayoutControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl.Name = "LayoutControl1"
        Me.LayoutControl.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl.Root = Me.RootLayoutGroup
        Me.LayoutControl.Size = New System.Drawing.Size(778, 421)
        Me.LayoutControl.TabIndex = 1
        Me.LayoutControl.Text = "LayoutControl1"
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(7, 398)
        Me.ProgressBar.MenuManager = Me.RibbonControl
        Me.ProgressBar.Name = "ProgressBarControl1"
        Me.ProgressBar.Properties.ShowTitle = True
        Me.ProgressBar.Size = New System.Drawing.Size(764, 16)
        Me.ProgressBar.StyleController = Me.LayoutControl
        Me.ProgressBar.TabIndex = 4
        '
        'RootLayoutGroup
        '
        Me.RootLayoutGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.RootLayoutGroup.GroupBordersVisible = False
        Me.RootLayoutGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.GridLayoutItem, Me.ProgressLayoutItem})
        Me.RootLayoutGroup.Name = "Root"
        Me.RootLayoutGroup.Padding = New DevExpress.XtraLayout.Utils.Padding(5, 5, 5, 5)
        Me.RootLayoutGroup.Size = New System.Drawing.Size(778, 421)
        Me.RootLayoutGroup.TextVisible = False
        '
        'GridLayoutItem
        '
        Me.GridLayoutItem.Control = Me.DataGrid
        Me.GridLayoutItem.Location = New System.Drawing.Point(0, 0)
        Me.GridLayoutItem.Name = "LayoutControlItem1"
        Me.GridLayoutItem.Size = New System.Drawing.Size(768, 391)
        Me.GridLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.GridLayoutItem.TextVisible = False
        '
        'ProgressLayoutItem
        '
        Me.ProgressLayoutItem.Control = Me.ProgressBar
        Me.ProgressLayoutItem.Location = New System.Drawing.Point(0, 391)
        Me.ProgressLayoutItem.Name = "LayoutControlItem3"
        Me.ProgressLayoutItem.Size = New System.Drawing.Size(768, 20)
        Me.ProgressLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.ProgressLayoutItem.TextVisible = False
        '
        'CancelationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 582)
        Me.Name = "CancelationForm"
        Me.Text = "Control de Cancelaciones de CFDI"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CancelledCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl.ResumeLayout(False)
        CType(Me.ProgressBar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RootLayoutGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGrid As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ImportButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPage As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents RefreshButton As DevExpress.XtraBars.BarButtonItem
    Friend Shadows WithEvents CancelButton As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents IdentifierColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents NameColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TypeColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents DateColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents ValueColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents SummaryColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents TotalColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents LayoutControl As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents ProgressBar As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents RootLayoutGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GridLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ProgressLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ObservationsColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancelledColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancelledCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend WithEvents StatusColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancelableColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CancellationStatusColumn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RowIdColumn As DevExpress.XtraGrid.Columns.GridColumn

End Class
