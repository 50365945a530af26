Partial Class CancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CancellationForm))
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.pipipi = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn16 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn19 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn20 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn21 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn22 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn23 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn24 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn25 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn26 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SelectCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GroupCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.VisibleCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem12 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarSubItem1 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem15 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem6_jdklsjdklsjld = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem11 = New DevExpress.XtraBars.BarButtonItem()
        Me.ActionButton = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barSubItemFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutRoot = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.CaptionLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GridLayoutItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.gcProveedor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcCliente = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me._statusColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.bbiConsultarRespuestas = New DevExpress.XtraBars.BarButtonItem()
        Me.btnConsultarRespuestas = New DevExpress.XtraEditors.SimpleButton()
        Me.xtraTabCFDI = New DevExpress.XtraTab.XtraTabPage()
        Me.xtraTabErroresEmision = New DevExpress.XtraTab.XtraTabPage()
        Me.xtraTabUUID = New DevExpress.XtraTab.XtraTabPage()
        Me.xtraTabCliente = New DevExpress.XtraTab.XtraTabPage()
        Me.xtraTabSubEmpresa = New DevExpress.XtraTab.XtraTabPage()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SelectCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.VisibleCheckEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.LayoutRoot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CaptionLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem6_jdklsjdklsjld, Me.barSubItemFolder, Me.BarButtonItem1, Me.BarItem1, Me.BarButtonItem12, Me.BarButtonItem11, Me.BarButtonItem15, Me.BarSubItem1, Me.ActionButton})
        Me.RibbonControl.LargeImages = Me.SmallImageCollection
        Me.RibbonControl.MaxItemId = 30
        Me.RibbonControl.Items.Add(Me.bbiConsultarRespuestas)
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(786, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(786, 438)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.pipipi, Me.GridColumn1, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11})
        Me.GridView2.GridControl = Me.GridControl1
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsBehavior.Editable = False
        Me.GridView2.OptionsBehavior.ReadOnly = True
        Me.GridView2.OptionsView.ShowGroupPanel = False
        '
        'pipipi
        '
        Me.pipipi.Caption = "Serie"
        Me.pipipi.DisplayFormat.FormatString = "#"
        Me.pipipi.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.pipipi.FieldName = "IdSerie"
        Me.pipipi.Name = "pipipi"
        Me.pipipi.Visible = True
        Me.pipipi.VisibleIndex = 0
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Fecha"
        Me.GridColumn1.FieldName = "Fecha"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "IdSerie"
        Me.GridColumn8.FieldName = "Acuse"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 2
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "Folio"
        Me.GridColumn9.FieldName = "Status"
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 3
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "Total"
        Me.GridColumn10.FieldName = "mensajeStatus"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 4
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "Total"
        Me.GridColumn11.FieldName = "Total"
        Me.GridColumn11.Name = "GridColumn11"
        '
        'GridControl1
        '
        Me.GridControl1.Cursor = System.Windows.Forms.Cursors.Default
        GridLevelNode1.LevelTemplate = Me.GridView2
        GridLevelNode1.RelationName = "Level1"
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(2, 19)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "rejecteds"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.GroupCheckEdit, Me.VisibleCheckEdit, Me.SelectCheckEdit})
        Me.GridControl1.Size = New System.Drawing.Size(782, 417)
        Me.GridControl1.TabIndex = 7
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Preview.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.GridView1.Appearance.Preview.ForeColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.Preview.Options.UseFont = True
        Me.GridView1.Appearance.Preview.Options.UseForeColor = True
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumn16, Me.GridColumn17, Me.GridColumn18, Me.GridColumn19, Me.GridColumn20, Me.GridColumn21, Me.GridColumn22, Me.GridColumn23, Me.GridColumn24, Me.GridColumn25, Me.GridColumn26})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsSelection.CheckBoxSelectorColumnWidth = 60
        Me.GridView1.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.GridView1.OptionsSelection.MultiSelect = True
        Me.GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView1.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView1.OptionsView.AutoCalcPreviewLineCount = True
        Me.GridView1.OptionsView.BestFitMode = DevExpress.XtraGrid.Views.Grid.GridBestFitMode.Full
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.OptionsView.ShowPreview = True
        Me.GridView1.OptionsView.ShowPreviewRowLines = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsView.ShowViewCaption = True
        Me.GridView1.PreviewFieldName = "mensaje"
        Me.GridView1.ViewCaption = "status"
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "UUID"
        Me.GridColumn2.FieldName = "UUID"
        Me.GridColumn2.Name = "GridColumn2"
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "RFC"
        Me.GridColumn3.FieldName = "emisorRfc"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 4
        Me.GridColumn3.Width = 86
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Serie"
        Me.GridColumn4.FieldName = "IdSerie"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 5
        Me.GridColumn4.Width = 62
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Folio"
        Me.GridColumn5.FieldName = "Folio"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 6
        Me.GridColumn5.Width = 71
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Nombre"
        Me.GridColumn6.FieldName = "emisorNombre"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 7
        Me.GridColumn6.Width = 113
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Fecha Factura"
        Me.GridColumn7.FieldName = "fechaFactura"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 8
        Me.GridColumn7.Width = 94
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = "Descripcion"
        Me.GridColumn12.FieldName = "descripcion"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.OptionsColumn.AllowEdit = False
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 9
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = "Fecha de envio"
        Me.GridColumn13.FieldName = "fechaEnvio"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 10
        Me.GridColumn13.Width = 94
        '
        'GridColumn14
        '
        Me.GridColumn14.Caption = "Solicitante"
        Me.GridColumn14.FieldName = "solicitante"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.OptionsColumn.AllowEdit = False
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 11
        '
        'GridColumn15
        '
        Me.GridColumn15.Caption = "Total"
        Me.GridColumn15.FieldName = "Total"
        Me.GridColumn15.Name = "GridColumn15"
        Me.GridColumn15.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "Total:{0:n2}")})
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 12
        Me.GridColumn15.Width = 94
        '
        'GridColumn16
        '
        Me.GridColumn16.Caption = "ID"
        Me.GridColumn16.DisplayFormat.FormatString = "{0}"
        Me.GridColumn16.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumn16.FieldName = "ID"
        Me.GridColumn16.Name = "GridColumn16"
        Me.GridColumn16.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ID", "{0}")})
        Me.GridColumn16.Visible = True
        Me.GridColumn16.VisibleIndex = 13
        Me.GridColumn16.Width = 94
        '
        'GridColumn17
        '
        Me.GridColumn17.Caption = "Fecha de comprobante"
        Me.GridColumn17.DisplayFormat.FormatString = "#"
        Me.GridColumn17.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn17.FieldName = "FecDocumento"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 2
        Me.GridColumn17.Width = 94
        '
        'GridColumn18
        '
        Me.GridColumn18.Caption = "Fecha de registro"
        Me.GridColumn18.DisplayFormat.FormatString = "#"
        Me.GridColumn18.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn18.FieldName = "FechaCreacionRegistro"
        Me.GridColumn18.Name = "GridColumn18"
        Me.GridColumn18.Visible = True
        Me.GridColumn18.VisibleIndex = 3
        Me.GridColumn18.Width = 94
        '
        'GridColumn19
        '
        Me.GridColumn19.Caption = "Link publico xml"
        Me.GridColumn19.FieldName = "UID_archivo_publico_xml"
        Me.GridColumn19.Name = "GridColumn19"
        Me.GridColumn19.Width = 130
        '
        'GridColumn20
        '
        Me.GridColumn20.AppearanceCell.Font = New System.Drawing.Font("Segoe UI", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle))
        Me.GridColumn20.AppearanceCell.Options.UseFont = True
        Me.GridColumn20.Caption = "UID_archivo_publico_pdf"
        Me.GridColumn20.FieldName = "UID_archivo_publico_pdf"
        Me.GridColumn20.Name = "GridColumn20"
        Me.GridColumn20.Visible = True
        Me.GridColumn20.VisibleIndex = 1
        Me.GridColumn20.Width = 120
        '
        'GridColumn21
        '
        Me.GridColumn21.Caption = "UID_archivo_privado_xml"
        Me.GridColumn21.FieldName = "UID_archivo_privado_xml"
        Me.GridColumn21.Name = "GridColumn21"
        '
        'GridColumn22
        '
        Me.GridColumn22.Caption = "UID_archivo_ticket"
        Me.GridColumn22.FieldName = "UID_archivo_ticket"
        Me.GridColumn22.Name = "GridColumn22"
        '
        'GridColumn23
        '
        Me.GridColumn23.Caption = "UID_archivo_privado_pdf"
        Me.GridColumn23.FieldName = "UID_archivo_privado_pdf"
        Me.GridColumn23.Name = "GridColumn23"
        '
        'GridColumn24
        '
        Me.GridColumn24.Caption = ""
        Me.GridColumn24.FieldName = ""
        Me.GridColumn24.Name = "GridColumn24"
        '
        'GridColumn25
        '
        Me.GridColumn25.Caption = "mensaje"
        Me.GridColumn25.FieldName = "mensaje"
        Me.GridColumn25.Name = "GridColumn25"
        Me.GridColumn25.OptionsEditForm.Visible = DevExpress.Utils.DefaultBoolean.[False]
        '
        'GridColumn26
        '
        Me.GridColumn26.Caption = "Activo"
        Me.GridColumn26.ColumnEdit = Me.SelectCheckEdit
        Me.GridColumn26.FieldName = "Activo"
        Me.GridColumn26.Name = "GridColumn26"
        '
        'SelectCheckEdit
        '
        Me.SelectCheckEdit.AutoHeight = False
        Me.SelectCheckEdit.DisplayValueChecked = "Si"
        Me.SelectCheckEdit.DisplayValueGrayed = " "
        Me.SelectCheckEdit.DisplayValueUnchecked = "No"
        Me.SelectCheckEdit.Name = "RepositoryItemCheckEdit1"
        '
        'GroupCheckEdit
        '
        Me.GroupCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.GroupCheckEdit.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.GroupCheckEdit.Name = "RepositoryItemCheckEdit2"
        Me.GroupCheckEdit.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'VisibleCheckEdit
        '
        Me.VisibleCheckEdit.AutoHeight = False
        Me.VisibleCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style14
        Me.VisibleCheckEdit.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.VisibleCheckEdit.Name = "RepositoryItemCheckEdit3"
        Me.VisibleCheckEdit.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.RibbonPageGroup3, Me.RibbonPageGroup5, Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Comprobantes rechazados"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem12)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Reporte"
        '
        'BarButtonItem12
        '
        Me.BarButtonItem12.Caption = "Excel"
        Me.BarButtonItem12.Id = 21
        Me.BarButtonItem12.ImageOptions.LargeImageIndex = 5
        Me.BarButtonItem12.Name = "BarButtonItem12"
        Me.BarButtonItem12.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem1.Text = ""
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = ""
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = ""
        SuperToolTip4.Items.Add(ToolTipTitleItem1)
        SuperToolTip4.Items.Add(ToolTipItem1)
        SuperToolTip4.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItem12.SuperTip = SuperToolTip4
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarSubItem1)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.ActionButton)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.bbiConsultarRespuestas)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Rechazos"
        '
        'BarSubItem1
        '
        Me.BarSubItem1.Caption = "Anular"
        Me.BarSubItem1.Id = 25
        Me.BarSubItem1.ImageOptions.LargeImageIndex = 0
        Me.BarSubItem1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem15), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem6_jdklsjdklsjld), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem11)})
        Me.BarSubItem1.Name = "BarSubItem1"
        '
        'BarButtonItem15
        '
        Me.BarButtonItem15.Caption = "Anular documento"
        Me.BarButtonItem15.Id = 23
        Me.BarButtonItem15.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem15.Name = "BarButtonItem15"
        Me.BarButtonItem15.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem3.Text = ""
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = ""
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = ""
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.BarButtonItem15.SuperTip = SuperToolTip2
        '
        'BarButtonItem6_jdklsjdklsjld
        '
        Me.BarButtonItem6_jdklsjdklsjld.Caption = "Anular CFDI's"
        Me.BarButtonItem6_jdklsjdklsjld.Id = 11
        Me.BarButtonItem6_jdklsjdklsjld.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem6_jdklsjdklsjld.Name = "BarButtonItem6_jdklsjdklsjld"
        Me.BarButtonItem6_jdklsjdklsjld.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem5.Text = ""
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = ""
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = ""
        SuperToolTip6.Items.Add(ToolTipTitleItem5)
        SuperToolTip6.Items.Add(ToolTipItem3)
        SuperToolTip6.Items.Add(ToolTipTitleItem6)
        Me.BarButtonItem6_jdklsjdklsjld.SuperTip = SuperToolTip6
        '
        'BarButtonItem11
        '
        Me.BarButtonItem11.Caption = "Eliminar rechazo"
        Me.BarButtonItem11.Id = 22
        Me.BarButtonItem11.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem11.Name = "BarButtonItem11"
        Me.BarButtonItem11.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem7.Text = ""
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = ""
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = ""
        SuperToolTip5.Items.Add(ToolTipTitleItem7)
        SuperToolTip5.Items.Add(ToolTipItem4)
        SuperToolTip5.Items.Add(ToolTipTitleItem8)
        Me.BarButtonItem11.SuperTip = SuperToolTip5
        '
        'ActionButton
        '
        Me.ActionButton.Caption = "Eliminar"
        Me.ActionButton.Id = 26
        Me.ActionButton.ImageOptions.LargeImageIndex = 6
        Me.ActionButton.Name = "BarButtonItem13"
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.barSubItemFolder)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "Logs"
        '
        'barSubItemFolder
        '
        Me.barSubItemFolder.Caption = "Log"
        Me.barSubItemFolder.Id = 14
        Me.barSubItemFolder.ImageOptions.LargeImageIndex = 1
        Me.barSubItemFolder.Name = "barSubItemFolder"
        Me.barSubItemFolder.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem9.Text = ""
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = ""
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = ""
        SuperToolTip3.Items.Add(ToolTipTitleItem9)
        SuperToolTip3.Items.Add(ToolTipItem5)
        SuperToolTip3.Items.Add(ToolTipTitleItem10)
        Me.barSubItemFolder.SuperTip = SuperToolTip3
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = ""
        Me.BarButtonItem1.Id = 15
        Me.BarButtonItem1.ImageOptions.LargeImageIndex = 3
        Me.BarButtonItem1.Name = "BarButtonItem1"
        Me.BarButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem11.Text = ""
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = ""
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = ""
        SuperToolTip1.Items.Add(ToolTipTitleItem11)
        SuperToolTip1.Items.Add(ToolTipItem6)
        SuperToolTip1.Items.Add(ToolTipTitleItem12)
        Me.BarButtonItem1.SuperTip = SuperToolTip1
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarItem1)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Pruebas"
        '
        'BarItem1
        '
        Me.BarItem1.Caption = "Guardata"
        Me.BarItem1.Id = 16
        Me.BarItem1.ImageOptions.LargeImageIndex = 2
        Me.BarItem1.Name = "BarItem1"
        Me.BarItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "")
        Me.SmallImageCollection.Images.SetKeyName(1, "(9).png")
        Me.SmallImageCollection.Images.SetKeyName(2, "(2).png")
        Me.SmallImageCollection.Images.SetKeyName(3, "lorvavex.png")
        Me.SmallImageCollection.Images.SetKeyName(4, "(3).png")
        Me.SmallImageCollection.Images.SetKeyName(5, "(13).png")
        Me.SmallImageCollection.Images.SetKeyName(6, "2903545-essential-collection-ui-icons-refresh.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.LabelControl3)
        Me.LayoutControl1.Controls.Add(Me.GridControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutRoot
        Me.LayoutControl1.Size = New System.Drawing.Size(786, 438)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'LabelControl3
        '
        Me.LabelControl3.Appearance.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl3.Appearance.Options.UseFont = True
        Me.LabelControl3.Location = New System.Drawing.Point(347, 2)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(91, 13)
        Me.LabelControl3.StyleController = Me.LayoutControl1
        Me.LabelControl3.TabIndex = 8
        Me.LabelControl3.Text = "Listado de Logs"
        '
        'LayoutRoot
        '
        Me.LayoutRoot.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutRoot.GroupBordersVisible = False
        Me.LayoutRoot.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.CaptionLayoutItem, Me.GridLayoutItem})
        Me.LayoutRoot.Name = "Root"
        Me.LayoutRoot.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.LayoutRoot.Size = New System.Drawing.Size(786, 438)
        Me.LayoutRoot.TextVisible = False
        '
        'CaptionLayoutItem
        '
        Me.CaptionLayoutItem.Control = Me.LabelControl3
        Me.CaptionLayoutItem.ControlAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.CaptionLayoutItem.Location = New System.Drawing.Point(0, 0)
        Me.CaptionLayoutItem.Name = "LayoutControlItem3"
        Me.CaptionLayoutItem.Size = New System.Drawing.Size(786, 17)
        Me.CaptionLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.CaptionLayoutItem.TextVisible = False
        '
        'GridLayoutItem
        '
        Me.GridLayoutItem.Control = Me.GridControl1
        Me.GridLayoutItem.Location = New System.Drawing.Point(0, 17)
        Me.GridLayoutItem.Name = "LayoutControlItem5"
        Me.GridLayoutItem.Size = New System.Drawing.Size(786, 421)
        Me.GridLayoutItem.TextSize = New System.Drawing.Size(0, 0)
        Me.GridLayoutItem.TextVisible = False
        '
        'gcProveedor
        '
        Me.gcProveedor.Caption = "Proveedor"
        Me.gcProveedor.FieldName = "EMISOR_RFC"
        Me.gcProveedor.Name = "gcProveedor"
        Me.GridView1.Columns.Add(Me.gcProveedor)
        '
        'gcCliente
        '
        Me.gcCliente.Caption = "Cliente"
        Me.gcCliente.FieldName = "RECEPTOR_RFC"
        Me.gcCliente.Name = "gcCliente"
        Me.GridView1.Columns.Add(Me.gcCliente)
        '
        '_statusColumn (the status the load writes; shown and grouped outside production)
        '
        Me._statusColumn.Caption = "Estado"
        Me._statusColumn.FieldName = "estado"
        Me._statusColumn.Name = "_statusColumn"
        Me.GridView1.Columns.Add(Me._statusColumn)
        '
        'colID (the code reads the cancellation's status column by this name)
        '
        Me.colID.Name = "ID_ESTATUS_CANCELACION"
        '
        'bbiConsultarRespuestas
        '
        Me.bbiConsultarRespuestas.Caption = "Consultar respuestas"
        Me.bbiConsultarRespuestas.Name = "bbiConsultarRespuestas"
        Me.bbiConsultarRespuestas.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'btnConsultarRespuestas
        '
        Me.btnConsultarRespuestas.Name = "btnConsultarRespuestas"
        Me.btnConsultarRespuestas.Text = "Consultar respuestas"
        '
        'xtraTabCFDI, xtraTabErroresEmision, xtraTabUUID (the code reads the issuer's RFC, the
        'receiver's RFC and the UUID columns by these names)
        '
        Me.xtraTabCFDI.Name = "EMISOR_RFC"
        Me.xtraTabErroresEmision.Name = "RECEPTOR_RFC"
        Me.xtraTabUUID.Name = "UUID"
        '
        'xtraTabCliente
        '
        Me.xtraTabCliente.Name = "xtraTabCliente"
        '
        'xtraTabSubEmpresa
        '
        Me.xtraTabSubEmpresa.Name = "xtraTabSubEmpresa"
        '
        'CancellationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(786, 599)
        Me.Name = "General_Form"
        Me.Text = "Log"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SelectCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.VisibleCheckEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.LayoutRoot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CaptionLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridLayoutItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend pipipi As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridControl1 As DevExpress.XtraGrid.GridControl
    Friend GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn12 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn13 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn14 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn15 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn16 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn17 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn18 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn19 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn20 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn21 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn22 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn23 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn24 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn25 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn26 As DevExpress.XtraGrid.Columns.GridColumn
    Friend SelectCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend GroupCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend VisibleCheckEdit As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend BarButtonItem12 As DevExpress.XtraBars.BarButtonItem
    Friend RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend BarSubItem1 As DevExpress.XtraBars.BarSubItem
    Friend BarButtonItem15 As DevExpress.XtraBars.BarButtonItem
    Friend BarButtonItem6_jdklsjdklsjld As DevExpress.XtraBars.BarButtonItem
    Friend BarButtonItem11 As DevExpress.XtraBars.BarButtonItem
    Friend ActionButton As DevExpress.XtraBars.BarButtonItem
    Friend RibbonPageGroup5 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend barSubItemFolder As DevExpress.XtraBars.BarButtonItem
    Friend BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend BarItem1 As DevExpress.XtraBars.BarButtonItem
    Friend SmallImageCollection As DevExpress.Utils.ImageCollection
    Friend LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend LabelControl3 As DevExpress.XtraEditors.LabelControl
    Friend LayoutRoot As DevExpress.XtraLayout.LayoutControlGroup
    Friend CaptionLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend GridLayoutItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents gcProveedor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents gcCliente As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents bbiConsultarRespuestas As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents btnConsultarRespuestas As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents xtraTabCFDI As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents xtraTabErroresEmision As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents xtraTabUUID As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents xtraTabCliente As DevExpress.XtraTab.XtraTabPage
    Friend WithEvents xtraTabSubEmpresa As DevExpress.XtraTab.XtraTabPage
End Class
