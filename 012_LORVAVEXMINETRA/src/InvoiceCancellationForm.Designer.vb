Partial Public NotInheritable Class InvoiceCancellationForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    '''<summary>
    '''Método necesario para admitir el Diseñador. No se puede modificar
    '''el contenido del método con el editor de código.
    '''</summary>
    <Global.System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InvoiceCancellationForm))
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem21 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem19 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem22 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem24 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem21 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem25 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem23 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem20 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem26 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem27 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem22 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem28 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem29 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem23 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem30 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem31 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem24 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem32 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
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
        Me.GridColumn27 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarSubItem2 = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneralLargeImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LabelControl2 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl1 = New DevExpress.XtraEditors.LabelControl()
        Me.Root = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralLargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.Root, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem2, Me.BarButtonItem10, Me.BarButtonItem1, Me.BarButtonItem3, Me.BarButtonItem5, Me.BarButtonItem9, Me.BarButtonItem6, Me.BarSubItem2, Me.BarButtonItem4})
        Me.RibbonControl.LargeImages = Me.GeneralLargeImageCollection
        Me.RibbonControl.MaxItemId = 27
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(790, 141)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Size = New System.Drawing.Size(790, 434)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6})
        Me.GridView2.GridControl = Me.GridControl1
        Me.GridView2.Name = ResourceStrings.GetString(-1354077882)
        Me.GridView2.OptionsBehavior.Editable = False
        Me.GridView2.OptionsBehavior.ReadOnly = True
        Me.GridView2.OptionsView.ShowGroupPanel = False
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = ResourceStrings.GetString(-1354077783)
        Me.GridColumn1.DisplayFormat.FormatString = ResourceStrings.GetString(-1354072626)
        Me.GridColumn1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn1.FieldName = ResourceStrings.GetString(-1354077763)
        Me.GridColumn1.Name = ResourceStrings.GetString(-1354077818)
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = ResourceStrings.GetString(-1354101910)
        Me.GridColumn2.FieldName = ResourceStrings.GetString(-1354077719)
        Me.GridColumn2.Name = ResourceStrings.GetString(-1354077704)
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 1
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = ResourceStrings.GetString(-1354072739)
        Me.GridColumn3.FieldName = ResourceStrings.GetString(-1354077759)
        Me.GridColumn3.Name = ResourceStrings.GetString(-1354076625)
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 2
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = ResourceStrings.GetString(-1354072655)
        Me.GridColumn4.FieldName = ResourceStrings.GetString(-1354076621)
        Me.GridColumn4.Name = ResourceStrings.GetString(-1354076642)
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 3
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = ResourceStrings.GetString(-1354075489)
        Me.GridColumn5.FieldName = ResourceStrings.GetString(-1354076573)
        Me.GridColumn5.Name = ResourceStrings.GetString(-1354076553)
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 4
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = ResourceStrings.GetString(-1354101197)
        Me.GridColumn6.FieldName = ResourceStrings.GetString(-1354076607)
        Me.GridColumn6.Name = ResourceStrings.GetString(-1354076592)
        '
        'GridControl1
        '
        GridLevelNode1.LevelTemplate = Me.GridView2
        GridLevelNode1.RelationName = ResourceStrings.GetString(-1354076487)
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(2, 19)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = ResourceStrings.GetString(-1354076544)
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit3})
        Me.GridControl1.Size = New System.Drawing.Size(786, 413)
        Me.GridControl1.TabIndex = 7
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.Appearance.Preview.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Italic)
        Me.GridView1.Appearance.Preview.ForeColor = System.Drawing.Color.Black
        Me.GridView1.Appearance.Preview.Options.UseFont = True
        Me.GridView1.Appearance.Preview.Options.UseForeColor = True
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumn16, Me.GridColumn17, Me.GridColumn18, Me.GridColumn19, Me.GridColumn20, Me.GridColumn21, Me.GridColumn22, Me.GridColumn23, Me.GridColumn24, Me.GridColumn25, Me.GridColumn26, Me.GridColumn27})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = ResourceStrings.GetString(-1354076442)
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
        Me.GridView1.PreviewFieldName = ResourceStrings.GetString(-1354076431)
        Me.GridView1.ViewCaption = ResourceStrings.GetString(-1354076477)
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = ResourceStrings.GetString(-1354076462)
        Me.GridColumn7.FieldName = ResourceStrings.GetString(-1354076355)
        Me.GridColumn7.Name = ResourceStrings.GetString(-1354076368)
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = ResourceStrings.GetString(-1354076400)
        Me.GridColumn8.FieldName = ResourceStrings.GetString(-1354085063)
        Me.GridColumn8.Name = ResourceStrings.GetString(-1354072634)
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 4
        Me.GridColumn8.Width = 86
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = ResourceStrings.GetString(-1354076292)
        Me.GridColumn9.FieldName = ResourceStrings.GetString(-1354085116)
        Me.GridColumn9.Name = ResourceStrings.GetString(-1354072662)
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 5
        Me.GridColumn9.Width = 62
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = ResourceStrings.GetString(-1354076304)
        Me.GridColumn10.FieldName = ResourceStrings.GetString(-1354085099)
        Me.GridColumn10.Name = ResourceStrings.GetString(-1354072673)
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 6
        Me.GridColumn10.Width = 71
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = ResourceStrings.GetString(-1354076349)
        Me.GridColumn11.FieldName = ResourceStrings.GetString(-1354085021)
        Me.GridColumn11.Name = ResourceStrings.GetString(-1354075583)
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 7
        Me.GridColumn11.Width = 113
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = ResourceStrings.GetString(-1354076246)
        Me.GridColumn12.FieldName = ResourceStrings.GetString(-1354085043)
        Me.GridColumn12.Name = ResourceStrings.GetString(-1354076229)
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 8
        Me.GridColumn12.Width = 94
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = ResourceStrings.GetString(-1354076287)
        Me.GridColumn13.FieldName = ResourceStrings.GetString(-1354085027)
        Me.GridColumn13.Name = ResourceStrings.GetString(-1354076209)
        Me.GridColumn13.OptionsColumn.AllowEdit = False
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 9
        '
        'GridColumn14
        '
        Me.GridColumn14.Caption = ResourceStrings.GetString(-1354077139)
        Me.GridColumn14.FieldName = ResourceStrings.GetString(-1354084955)
        Me.GridColumn14.Name = ResourceStrings.GetString(-1354077128)
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 10
        Me.GridColumn14.Width = 94
        '
        'GridColumn15
        '
        Me.GridColumn15.Caption = ResourceStrings.GetString(-1354077156)
        Me.GridColumn15.FieldName = ResourceStrings.GetString(-1354084941)
        Me.GridColumn15.Name = ResourceStrings.GetString(-1354077114)
        Me.GridColumn15.OptionsColumn.AllowEdit = False
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 11
        '
        'GridColumn16
        '
        Me.GridColumn16.Caption = ResourceStrings.GetString(-1354075489)
        Me.GridColumn16.FieldName = ResourceStrings.GetString(-1354075489)
        Me.GridColumn16.Name = ResourceStrings.GetString(-1354075502)
        Me.GridColumn16.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, ResourceStrings.GetString(-1354075489), ResourceStrings.GetString(-1354077395))})
        Me.GridColumn16.Visible = True
        Me.GridColumn16.VisibleIndex = 12
        Me.GridColumn16.Width = 94
        '
        'GridColumn17
        '
        Me.GridColumn17.Caption = ResourceStrings.GetString(-1354075487)
        Me.GridColumn17.DisplayFormat.FormatString = ResourceStrings.GetString(-1354077022)
        Me.GridColumn17.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.GridColumn17.FieldName = ResourceStrings.GetString(-1354084967)
        Me.GridColumn17.Name = ResourceStrings.GetString(-1354075467)
        Me.GridColumn17.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, ResourceStrings.GetString(-1354075487), ResourceStrings.GetString(-1354077022))})
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 13
        Me.GridColumn17.Width = 94
        '
        'GridColumn18
        '
        Me.GridColumn18.Caption = ResourceStrings.GetString(-1354082379)
        Me.GridColumn18.DisplayFormat.FormatString = ResourceStrings.GetString(-1354072626)
        Me.GridColumn18.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn18.FieldName = ResourceStrings.GetString(-1354084883)
        Me.GridColumn18.Name = ResourceStrings.GetString(-1354075628)
        Me.GridColumn18.Visible = True
        Me.GridColumn18.VisibleIndex = 2
        Me.GridColumn18.Width = 94
        '
        'GridColumn19
        '
        Me.GridColumn19.Caption = ResourceStrings.GetString(-1354077055)
        Me.GridColumn19.DisplayFormat.FormatString = ResourceStrings.GetString(-1354072626)
        Me.GridColumn19.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn19.FieldName = ResourceStrings.GetString(-1354084874)
        Me.GridColumn19.Name = ResourceStrings.GetString(-1354076944)
        Me.GridColumn19.Visible = True
        Me.GridColumn19.VisibleIndex = 3
        Me.GridColumn19.Width = 94
        '
        'GridColumn20
        '
        Me.GridColumn20.Caption = ResourceStrings.GetString(-1354076975)
        Me.GridColumn20.FieldName = ResourceStrings.GetString(-1354084927)
        Me.GridColumn20.Name = ResourceStrings.GetString(-1354075452)
        Me.GridColumn20.Width = 130
        '
        'GridColumn21
        '
        Me.GridColumn21.AppearanceCell.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline)
        Me.GridColumn21.AppearanceCell.Options.UseFont = True
        Me.GridColumn21.Caption = ResourceStrings.GetString(-1354076873)
        Me.GridColumn21.FieldName = ResourceStrings.GetString(-1354083763)
        Me.GridColumn21.Name = ResourceStrings.GetString(-1354076919)
        Me.GridColumn21.Visible = True
        Me.GridColumn21.VisibleIndex = 1
        Me.GridColumn21.Width = 120
        '
        'GridColumn22
        '
        Me.GridColumn22.Caption = ResourceStrings.GetString(-1354076911)
        Me.GridColumn22.FieldName = ResourceStrings.GetString(-1354076911)
        Me.GridColumn22.Name = ResourceStrings.GetString(-1354076801)
        '
        'GridColumn23
        '
        Me.GridColumn23.Caption = ResourceStrings.GetString(-1354076861)
        Me.GridColumn23.FieldName = ResourceStrings.GetString(-1354076861)
        Me.GridColumn23.Name = ResourceStrings.GetString(-1354076755)
        '
        'GridColumn24
        '
        Me.GridColumn24.Caption = ResourceStrings.GetString(-1354076787)
        Me.GridColumn24.FieldName = ResourceStrings.GetString(-1354076787)
        Me.GridColumn24.Name = ResourceStrings.GetString(-1354076775)
        '
        'GridColumn25
        '
        Me.GridColumn25.Caption = ResourceStrings.GetString(-1354076677)
        Me.GridColumn25.FieldName = ResourceStrings.GetString(-1354076677)
        Me.GridColumn25.Name = ResourceStrings.GetString(-1354076733)
        '
        'GridColumn26
        '
        Me.GridColumn26.Caption = ResourceStrings.GetString(-1354076431)
        Me.GridColumn26.FieldName = ResourceStrings.GetString(-1354076431)
        Me.GridColumn26.Name = ResourceStrings.GetString(-1354079711)
        Me.GridColumn26.OptionsEditForm.Visible = DevExpress.Utils.DefaultBoolean.[False]
        '
        'GridColumn27
        '
        Me.GridColumn27.Caption = ResourceStrings.GetString(-1354079735)
        Me.GridColumn27.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn27.FieldName = ResourceStrings.GetString(-1354079725)
        Me.GridColumn27.Name = ResourceStrings.GetString(-1354079622)
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.DisplayValueChecked = "Impresos"
        Me.RepositoryItemCheckEdit3.DisplayValueGrayed = "Despechados"
        Me.RepositoryItemCheckEdit3.DisplayValueUnchecked = "Pendientes"
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit1.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        Me.RepositoryItemCheckEdit1.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit2.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        Me.RepositoryItemCheckEdit2.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.RibbonPageGroup3, Me.RibbonPageGroup4, Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Comprobantes emitidos"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem5)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Filtrar"
        '
        'BarButtonItem5
        '
        Me.BarButtonItem5.Caption = "Filtrar"
        Me.BarButtonItem5.Id = 21
        Me.BarButtonItem5.ImageOptions.LargeImageIndex = 5
        Me.BarButtonItem5.Name = "BarButtonItem5"
        Me.BarButtonItem5.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem21.Text = "Filtrar comprobantes"
        ToolTipItem19.LeftIndent = 6
        ToolTipItem19.Text = "Presione este botón para abrir el fintro."
        ToolTipTitleItem22.LeftIndent = 6
        ToolTipTitleItem22.Text = "Presione F1 para obtener ayuda"
        SuperToolTip3.Items.Add(ToolTipTitleItem21)
        SuperToolTip3.Items.Add(ToolTipItem19)
        SuperToolTip3.Items.Add(ToolTipTitleItem22)
        Me.BarButtonItem5.SuperTip = SuperToolTip3
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarSubItem2)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem4)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Imprimir"
        '
        'BarSubItem2
        '
        Me.BarSubItem2.Caption = "Imprimible de operativas"
        Me.BarSubItem2.Id = 25
        Me.BarSubItem2.ImageOptions.LargeImageIndex = 0
        Me.BarSubItem2.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem6), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem2), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem9)})
        Me.BarSubItem2.Name = "BarSubItem2"
        '
        'BarButtonItem6
        '
        Me.BarButtonItem6.Caption = "Listado de Operativas"
        Me.BarButtonItem6.Id = 23
        Me.BarButtonItem6.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem6.Name = "BarButtonItem6"
        Me.BarButtonItem6.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem24.Text = "Listado de operativas"
        ToolTipItem21.LeftIndent = 6
        ToolTipItem21.Text = "Presione este botón para generar el imprimible."
        ToolTipTitleItem25.LeftIndent = 6
        ToolTipTitleItem25.Text = "Presione F1 para obtener ayuda"
        SuperToolTip5.Items.Add(ToolTipTitleItem24)
        SuperToolTip5.Items.Add(ToolTipItem21)
        SuperToolTip5.Items.Add(ToolTipTitleItem25)
        Me.BarButtonItem6.SuperTip = SuperToolTip5
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "Imprimir"
        Me.BarButtonItem2.Id = 11
        Me.BarButtonItem2.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem2.Name = "BarButtonItem2"
        Me.BarButtonItem2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem23.Text = "Imprimir Comprobante"
        ToolTipItem20.LeftIndent = 6
        ToolTipItem20.Text = "Presione este botón para generar el PDF para su impresión."
        ToolTipTitleItem26.LeftIndent = 6
        ToolTipTitleItem26.Text = "Presione F1 para obtener ayuda"
        SuperToolTip4.Items.Add(ToolTipTitleItem23)
        SuperToolTip4.Items.Add(ToolTipItem20)
        SuperToolTip4.Items.Add(ToolTipTitleItem26)
        Me.BarButtonItem2.SuperTip = SuperToolTip4
        '
        'BarButtonItem9
        '
        Me.BarButtonItem9.Caption = "Imprimible de Sinistros"
        Me.BarButtonItem9.Id = 22
        Me.BarButtonItem9.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem9.Name = "BarButtonItem9"
        Me.BarButtonItem9.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem27.Text = "Imprimible de Sinistros"
        ToolTipItem22.LeftIndent = 6
        ToolTipItem22.Text = "Presione este botón para generar el imprimible."
        ToolTipTitleItem28.LeftIndent = 6
        ToolTipTitleItem28.Text = "Presione F1 para obtener ayuda"
        SuperToolTip6.Items.Add(ToolTipTitleItem27)
        SuperToolTip6.Items.Add(ToolTipItem22)
        SuperToolTip6.Items.Add(ToolTipTitleItem28)
        Me.BarButtonItem9.SuperTip = SuperToolTip6
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = ResourceStrings.GetString(-1354079918)
        Me.BarButtonItem4.Id = 26
        Me.BarButtonItem4.ImageOptions.LargeImageIndex = 6
        Me.BarButtonItem4.Name = ResourceStrings.GetString(-1354079811)
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem10)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Gráficos"
        '
        'BarButtonItem10
        '
        Me.BarButtonItem10.Caption = "Memoria Gráfica"
        Me.BarButtonItem10.Id = 14
        Me.BarButtonItem10.ImageOptions.LargeImageIndex = 1
        Me.BarButtonItem10.Name = "BarButtonItem10"
        Me.BarButtonItem10.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem29.Text = "Memoria Gráfica"
        ToolTipItem23.LeftIndent = 6
        ToolTipItem23.Text = "Presione este botón para acceder a la Memoria Gráfica."
        ToolTipTitleItem30.LeftIndent = 6
        ToolTipTitleItem30.Text = "Presione F1 para obtener ayuda"
        SuperToolTip7.Items.Add(ToolTipTitleItem29)
        SuperToolTip7.Items.Add(ToolTipItem23)
        SuperToolTip7.Items.Add(ToolTipTitleItem30)
        Me.BarButtonItem10.SuperTip = SuperToolTip7
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Archivo Histórico"
        Me.BarButtonItem1.Id = 15
        Me.BarButtonItem1.ImageOptions.LargeImageIndex = 3
        Me.BarButtonItem1.Name = "BarButtonItem1"
        Me.BarButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipTitleItem31.Text = "Archivo Histórico"
        ToolTipItem24.LeftIndent = 6
        ToolTipItem24.Text = "Presione este botón para acceder al Archivo Histórico."
        ToolTipTitleItem32.LeftIndent = 6
        ToolTipTitleItem32.Text = "Presione F1 para obtener ayuda"
        SuperToolTip8.Items.Add(ToolTipTitleItem31)
        SuperToolTip8.Items.Add(ToolTipItem24)
        SuperToolTip8.Items.Add(ToolTipTitleItem32)
        Me.BarButtonItem1.SuperTip = SuperToolTip8
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem3)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Refrescar"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "Recargar"
        Me.BarButtonItem3.Id = 16
        Me.BarButtonItem3.ImageOptions.LargeImageIndex = 2
        Me.BarButtonItem3.Name = "BarButtonItem3"
        Me.BarButtonItem3.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'GeneralLargeImageCollection
        '
        Me.GeneralLargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.GeneralLargeImageCollection.ImageStream = CType(resources.GetObject("GeneralLargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralLargeImageCollection.Images.SetKeyName(0, "Printer_32x32.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(1, "Browse.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(2, "Refresh.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(3, "Archive.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(4, "Sort.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(5, "Filter.png")
        Me.GeneralLargeImageCollection.Images.SetKeyName(6, "ClearFilter.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.LabelControl2)
        Me.LayoutControl1.Controls.Add(Me.LabelControl1)
        Me.LayoutControl1.Controls.Add(Me.GridControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.Root
        Me.LayoutControl1.Size = New System.Drawing.Size(790, 434)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'LabelControl2
        '
        Me.LabelControl2.Appearance.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl2.Appearance.Options.UseFont = True
        Me.LabelControl2.Location = New System.Drawing.Point(2, 2)
        Me.LabelControl2.Name = "LabelControl2"
        Me.LabelControl2.Size = New System.Drawing.Size(100, 13)
        Me.LabelControl2.StyleController = Me.LayoutControl1
        Me.LabelControl2.TabIndex = 9
        Me.LabelControl2.Text = "LabelControl2"
        '
        'LabelControl1
        '
        Me.LabelControl1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelControl1.Appearance.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LabelControl1.Appearance.Options.UseFont = True
        Me.LabelControl1.Location = New System.Drawing.Point(697, 2)
        Me.LabelControl1.Name = "LabelControl1"
        Me.LabelControl1.Size = New System.Drawing.Size(91, 13)
        Me.LabelControl1.StyleController = Me.LayoutControl1
        Me.LabelControl1.TabIndex = 8
        Me.LabelControl1.Text = "LabelControl1"
        '
        'Root
        '
        Me.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.Root.GroupBordersVisible = False
        Me.Root.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlGroup1, Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.Root.Name = "Root"
        Me.Root.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.Root.Size = New System.Drawing.Size(790, 434)
        Me.Root.TextVisible = False
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.Control = Me.GridControl1
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 17)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(790, 417)
        Me.LayoutControlGroup1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.LabelControl1
        Me.LayoutControlItem1.ControlAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.LayoutControlItem1.Location = New System.Drawing.Point(104, 0)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(686, 17)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.LabelControl2
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = ResourceStrings.GetString(-1354092899)
        Me.LayoutControlItem2.Size = New System.Drawing.Size(104, 17)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'InvoiceCancellationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(790, 599)
        Me.IconOptions.Icon = CType(resources.GetObject(ResourceStrings.GetString(-1354087914)), System.Drawing.Icon)
        Me.Name = ResourceStrings.GetString(-1354087820)
        Me.Text = "Comprobantes emitidos"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralLargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.Root, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend GridColumn1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn2 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn3 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn4 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn5 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn6 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridControl1 As DevExpress.XtraGrid.GridControl
    Friend GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend GridColumn7 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn8 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn9 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn10 As DevExpress.XtraGrid.Columns.GridColumn
    Friend GridColumn11 As DevExpress.XtraGrid.Columns.GridColumn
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
    Friend GridColumn27 As DevExpress.XtraGrid.Columns.GridColumn
    Friend RepositoryItemCheckEdit3 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend RepositoryItemCheckEdit1 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend RepositoryItemCheckEdit2 As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
    Friend RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend BarSubItem2 As DevExpress.XtraBars.BarSubItem
    Friend BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend BarButtonItem9 As DevExpress.XtraBars.BarButtonItem
    Friend BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend RibbonPageGroup4 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend BarButtonItem10 As DevExpress.XtraBars.BarButtonItem
    Friend BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend GeneralLargeImageCollection As DevExpress.Utils.ImageCollection
    Friend LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend LabelControl2 As DevExpress.XtraEditors.LabelControl
    Friend LabelControl1 As DevExpress.XtraEditors.LabelControl
    Friend Root As DevExpress.XtraLayout.LayoutControlGroup
    Friend LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
End Class
