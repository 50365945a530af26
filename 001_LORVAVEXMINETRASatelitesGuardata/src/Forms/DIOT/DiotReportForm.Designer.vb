Namespace Forms.DIOT
Partial Class DiotReportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiotReportForm))
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim GridLevelNode2 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim GridFormatRule1 As DevExpress.XtraGrid.GridFormatRule = New DevExpress.XtraGrid.GridFormatRule()
        Dim FormatConditionRuleValue1 As DevExpress.XtraEditors.FormatConditionRuleValue = New DevExpress.XtraEditors.FormatConditionRuleValue()
        Dim GridLevelNode3 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Me.PagoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FacturasGridControl = New DevExpress.XtraGrid.GridControl()
        Me.NotasDeCreditoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.FacturasGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.IDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RazonSocialEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RFCEmisorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RazonSocialReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RFCReceptorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.OrigenGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoComprobanteGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.UUIDGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.VersionGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MetodoPagoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.FormaDePagoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MonedaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TipoCambioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IVAGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalDePagosGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalDeCreditosGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.TotalPagadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.SaldoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PagadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.AplicaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.HasErrorGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.MensajeGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.NumPolizaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IVAGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ComercioExteriorGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ComercioExteriorGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.PagosGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.DIOTGridControl = New DevExpress.XtraGrid.GridControl()
        Me.DIOTGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.NotaDeCreditoGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.IncludeBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ExcludeBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.seleccionBarSubItem = New DevExpress.XtraBars.BarSubItem()
        Me.MarcarTodosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DesmarcarTodosBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.MarcarErroresBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DesmarcarErroresBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.GenerateDIOTButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SaveBatchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.SaveExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.ShowXMLBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DownLoadXMLBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.DownLoadPDFBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.settingsBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.CuentasBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.OperacionTabPane = New DevExpress.XtraBars.Navigation.TabPane()
        Me.FacturasTabNavigationPage = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.LayoutControl3 = New DevExpress.XtraLayout.LayoutControl()
        Me.IncludeSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ExcludeSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup3 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.DIOTTabNavigationPage = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.LayoutControl2 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup2 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ComercioExteriorTabNavigationPage = New DevExpress.XtraBars.Navigation.TabNavigationPage()
        Me.LayoutControl4 = New DevExpress.XtraLayout.LayoutControl()
        Me.IncludeCESimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ExcludeCESimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControlGroup4 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SearchSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.YearsComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.MonthsComboBoxEdit = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SimpleSeparator1 = New DevExpress.XtraLayout.SimpleSeparator()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.CompanySimpleLabelItem = New DevExpress.XtraLayout.SimpleLabelItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PagoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacturasGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NotasDeCreditoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacturasGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IVAGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComercioExteriorGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComercioExteriorGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PagosGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DIOTGridControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DIOTGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NotaDeCreditoGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.OperacionTabPane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OperacionTabPane.SuspendLayout()
        Me.FacturasTabNavigationPage.SuspendLayout()
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl3.SuspendLayout()
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DIOTTabNavigationPage.SuspendLayout()
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl2.SuspendLayout()
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ComercioExteriorTabNavigationPage.SuspendLayout()
        CType(Me.LayoutControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl4.SuspendLayout()
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YearsComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MonthsComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CompanySimpleLabelItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ApplicationButtonImageOptions.Image = CType(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image"), System.Drawing.Image)
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBatchBarButtonItem, Me.SaveExcelBarButtonItem, Me.GenerateDIOTButtonItem, Me.ShowXMLBarButtonItem, Me.DownLoadXMLBarButtonItem, Me.IncludeBarButtonItem, Me.ExcludeBarButtonItem, Me.PreviewBarButtonItem, Me.DownLoadPDFBarButtonItem, Me.settingsBarButtonItem, Me.seleccionBarSubItem, Me.MarcarTodosBarButtonItem, Me.DesmarcarTodosBarButtonItem, Me.MarcarErroresBarButtonItem, Me.DesmarcarErroresBarButtonItem, Me.BarButtonItem1, Me.BarButtonItem2, Me.CuentasBarButtonItem})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 28
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right
        Me.RibbonControl.SearchEditItem.EditWidth = 150
        Me.RibbonControl.SearchEditItem.Id = -5000
        Me.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.[True]
        Me.RibbonControl.Size = New System.Drawing.Size(1004, 141)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 141)
        Me.ClientPanel.Size = New System.Drawing.Size(1004, 469)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png")
        '
        'PagoGridView
        '
        Me.PagoGridView.GridControl = Me.FacturasGridControl
        Me.PagoGridView.Name = "PagoGridView"
        GridLevelNode1.LevelTemplate = Me.PagoGridView
        GridLevelNode1.RelationName = "Pagos"
        GridLevelNode2.LevelTemplate = Me.NotasDeCreditoGridView
        GridLevelNode2.RelationName = "Notas de credito"
        Me.FacturasGridControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1, GridLevelNode2})
        Me.FacturasGridControl.Location = New System.Drawing.Point(56, 12)
        Me.FacturasGridControl.MainView = Me.FacturasGridView
        Me.FacturasGridControl.MenuManager = Me.RibbonControl
        Me.FacturasGridControl.Name = "FacturasGridControl"
        Me.FacturasGridControl.Size = New System.Drawing.Size(912, 332)
        Me.FacturasGridControl.TabIndex = 0
        Me.FacturasGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.NotasDeCreditoGridView, Me.FacturasGridView, Me.PagoGridView})
        '
        'NotasDeCreditoGridView
        '
        Me.NotasDeCreditoGridView.GridControl = Me.FacturasGridControl
        Me.NotasDeCreditoGridView.Name = "NotasDeCreditoGridView"
        '
        'FacturasGridView
        '
        Me.FacturasGridView.AppearancePrint.GroupFooter.BackColor = System.Drawing.Color.WhiteSmoke
        Me.FacturasGridView.AppearancePrint.GroupFooter.Options.UseBackColor = True
        Me.FacturasGridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.IDGridColumn, Me.RazonSocialEmisorGridColumn, Me.RFCEmisorGridColumn, Me.RazonSocialReceptorGridColumn, Me.RFCReceptorGridColumn, Me.OrigenGridColumn, Me.TipoComprobanteGridColumn, Me.SerieGridColumn, Me.UUIDGridColumn, Me.VersionGridColumn, Me.MetodoPagoGridColumn, Me.FormaDePagoGridColumn, Me.MonedaGridColumn, Me.TipoCambioGridColumn, Me.IVAGridColumn, Me.TotalGridColumn, Me.TotalDePagosGridColumn, Me.TotalDeCreditosGridColumn, Me.TotalPagadoGridColumn, Me.SaldoGridColumn, Me.PagadoGridColumn, Me.AplicaGridColumn, Me.HasErrorGridColumn, Me.MensajeGridColumn, Me.NumPolizaGridColumn})
        GridFormatRule1.ApplyToRow = True
        GridFormatRule1.Name = "Format0"
        GridFormatRule1.Rule = FormatConditionRuleValue1
        Me.FacturasGridView.FormatRules.Add(GridFormatRule1)
        Me.FacturasGridView.GridControl = Me.FacturasGridControl
        Me.FacturasGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "Id", Nothing, "")})
        Me.FacturasGridView.Name = "FacturasGridView"
        Me.FacturasGridView.OptionsPrint.ExpandAllDetails = True
        Me.FacturasGridView.OptionsPrint.PrintDetails = True
        Me.FacturasGridView.OptionsPrint.PrintFilterInfo = True
        Me.FacturasGridView.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.FacturasGridView.OptionsSelection.EnableAppearanceFocusedRow = False
        Me.FacturasGridView.OptionsSelection.EnableAppearanceHideSelection = False
        Me.FacturasGridView.OptionsSelection.MultiSelect = True
        Me.FacturasGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.FacturasGridView.OptionsView.AutoCalcPreviewLineCount = True
        Me.FacturasGridView.OptionsView.ColumnAutoWidth = False
        Me.FacturasGridView.OptionsView.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleAlways
        Me.FacturasGridView.OptionsView.ShowFooter = True
        Me.FacturasGridView.OptionsView.ShowPreview = True
        Me.FacturasGridView.OptionsView.ShowViewCaption = True
        Me.FacturasGridView.ViewCaption = "Actividades de proveedores"
        '
        'IDGridColumn
        '
        Me.IDGridColumn.Caption = "ID"
        Me.IDGridColumn.FieldName = "ID"
        Me.IDGridColumn.Name = "IDGridColumn"
        Me.IDGridColumn.OptionsColumn.ReadOnly = True
        Me.IDGridColumn.Visible = True
        Me.IDGridColumn.VisibleIndex = 25
        '
        'RazonSocialEmisorGridColumn
        '
        Me.RazonSocialEmisorGridColumn.Caption = "Razón Social [Emisor]"
        Me.RazonSocialEmisorGridColumn.FieldName = "RazonSocialEmisor"
        Me.RazonSocialEmisorGridColumn.Name = "RazonSocialEmisorGridColumn"
        Me.RazonSocialEmisorGridColumn.OptionsColumn.ReadOnly = True
        Me.RazonSocialEmisorGridColumn.Visible = True
        Me.RazonSocialEmisorGridColumn.VisibleIndex = 1
        '
        'RFCEmisorGridColumn
        '
        Me.RFCEmisorGridColumn.Caption = "RFC Emisor"
        Me.RFCEmisorGridColumn.FieldName = "RFCEmisor"
        Me.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn"
        Me.RFCEmisorGridColumn.OptionsColumn.ReadOnly = True
        Me.RFCEmisorGridColumn.Visible = True
        Me.RFCEmisorGridColumn.VisibleIndex = 2
        '
        'RazonSocialReceptorGridColumn
        '
        Me.RazonSocialReceptorGridColumn.Caption = "Razón Social [Receptor]"
        Me.RazonSocialReceptorGridColumn.FieldName = "RazonSocialReceptor"
        Me.RazonSocialReceptorGridColumn.Name = "RazonSocialReceptorGridColumn"
        Me.RazonSocialReceptorGridColumn.OptionsColumn.ReadOnly = True
        Me.RazonSocialReceptorGridColumn.Visible = True
        Me.RazonSocialReceptorGridColumn.VisibleIndex = 3
        '
        'RFCReceptorGridColumn
        '
        Me.RFCReceptorGridColumn.Caption = "RFC Receptor"
        Me.RFCReceptorGridColumn.FieldName = "RFCReceptor"
        Me.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn"
        Me.RFCReceptorGridColumn.OptionsColumn.ReadOnly = True
        Me.RFCReceptorGridColumn.Visible = True
        Me.RFCReceptorGridColumn.VisibleIndex = 4
        '
        'OrigenGridColumn
        '
        Me.OrigenGridColumn.Caption = "Origen"
        Me.OrigenGridColumn.FieldName = "Origen"
        Me.OrigenGridColumn.Name = "OrigenGridColumn"
        Me.OrigenGridColumn.OptionsColumn.ReadOnly = True
        Me.OrigenGridColumn.Visible = True
        Me.OrigenGridColumn.VisibleIndex = 5
        '
        'TipoComprobanteGridColumn
        '
        Me.TipoComprobanteGridColumn.Caption = "Tipo de Comprobante"
        Me.TipoComprobanteGridColumn.FieldName = "TipoComprobante"
        Me.TipoComprobanteGridColumn.Name = "TipoComprobanteGridColumn"
        Me.TipoComprobanteGridColumn.OptionsColumn.ReadOnly = True
        Me.TipoComprobanteGridColumn.Visible = True
        Me.TipoComprobanteGridColumn.VisibleIndex = 6
        '
        'SerieGridColumn
        '
        Me.SerieGridColumn.Caption = "Serie"
        Me.SerieGridColumn.FieldName = "Serie"
        Me.SerieGridColumn.Name = "SerieGridColumn"
        Me.SerieGridColumn.OptionsColumn.ReadOnly = True
        Me.SerieGridColumn.Visible = True
        Me.SerieGridColumn.VisibleIndex = 7
        '
        'UUIDGridColumn
        '
        Me.UUIDGridColumn.Caption = "UUID"
        Me.UUIDGridColumn.FieldName = "UUID"
        Me.UUIDGridColumn.Name = "UUIDGridColumn"
        Me.UUIDGridColumn.OptionsColumn.ReadOnly = True
        Me.UUIDGridColumn.Visible = True
        Me.UUIDGridColumn.VisibleIndex = 8
        '
        'VersionGridColumn
        '
        Me.VersionGridColumn.Caption = "Versión"
        Me.VersionGridColumn.FieldName = "Version"
        Me.VersionGridColumn.Name = "VersionGridColumn"
        Me.VersionGridColumn.OptionsColumn.ReadOnly = True
        Me.VersionGridColumn.Visible = True
        Me.VersionGridColumn.VisibleIndex = 9
        '
        'MetodoPagoGridColumn
        '
        Me.MetodoPagoGridColumn.Caption = "Metodo de pago"
        Me.MetodoPagoGridColumn.FieldName = "MetodoDePago"
        Me.MetodoPagoGridColumn.Name = "MetodoPagoGridColumn"
        Me.MetodoPagoGridColumn.OptionsColumn.ReadOnly = True
        Me.MetodoPagoGridColumn.Visible = True
        Me.MetodoPagoGridColumn.VisibleIndex = 10
        '
        'FormaDePagoGridColumn
        '
        Me.FormaDePagoGridColumn.Caption = "Forma de Pago"
        Me.FormaDePagoGridColumn.FieldName = "FormaDePago"
        Me.FormaDePagoGridColumn.Name = "FormaDePagoGridColumn"
        Me.FormaDePagoGridColumn.OptionsColumn.ReadOnly = True
        Me.FormaDePagoGridColumn.Visible = True
        Me.FormaDePagoGridColumn.VisibleIndex = 11
        '
        'MonedaGridColumn
        '
        Me.MonedaGridColumn.Caption = "Moneda"
        Me.MonedaGridColumn.FieldName = "Moneda"
        Me.MonedaGridColumn.Name = "MonedaGridColumn"
        Me.MonedaGridColumn.OptionsColumn.ReadOnly = True
        Me.MonedaGridColumn.Visible = True
        Me.MonedaGridColumn.VisibleIndex = 12
        '
        'TipoCambioGridColumn
        '
        Me.TipoCambioGridColumn.Caption = "Tipo de Cambio"
        Me.TipoCambioGridColumn.FieldName = "TipoCambio"
        Me.TipoCambioGridColumn.Name = "TipoCambioGridColumn"
        Me.TipoCambioGridColumn.OptionsColumn.ReadOnly = True
        Me.TipoCambioGridColumn.Visible = True
        Me.TipoCambioGridColumn.VisibleIndex = 14
        '
        'IVAGridColumn
        '
        Me.IVAGridColumn.Caption = "IVA"
        Me.IVAGridColumn.FieldName = "IVA"
        Me.IVAGridColumn.Name = "IVAGridColumn"
        Me.IVAGridColumn.OptionsColumn.ReadOnly = True
        Me.IVAGridColumn.Visible = True
        Me.IVAGridColumn.VisibleIndex = 13
        '
        'TotalGridColumn
        '
        Me.TotalGridColumn.Caption = "Total"
        Me.TotalGridColumn.FieldName = "Total"
        Me.TotalGridColumn.Name = "TotalGridColumn"
        Me.TotalGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalGridColumn.Visible = True
        Me.TotalGridColumn.VisibleIndex = 15
        '
        'TotalDePagosGridColumn
        '
        Me.TotalDePagosGridColumn.Caption = "Total [Pagos]"
        Me.TotalDePagosGridColumn.FieldName = "TotalDePagos"
        Me.TotalDePagosGridColumn.Name = "TotalDePagosGridColumn"
        Me.TotalDePagosGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalDePagosGridColumn.Visible = True
        Me.TotalDePagosGridColumn.VisibleIndex = 16
        '
        'TotalDeCreditosGridColumn
        '
        Me.TotalDeCreditosGridColumn.Caption = "Total [Notas de credito]"
        Me.TotalDeCreditosGridColumn.FieldName = "TotalDeNotas"
        Me.TotalDeCreditosGridColumn.Name = "TotalDeCreditosGridColumn"
        Me.TotalDeCreditosGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalDeCreditosGridColumn.Visible = True
        Me.TotalDeCreditosGridColumn.VisibleIndex = 17
        '
        'TotalPagadoGridColumn
        '
        Me.TotalPagadoGridColumn.Caption = "Total Pagado"
        Me.TotalPagadoGridColumn.FieldName = "TotalPagado"
        Me.TotalPagadoGridColumn.Name = "TotalPagadoGridColumn"
        Me.TotalPagadoGridColumn.OptionsColumn.ReadOnly = True
        Me.TotalPagadoGridColumn.Visible = True
        Me.TotalPagadoGridColumn.VisibleIndex = 18
        '
        'SaldoGridColumn
        '
        Me.SaldoGridColumn.Caption = "Saldo"
        Me.SaldoGridColumn.FieldName = "Saldo"
        Me.SaldoGridColumn.Name = "SaldoGridColumn"
        Me.SaldoGridColumn.OptionsColumn.ReadOnly = True
        Me.SaldoGridColumn.Visible = True
        Me.SaldoGridColumn.VisibleIndex = 19
        '
        'PagadoGridColumn
        '
        Me.PagadoGridColumn.Caption = "Pagado"
        Me.PagadoGridColumn.FieldName = "Pagado"
        Me.PagadoGridColumn.Name = "PagadoGridColumn"
        Me.PagadoGridColumn.OptionsColumn.ReadOnly = True
        Me.PagadoGridColumn.Visible = True
        Me.PagadoGridColumn.VisibleIndex = 20
        '
        'AplicaGridColumn
        '
        Me.AplicaGridColumn.Caption = "Aplica"
        Me.AplicaGridColumn.FieldName = "Aplica"
        Me.AplicaGridColumn.Name = "AplicaGridColumn"
        Me.AplicaGridColumn.Visible = True
        Me.AplicaGridColumn.VisibleIndex = 21
        '
        'HasErrorGridColumn
        '
        Me.HasErrorGridColumn.Caption = "¿Válido?"
        Me.HasErrorGridColumn.FieldName = "HasError"
        Me.HasErrorGridColumn.Name = "HasErrorGridColumn"
        Me.HasErrorGridColumn.OptionsColumn.ReadOnly = True
        Me.HasErrorGridColumn.Visible = True
        Me.HasErrorGridColumn.VisibleIndex = 22
        '
        'MensajeGridColumn
        '
        Me.MensajeGridColumn.Caption = "Mensaje"
        Me.MensajeGridColumn.FieldName = "Mensaje"
        Me.MensajeGridColumn.Name = "MensajeGridColumn"
        Me.MensajeGridColumn.OptionsColumn.ReadOnly = True
        Me.MensajeGridColumn.Visible = True
        Me.MensajeGridColumn.VisibleIndex = 23
        '
        'NumPolizaGridColumn
        '
        Me.NumPolizaGridColumn.Caption = "Numero de Poliza"
        Me.NumPolizaGridColumn.FieldName = "NumeroPoliza"
        Me.NumPolizaGridColumn.Name = "NumPolizaGridColumn"
        Me.NumPolizaGridColumn.Visible = True
        Me.NumPolizaGridColumn.VisibleIndex = 24
        '
        'IVAGridView
        '
        Me.IVAGridView.GridControl = Me.ComercioExteriorGridControl
        Me.IVAGridView.Name = "IVAGridView"
        Me.IVAGridView.OptionsBehavior.ReadOnly = True
        Me.IVAGridView.OptionsView.ColumnAutoWidth = False
        GridLevelNode3.LevelTemplate = Me.IVAGridView
        GridLevelNode3.RelationName = "Level1"
        Me.ComercioExteriorGridControl.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode3})
        Me.ComercioExteriorGridControl.Location = New System.Drawing.Point(56, 12)
        Me.ComercioExteriorGridControl.MainView = Me.ComercioExteriorGridView
        Me.ComercioExteriorGridControl.MenuManager = Me.RibbonControl
        Me.ComercioExteriorGridControl.Name = "ComercioExteriorGridControl"
        Me.ComercioExteriorGridControl.Size = New System.Drawing.Size(912, 337)
        Me.ComercioExteriorGridControl.TabIndex = 0
        Me.ComercioExteriorGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.ComercioExteriorGridView, Me.IVAGridView})
        '
        'ComercioExteriorGridView
        '
        Me.ComercioExteriorGridView.GridControl = Me.ComercioExteriorGridControl
        Me.ComercioExteriorGridView.Name = "ComercioExteriorGridView"
        Me.ComercioExteriorGridView.OptionsBehavior.ReadOnly = True
        Me.ComercioExteriorGridView.OptionsSelection.MultiSelect = True
        Me.ComercioExteriorGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
        Me.ComercioExteriorGridView.OptionsView.ColumnAutoWidth = False
        Me.ComercioExteriorGridView.OptionsView.ShowViewCaption = True
        Me.ComercioExteriorGridView.ViewCaption = "IVA de Importación"
        '
        'PagosGridView
        '
        Me.PagosGridView.GridControl = Me.DIOTGridControl
        Me.PagosGridView.Name = "PagosGridView"
        '
        'DIOTGridControl
        '
        Me.DIOTGridControl.Location = New System.Drawing.Point(12, 12)
        Me.DIOTGridControl.MainView = Me.DIOTGridView
        Me.DIOTGridControl.MenuManager = Me.RibbonControl
        Me.DIOTGridControl.Name = "DIOTGridControl"
        Me.DIOTGridControl.Size = New System.Drawing.Size(956, 337)
        Me.DIOTGridControl.TabIndex = 0
        Me.DIOTGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.DIOTGridView, Me.NotaDeCreditoGridView, Me.PagosGridView})
        '
        'DIOTGridView
        '
        Me.DIOTGridView.GridControl = Me.DIOTGridControl
        Me.DIOTGridView.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.None, "Id", Nothing, "")})
        Me.DIOTGridView.Name = "DIOTGridView"
        Me.DIOTGridView.OptionsBehavior.Editable = False
        Me.DIOTGridView.OptionsBehavior.ReadOnly = True
        Me.DIOTGridView.OptionsView.ColumnAutoWidth = False
        Me.DIOTGridView.OptionsView.ShowFooter = True
        Me.DIOTGridView.OptionsView.ShowViewCaption = True
        Me.DIOTGridView.ViewCaption = "Actividades de proveedores"
        '
        'NotaDeCreditoGridView
        '
        Me.NotaDeCreditoGridView.GridControl = Me.DIOTGridControl
        Me.NotaDeCreditoGridView.Name = "NotaDeCreditoGridView"
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup3, Me.RibbonPageGroup2, Me.RibbonPageGroup4})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "General"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.IncludeBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ExcludeBarButtonItem)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.seleccionBarSubItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "General"
        '
        'IncludeBarButtonItem
        '
        Me.IncludeBarButtonItem.Caption = "Incluir"
        Me.IncludeBarButtonItem.Id = 15
        Me.IncludeBarButtonItem.ImageOptions.Image = My.Resources.Resources.Symbol_Check
        Me.IncludeBarButtonItem.Name = "IncludeBarButtonItem"
        Me.IncludeBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'ExcludeBarButtonItem
        '
        Me.ExcludeBarButtonItem.Caption = "Excluir"
        Me.ExcludeBarButtonItem.Id = 16
        Me.ExcludeBarButtonItem.ImageOptions.Image = My.Resources.Resources.Symbol_Delete_12x12
        Me.ExcludeBarButtonItem.Name = "ExcludeBarButtonItem"
        Me.ExcludeBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'seleccionBarSubItem
        '
        Me.seleccionBarSubItem.Caption = "Selección"
        Me.seleccionBarSubItem.Id = 20
        Me.seleccionBarSubItem.ImageOptions.Image = CType(resources.GetObject("seleccionBarSubItem.ImageOptions.Image"), System.Drawing.Image)
        Me.seleccionBarSubItem.ImageOptions.LargeImage = CType(resources.GetObject("seleccionBarSubItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.seleccionBarSubItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.MarcarTodosBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.DesmarcarTodosBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.MarcarErroresBarButtonItem), New DevExpress.XtraBars.LinkPersistInfo(Me.DesmarcarErroresBarButtonItem)})
        Me.seleccionBarSubItem.Name = "seleccionBarSubItem"
        '
        'MarcarTodosBarButtonItem
        '
        Me.MarcarTodosBarButtonItem.Caption = "Marcar Todos"
        Me.MarcarTodosBarButtonItem.Id = 21
        Me.MarcarTodosBarButtonItem.Name = "MarcarTodosBarButtonItem"
        '
        'DesmarcarTodosBarButtonItem
        '
        Me.DesmarcarTodosBarButtonItem.Caption = "Desmarcar Todos"
        Me.DesmarcarTodosBarButtonItem.Id = 22
        Me.DesmarcarTodosBarButtonItem.Name = "DesmarcarTodosBarButtonItem"
        '
        'MarcarErroresBarButtonItem
        '
        Me.MarcarErroresBarButtonItem.Caption = "Marcar con Errores"
        Me.MarcarErroresBarButtonItem.Id = 23
        Me.MarcarErroresBarButtonItem.Name = "MarcarErroresBarButtonItem"
        '
        'DesmarcarErroresBarButtonItem
        '
        Me.DesmarcarErroresBarButtonItem.Caption = "Desmarcar con Errores"
        Me.DesmarcarErroresBarButtonItem.Id = 24
        Me.DesmarcarErroresBarButtonItem.Name = "DesmarcarErroresBarButtonItem"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.GenerateDIOTButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.SaveBatchBarButtonItem)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.SaveExcelBarButtonItem)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Reporte"
        '
        'GenerateDIOTButtonItem
        '
        Me.GenerateDIOTButtonItem.Caption = "Generar DIOT"
        Me.GenerateDIOTButtonItem.Id = 12
        Me.GenerateDIOTButtonItem.ImageOptions.Image = CType(resources.GetObject("GenerateDIOTButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.GenerateDIOTButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("GenerateDIOTButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.GenerateDIOTButtonItem.Name = "GenerateDIOTButtonItem"
        '
        'SaveBatchBarButtonItem
        '
        Me.SaveBatchBarButtonItem.Caption = "Generar TXT Batch"
        Me.SaveBatchBarButtonItem.Id = 9
        Me.SaveBatchBarButtonItem.ImageOptions.LargeImageIndex = 1
        Me.SaveBatchBarButtonItem.Name = "SaveBatchBarButtonItem"
        '
        'SaveExcelBarButtonItem
        '
        Me.SaveExcelBarButtonItem.Caption = "Generar Excel DIOT"
        Me.SaveExcelBarButtonItem.Id = 10
        Me.SaveExcelBarButtonItem.ImageOptions.LargeImageIndex = 0
        Me.SaveExcelBarButtonItem.Name = "SaveExcelBarButtonItem"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.ShowXMLBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.PreviewBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.DownLoadXMLBarButtonItem)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.DownLoadPDFBarButtonItem)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Herramientas"
        '
        'ShowXMLBarButtonItem
        '
        Me.ShowXMLBarButtonItem.Caption = "Ver XML"
        Me.ShowXMLBarButtonItem.Id = 13
        Me.ShowXMLBarButtonItem.ImageOptions.LargeImage = My.Resources.Resources._5
        Me.ShowXMLBarButtonItem.Name = "ShowXMLBarButtonItem"
        '
        'PreviewBarButtonItem
        '
        Me.PreviewBarButtonItem.Caption = "Visualizar"
        Me.PreviewBarButtonItem.Id = 17
        Me.PreviewBarButtonItem.ImageOptions.Image = CType(resources.GetObject("PreviewBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.PreviewBarButtonItem.ImageOptions.LargeImage = My.Resources.Resources._22
        Me.PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        '
        'DownLoadXMLBarButtonItem
        '
        Me.DownLoadXMLBarButtonItem.Caption = "Descargar XML"
        Me.DownLoadXMLBarButtonItem.Id = 14
        Me.DownLoadXMLBarButtonItem.ImageOptions.Image = CType(resources.GetObject("DownLoadXMLBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.DownLoadXMLBarButtonItem.Name = "DownLoadXMLBarButtonItem"
        '
        'DownLoadPDFBarButtonItem
        '
        Me.DownLoadPDFBarButtonItem.Caption = "Descargar PDF"
        Me.DownLoadPDFBarButtonItem.Id = 18
        Me.DownLoadPDFBarButtonItem.ImageOptions.Image = CType(resources.GetObject("DownLoadPDFBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.DownLoadPDFBarButtonItem.Name = "DownLoadPDFBarButtonItem"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.settingsBarButtonItem)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.CuentasBarButtonItem)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Configuración"
        '
        'settingsBarButtonItem
        '
        Me.settingsBarButtonItem.Caption = "Configuración"
        Me.settingsBarButtonItem.Id = 19
        Me.settingsBarButtonItem.ImageOptions.Image = CType(resources.GetObject("settingsBarButtonItem.ImageOptions.Image"), System.Drawing.Image)
        Me.settingsBarButtonItem.ImageOptions.LargeImage = CType(resources.GetObject("settingsBarButtonItem.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.settingsBarButtonItem.Name = "settingsBarButtonItem"
        '
        'CuentasBarButtonItem
        '
        Me.CuentasBarButtonItem.Caption = "Cuentas"
        Me.CuentasBarButtonItem.Id = 27
        Me.CuentasBarButtonItem.Name = "CuentasBarButtonItem"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "ExcelIcon64.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Report.png")
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.OperacionTabPane)
        Me.LayoutControl1.Controls.Add(Me.SearchSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.YearsComboBoxEdit)
        Me.LayoutControl1.Controls.Add(Me.MonthsComboBoxEdit)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(550, 413, 650, 400))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(1004, 469)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'OperacionTabPane
        '
        Me.OperacionTabPane.Controls.Add(Me.FacturasTabNavigationPage)
        Me.OperacionTabPane.Controls.Add(Me.DIOTTabNavigationPage)
        Me.OperacionTabPane.Controls.Add(Me.ComercioExteriorTabNavigationPage)
        Me.OperacionTabPane.Location = New System.Drawing.Point(12, 72)
        Me.OperacionTabPane.Name = "OperacionTabPane"
        Me.OperacionTabPane.Pages.AddRange(New DevExpress.XtraBars.Navigation.NavigationPageBase() {Me.FacturasTabNavigationPage, Me.ComercioExteriorTabNavigationPage, Me.DIOTTabNavigationPage})
        Me.OperacionTabPane.RegularSize = New System.Drawing.Size(980, 385)
        Me.OperacionTabPane.SelectedPage = Me.FacturasTabNavigationPage
        Me.OperacionTabPane.Size = New System.Drawing.Size(980, 385)
        Me.OperacionTabPane.TabIndex = 5
        Me.OperacionTabPane.Text = "Comercio Exterior"
        '
        'FacturasTabNavigationPage
        '
        Me.FacturasTabNavigationPage.Caption = "Facturas"
        Me.FacturasTabNavigationPage.Controls.Add(Me.LayoutControl3)
        Me.FacturasTabNavigationPage.Name = "FacturasTabNavigationPage"
        Me.FacturasTabNavigationPage.Size = New System.Drawing.Size(980, 356)
        '
        'LayoutControl3
        '
        Me.LayoutControl3.Controls.Add(Me.IncludeSimpleButton)
        Me.LayoutControl3.Controls.Add(Me.ExcludeSimpleButton)
        Me.LayoutControl3.Controls.Add(Me.FacturasGridControl)
        Me.LayoutControl3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl3.Name = "LayoutControl3"
        Me.LayoutControl3.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl3.Root = Me.LayoutControlGroup3
        Me.LayoutControl3.Size = New System.Drawing.Size(980, 356)
        Me.LayoutControl3.TabIndex = 8
        Me.LayoutControl3.Text = "LayoutControl3"
        '
        'IncludeSimpleButton
        '
        Me.IncludeSimpleButton.ImageOptions.Image = CType(resources.GetObject("IncludeSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.IncludeSimpleButton.Location = New System.Drawing.Point(12, 12)
        Me.IncludeSimpleButton.Name = "IncludeSimpleButton"
        Me.IncludeSimpleButton.Size = New System.Drawing.Size(40, 38)
        Me.IncludeSimpleButton.StyleController = Me.LayoutControl3
        Me.IncludeSimpleButton.TabIndex = 5
        '
        'ExcludeSimpleButton
        '
        Me.ExcludeSimpleButton.ImageOptions.Image = CType(resources.GetObject("ExcludeSimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.ExcludeSimpleButton.Location = New System.Drawing.Point(12, 54)
        Me.ExcludeSimpleButton.Name = "ExcludeSimpleButton"
        Me.ExcludeSimpleButton.Size = New System.Drawing.Size(40, 38)
        Me.ExcludeSimpleButton.StyleController = Me.LayoutControl3
        Me.ExcludeSimpleButton.TabIndex = 4
        '
        'LayoutControlGroup3
        '
        Me.LayoutControlGroup3.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup3.GroupBordersVisible = False
        Me.LayoutControlGroup3.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem6, Me.LayoutControlItem8, Me.LayoutControlItem9})
        Me.LayoutControlGroup3.Name = "LayoutControlGroup3"
        Me.LayoutControlGroup3.Size = New System.Drawing.Size(980, 356)
        Me.LayoutControlGroup3.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.FacturasGridControl
        Me.LayoutControlItem6.Location = New System.Drawing.Point(44, 0)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(916, 336)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextVisible = False
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.ExcludeSimpleButton
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 42)
        Me.LayoutControlItem8.MaxSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem8.MinSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(44, 294)
        Me.LayoutControlItem8.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem8.TextVisible = False
        Me.LayoutControlItem8.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.IncludeSimpleButton
        Me.LayoutControlItem9.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem9.MaxSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem9.MinSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem9.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem9.TextVisible = False
        Me.LayoutControlItem9.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'DIOTTabNavigationPage
        '
        Me.DIOTTabNavigationPage.Caption = "Reporte DIOT"
        Me.DIOTTabNavigationPage.Controls.Add(Me.LayoutControl2)
        Me.DIOTTabNavigationPage.Name = "DIOTTabNavigationPage"
        Me.DIOTTabNavigationPage.Size = New System.Drawing.Size(980, 361)
        '
        'LayoutControl2
        '
        Me.LayoutControl2.Controls.Add(Me.DIOTGridControl)
        Me.LayoutControl2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl2.Name = "LayoutControl2"
        Me.LayoutControl2.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl2.Root = Me.LayoutControlGroup2
        Me.LayoutControl2.Size = New System.Drawing.Size(980, 361)
        Me.LayoutControl2.TabIndex = 7
        Me.LayoutControl2.Text = "LayoutControl2"
        '
        'LayoutControlGroup2
        '
        Me.LayoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup2.GroupBordersVisible = False
        Me.LayoutControlGroup2.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem3})
        Me.LayoutControlGroup2.Name = "LayoutControlGroup2"
        Me.LayoutControlGroup2.Size = New System.Drawing.Size(980, 361)
        Me.LayoutControlGroup2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.DIOTGridControl
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(960, 341)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'ComercioExteriorTabNavigationPage
        '
        Me.ComercioExteriorTabNavigationPage.Caption = "Comercio Exterior"
        Me.ComercioExteriorTabNavigationPage.Controls.Add(Me.LayoutControl4)
        Me.ComercioExteriorTabNavigationPage.Name = "ComercioExteriorTabNavigationPage"
        Me.ComercioExteriorTabNavigationPage.Size = New System.Drawing.Size(980, 361)
        '
        'LayoutControl4
        '
        Me.LayoutControl4.Controls.Add(Me.IncludeCESimpleButton)
        Me.LayoutControl4.Controls.Add(Me.ExcludeCESimpleButton)
        Me.LayoutControl4.Controls.Add(Me.ComercioExteriorGridControl)
        Me.LayoutControl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl4.Name = "LayoutControl4"
        Me.LayoutControl4.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl4.Root = Me.LayoutControlGroup4
        Me.LayoutControl4.Size = New System.Drawing.Size(980, 361)
        Me.LayoutControl4.TabIndex = 1
        Me.LayoutControl4.Text = "LayoutControl4"
        '
        'IncludeCESimpleButton
        '
        Me.IncludeCESimpleButton.ImageOptions.Image = CType(resources.GetObject("IncludeCESimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.IncludeCESimpleButton.Location = New System.Drawing.Point(12, 12)
        Me.IncludeCESimpleButton.Name = "IncludeCESimpleButton"
        Me.IncludeCESimpleButton.Size = New System.Drawing.Size(40, 38)
        Me.IncludeCESimpleButton.StyleController = Me.LayoutControl4
        Me.IncludeCESimpleButton.TabIndex = 5
        '
        'ExcludeCESimpleButton
        '
        Me.ExcludeCESimpleButton.ImageOptions.Image = CType(resources.GetObject("ExcludeCESimpleButton.ImageOptions.Image"), System.Drawing.Image)
        Me.ExcludeCESimpleButton.Location = New System.Drawing.Point(12, 54)
        Me.ExcludeCESimpleButton.Name = "ExcludeCESimpleButton"
        Me.ExcludeCESimpleButton.Size = New System.Drawing.Size(40, 38)
        Me.ExcludeCESimpleButton.StyleController = Me.LayoutControl4
        Me.ExcludeCESimpleButton.TabIndex = 4
        '
        'LayoutControlGroup4
        '
        Me.LayoutControlGroup4.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup4.GroupBordersVisible = False
        Me.LayoutControlGroup4.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem7, Me.LayoutControlItem10, Me.LayoutControlItem11})
        Me.LayoutControlGroup4.Name = "LayoutControlGroup4"
        Me.LayoutControlGroup4.Size = New System.Drawing.Size(980, 361)
        Me.LayoutControlGroup4.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.ComercioExteriorGridControl
        Me.LayoutControlItem7.Location = New System.Drawing.Point(44, 0)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(916, 341)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.ExcludeCESimpleButton
        Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 42)
        Me.LayoutControlItem10.MaxSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem10.MinSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(44, 299)
        Me.LayoutControlItem10.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextVisible = False
        Me.LayoutControlItem10.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.IncludeCESimpleButton
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem11.MaxSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem11.MinSize = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(44, 42)
        Me.LayoutControlItem11.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextVisible = False
        Me.LayoutControlItem11.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never
        '
        'SearchSimpleButton
        '
        Me.SearchSimpleButton.Location = New System.Drawing.Point(353, 12)
        Me.SearchSimpleButton.Name = "SearchSimpleButton"
        Me.SearchSimpleButton.Size = New System.Drawing.Size(129, 22)
        Me.SearchSimpleButton.StyleController = Me.LayoutControl1
        Me.SearchSimpleButton.TabIndex = 3
        Me.SearchSimpleButton.Text = "Buscar"
        '
        'YearsComboBoxEdit
        '
        Me.YearsComboBoxEdit.Location = New System.Drawing.Point(42, 12)
        Me.YearsComboBoxEdit.MenuManager = Me.RibbonControl
        Me.YearsComboBoxEdit.Name = "YearsComboBoxEdit"
        Me.YearsComboBoxEdit.Properties.AllowDropDownWhenReadOnly = DevExpress.Utils.DefaultBoolean.[False]
        Me.YearsComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.YearsComboBoxEdit.Properties.DropDownRows = 12
        Me.YearsComboBoxEdit.Size = New System.Drawing.Size(133, 20)
        Me.YearsComboBoxEdit.StyleController = Me.LayoutControl1
        Me.YearsComboBoxEdit.TabIndex = 0
        '
        'MonthsComboBoxEdit
        '
        Me.MonthsComboBoxEdit.Location = New System.Drawing.Point(214, 12)
        Me.MonthsComboBoxEdit.MenuManager = Me.RibbonControl
        Me.MonthsComboBoxEdit.Name = "MonthsComboBoxEdit"
        Me.MonthsComboBoxEdit.Properties.AllowDropDownWhenReadOnly = DevExpress.Utils.DefaultBoolean.[False]
        Me.MonthsComboBoxEdit.Properties.AutoHeight = False
        Me.MonthsComboBoxEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.MonthsComboBoxEdit.Properties.DropDownRows = 12
        Me.MonthsComboBoxEdit.Size = New System.Drawing.Size(127, 22)
        Me.MonthsComboBoxEdit.StyleController = Me.LayoutControl1
        Me.MonthsComboBoxEdit.TabIndex = 2
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.SimpleSeparator1, Me.LayoutControlItem4, Me.CompanySimpleLabelItem, Me.EmptySpaceItem1, Me.LayoutControlItem5})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(1004, 469)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.MonthsComboBoxEdit
        Me.LayoutControlItem1.Location = New System.Drawing.Point(172, 0)
        Me.LayoutControlItem1.MaxSize = New System.Drawing.Size(169, 26)
        Me.LayoutControlItem1.MinSize = New System.Drawing.Size(169, 26)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Padding = New DevExpress.XtraLayout.Utils.Padding(2, 10, 2, 2)
        Me.LayoutControlItem1.Size = New System.Drawing.Size(169, 26)
        Me.LayoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem1.Text = "Mes"
        Me.LayoutControlItem1.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(19, 13)
        Me.LayoutControlItem1.TextToControlDistance = 11
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.YearsComboBoxEdit
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.MaxSize = New System.Drawing.Size(172, 26)
        Me.LayoutControlItem2.MinSize = New System.Drawing.Size(172, 26)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(172, 26)
        Me.LayoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem2.Spacing = New DevExpress.XtraLayout.Utils.Padding(0, 5, 0, 0)
        Me.LayoutControlItem2.Text = "Año"
        Me.LayoutControlItem2.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(19, 13)
        Me.LayoutControlItem2.TextToControlDistance = 11
        '
        'SimpleSeparator1
        '
        Me.SimpleSeparator1.AllowHotTrack = False
        Me.SimpleSeparator1.Location = New System.Drawing.Point(0, 49)
        Me.SimpleSeparator1.Name = "SimpleSeparator1"
        Me.SimpleSeparator1.Size = New System.Drawing.Size(984, 11)
        Me.SimpleSeparator1.Spacing = New DevExpress.XtraLayout.Utils.Padding(0, 0, 5, 5)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.SearchSimpleButton
        Me.LayoutControlItem4.Location = New System.Drawing.Point(341, 0)
        Me.LayoutControlItem4.MaxSize = New System.Drawing.Size(133, 26)
        Me.LayoutControlItem4.MinSize = New System.Drawing.Size(133, 26)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(133, 26)
        Me.LayoutControlItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'CompanySimpleLabelItem
        '
        Me.CompanySimpleLabelItem.AllowHotTrack = False
        Me.CompanySimpleLabelItem.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CompanySimpleLabelItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black
        Me.CompanySimpleLabelItem.AppearanceItemCaption.Options.UseFont = True
        Me.CompanySimpleLabelItem.AppearanceItemCaption.Options.UseForeColor = True
        Me.CompanySimpleLabelItem.Location = New System.Drawing.Point(0, 26)
        Me.CompanySimpleLabelItem.Name = "CompanySimpleLabelItem"
        Me.CompanySimpleLabelItem.Padding = New DevExpress.XtraLayout.Utils.Padding(2, 2, 5, 5)
        Me.CompanySimpleLabelItem.Size = New System.Drawing.Size(984, 23)
        Me.CompanySimpleLabelItem.Text = "Datos de la empresa: "
        Me.CompanySimpleLabelItem.TextSize = New System.Drawing.Size(122, 13)
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(474, 0)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(510, 26)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.OperacionTabPane
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 60)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(984, 389)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "BarButtonItem1"
        Me.BarButtonItem1.Id = 25
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "BarButtonItem2"
        Me.BarButtonItem2.Id = 26
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'DiotReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1004, 634)
        Me.IconOptions.Icon = CType(resources.GetObject("xGDP100010.IconOptions.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "xGDP100010"
        Me.ProgramadorAutor = "Ing Mario Pérez Luna"
        Me.Text = "Declaración Informativa de Operaciones con Terceros (DIOT)"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PagoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturasGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NotasDeCreditoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacturasGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IVAGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComercioExteriorGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComercioExteriorGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PagosGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DIOTGridControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DIOTGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NotaDeCreditoGridView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.OperacionTabPane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OperacionTabPane.ResumeLayout(False)
        Me.FacturasTabNavigationPage.ResumeLayout(False)
        CType(Me.LayoutControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl3.ResumeLayout(False)
        CType(Me.LayoutControlGroup3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DIOTTabNavigationPage.ResumeLayout(False)
        CType(Me.LayoutControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl2.ResumeLayout(False)
        CType(Me.LayoutControlGroup2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ComercioExteriorTabNavigationPage.ResumeLayout(False)
        CType(Me.LayoutControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl4.ResumeLayout(False)
        CType(Me.LayoutControlGroup4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YearsComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MonthsComboBoxEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SimpleSeparator1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CompanySimpleLabelItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
