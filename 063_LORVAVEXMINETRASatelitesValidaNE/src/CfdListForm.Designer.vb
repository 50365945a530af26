Partial Class CfdListForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim GridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CfdListForm))
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn38 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn39 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn40 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn41 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn42 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn43 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn44 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn45 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn46 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GC1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn20A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn42A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn51 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn53 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn54 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn55 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn56 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn57 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn50 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn52 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn14A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn58 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn62 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn16A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn59 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn60 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn29 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn30 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn17A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn19A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn18A = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn61 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.PictureEditCheck = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.GridColumn63 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn64 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemCancelados = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemTimbrar = New DevExpress.XtraBars.BarButtonItem()
        Me.btnXMLDescarga = New DevExpress.XtraBars.BarButtonItem()
        Me.btnPDFDescarga = New DevExpress.XtraBars.BarButtonItem()
        Me.btnObervaciones = New DevExpress.XtraBars.BarButtonItem()
        Me.btnXMLCarga = New DevExpress.XtraBars.BarButtonItem()
        Me.btnPDFCarga = New DevExpress.XtraBars.BarButtonItem()
        Me.btnExcelCarga = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnPoliza = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemRecibo = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemResumen = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnEnviaCorreo = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItemCancelar = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemEnvioCorreoTimbrado = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemWebService = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemBuscar = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemReimprimir = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemVerificar = New DevExpress.XtraBars.BarButtonItem()
        Me.GeneralImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.SmallImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LabelControl7 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl5 = New DevExpress.XtraEditors.LabelControl()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.btnBuscar = New DevExpress.XtraEditors.SimpleButton()
        Me.DateEdit2 = New DevExpress.XtraEditors.DateEdit()
        Me.DateEdit1 = New DevExpress.XtraEditors.DateEdit()
        Me.EmpresaComboBox = New DevExpress.XtraEditors.LookUpEdit()
        Me.BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        Me.Rpt_Fctrk_CFDsListado1 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.Rpt_Fctrk_CFDsListado2 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView3 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.Rpt_Fctrk_CFDsListado3 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.Rpt_Fctrk_CFDsListado4 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.Rpt_Fctrk_CFDsListado5 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.ProgressPanel1 = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.Rpt_F_Retenciones1 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_Retencion()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GC1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureEditCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.DateEdit2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmpresaComboBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1, Me.BarButtonItem4, Me.BarButtonItem5, Me.BarButtonItem6, Me.BarButtonItem8, Me.BarButtonItemWebService, Me.BarButtonItemResumen, Me.BarButtonItemRecibo, Me.BarButtonItemBuscar, Me.BarButtonItemReimprimir, Me.BarButtonItemVerificar, Me.BarButtonItem3, Me.BarButtonItem7, Me.BarButtonItemCancelados, Me.btnEnviaCorreo, Me.BarButtonItemCancelar, Me.BarButtonItemEnvioCorreoTimbrado, Me.btnPoliza, Me.BarButtonItemTimbrar, Me.BarButtonItem2, Me.btnXMLDescarga, Me.btnPDFDescarga, Me.btnXMLCarga, Me.btnPDFCarga, Me.btnExcelCarga, Me.btnObervaciones})
        Me.RibbonControl.LargeImages = Me.GeneralImageCollection
        Me.RibbonControl.MaxItemId = 39
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(966, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GC1)
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.ProgressPanel1)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(966, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "stamp_next.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "printer_search.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "printer_normal.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Email.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "CheckOK.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "library_next.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(6, "library.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(7, "shopping_cart_remove.png")
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn38, Me.GridColumn39, Me.GridColumn40, Me.GridColumn41, Me.GridColumn42, Me.GridColumn43, Me.GridColumn44, Me.GridColumn45, Me.GridColumn46})
        Me.GridView2.GridControl = Me.GC1
        Me.GridView2.Name = "GridView2"
        '
        'GridColumn38
        '
        Me.GridColumn38.Caption = "Sucursal"
        Me.GridColumn38.FieldName = "Sucursal"
        Me.GridColumn38.Name = "GridColumn38"
        Me.GridColumn38.OptionsColumn.AllowEdit = False
        Me.GridColumn38.Visible = True
        Me.GridColumn38.VisibleIndex = 0
        '
        'GridColumn39
        '
        Me.GridColumn39.Caption = "Descripcion"
        Me.GridColumn39.FieldName = "Sucursal"
        Me.GridColumn39.Name = "GridColumn39"
        Me.GridColumn39.OptionsColumn.AllowEdit = False
        '
        'GridColumn40
        '
        Me.GridColumn40.Caption = "Factura Serie"
        Me.GridColumn40.FieldName = "FacturaSerie"
        Me.GridColumn40.Name = "GridColumn40"
        Me.GridColumn40.OptionsColumn.AllowEdit = False
        '
        'GridColumn41
        '
        Me.GridColumn41.Caption = "Fecha"
        Me.GridColumn41.FieldName = "FacturaFechaFormato"
        Me.GridColumn41.Name = "GridColumn41"
        Me.GridColumn41.OptionsColumn.AllowEdit = False
        Me.GridColumn41.Visible = True
        Me.GridColumn41.VisibleIndex = 1
        '
        'GridColumn42
        '
        Me.GridColumn42.Caption = "Folio"
        Me.GridColumn42.FieldName = "FacturaFolio"
        Me.GridColumn42.Name = "GridColumn42"
        Me.GridColumn42.OptionsColumn.AllowEdit = False
        Me.GridColumn42.Visible = True
        Me.GridColumn42.VisibleIndex = 2
        '
        'GridColumn43
        '
        Me.GridColumn43.Caption = "Cliente"
        Me.GridColumn43.FieldName = "ClienteFiscalNombre"
        Me.GridColumn43.Name = "GridColumn43"
        Me.GridColumn43.OptionsColumn.AllowEdit = False
        Me.GridColumn43.Visible = True
        Me.GridColumn43.VisibleIndex = 3
        '
        'GridColumn44
        '
        Me.GridColumn44.Caption = "Concepto"
        Me.GridColumn44.FieldName = "DetalleConcepto"
        Me.GridColumn44.Name = "GridColumn44"
        Me.GridColumn44.OptionsColumn.AllowEdit = False
        '
        'GridColumn45
        '
        Me.GridColumn45.Caption = "Partida"
        Me.GridColumn45.FieldName = "DetallePartida"
        Me.GridColumn45.Name = "GridColumn45"
        Me.GridColumn45.OptionsColumn.AllowEdit = False
        Me.GridColumn45.Visible = True
        Me.GridColumn45.VisibleIndex = 4
        '
        'GridColumn46
        '
        Me.GridColumn46.Caption = "Total"
        Me.GridColumn46.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn46.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn46.FieldName = "ImporteTotalCFD"
        Me.GridColumn46.Name = "GridColumn46"
        Me.GridColumn46.OptionsColumn.AllowEdit = False
        Me.GridColumn46.Visible = True
        Me.GridColumn46.VisibleIndex = 5
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = Global.ImageResources.Stamp16_32
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'GC1
        '
        Me.GC1.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.GridView2
        GridLevelNode1.RelationName = "CFDs"
        Me.GC1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GC1.Location = New System.Drawing.Point(0, 39)
        Me.GC1.MainView = Me.GridView1
        Me.GC1.MenuManager = Me.RibbonControl
        Me.GC1.Name = "GC1"
        Me.GC1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.PictureEditCheck, Me.RepositoryItemCheckEdit3, Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit1})
        Me.GC1.Size = New System.Drawing.Size(966, 379)
        Me.GC1.TabIndex = 1
        Me.GC1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1, Me.GridView2})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn9, Me.GridColumn8, Me.GridColumn10, Me.GridColumn11, Me.GridColumn14, Me.GridColumn20A, Me.GridColumn13, Me.GridColumn42A, Me.GridColumn51, Me.GridColumn53, Me.GridColumn54, Me.GridColumn55, Me.GridColumn56, Me.GridColumn57, Me.GridColumn50, Me.GridColumn52, Me.GridColumn13A, Me.GridColumn14A, Me.GridColumn10A, Me.GridColumn8A, Me.GridColumn11A, Me.GridColumn58, Me.GridColumn12A, Me.GridColumn62, Me.GridColumn16A, Me.GridColumn59, Me.GridColumn60, Me.GridColumn29, Me.GridColumn30, Me.GridColumn15A, Me.GridColumn17A, Me.GridColumn19A, Me.GridColumn18A, Me.GridColumn61, Me.GridColumn63, Me.GridColumn64})
        Me.GridView1.GridControl = Me.GC1
        Me.GridView1.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "FacturaFolio", Me.GridColumn63, ""), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaSubTotal", Me.GridColumn14, "{0:C}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaIVA", Me.GridColumn13, "{0:C}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaOtrosImptos", Me.GridColumn29, "{0:C}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaTotales", Me.GridColumn30, "{0:C}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaDescto", Me.GridColumn42A, "{0:C}")})
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsNavigation.AutoMoveRowFocus = False
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.ShowFooter = True
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Selecc."
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn2.FieldName = "cSel"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.AllowEdit = False
        Me.GridColumn2.OptionsColumn.ReadOnly = True
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Factura Serie"
        Me.GridColumn3.FieldName = "FacturaSerie"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.AllowEdit = False
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        Me.GridColumn3.Width = 30
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Estatus"
        Me.GridColumn4.FieldName = "FacturaStatus"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.AllowEdit = False
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 2
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Cliente"
        Me.GridColumn5.FieldName = "ClienteFiscalNombre"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.AllowEdit = False
        Me.GridColumn5.OptionsColumn.ReadOnly = True
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 3
        Me.GridColumn5.Width = 49
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Partida"
        Me.GridColumn6.FieldName = "DetallePartida"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.AllowEdit = False
        Me.GridColumn6.OptionsColumn.ReadOnly = True
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 4
        Me.GridColumn6.Width = 49
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Total %"
        Me.GridColumn7.FieldName = "PartePorPagarTotal"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        Me.GridColumn7.OptionsColumn.ReadOnly = True
        Me.GridColumn7.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 5
        Me.GridColumn7.Width = 49
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "Saldo"
        Me.GridColumn9.FieldName = "FacturaSaldo"
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.OptionsColumn.AllowEdit = False
        Me.GridColumn9.OptionsColumn.ReadOnly = True
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 6
        Me.GridColumn9.Width = 49
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "Sucursal"
        Me.GridColumn8.FieldName = "Sucursal"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.AllowEdit = False
        Me.GridColumn8.OptionsColumn.ReadOnly = True
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 7
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "Fecha"
        Me.GridColumn10.FieldName = "FacturaFecha"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.OptionsColumn.AllowEdit = False
        Me.GridColumn10.OptionsColumn.ReadOnly = True
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 8
        Me.GridColumn10.Width = 63
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "Folio"
        Me.GridColumn11.FieldName = "FacturaFolio"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.OptionsColumn.AllowEdit = False
        Me.GridColumn11.OptionsColumn.ReadOnly = True
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 9
        '
        'GridColumn14
        '
        Me.GridColumn14.Caption = "SucursalPartidaSubTotal"
        Me.GridColumn14.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn14.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn14.FieldName = "SucursalPartidaSubTotal"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.OptionsColumn.AllowEdit = False
        Me.GridColumn14.OptionsColumn.ReadOnly = True
        Me.GridColumn14.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaSubTotal", "{0:C}")})
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 10
        Me.GridColumn14.Width = 49
        '
        'GridColumn20A
        '
        Me.GridColumn20A.Caption = "SucursalPartidaImporteIVA"
        Me.GridColumn20A.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn20A.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn20A.FieldName = "SucursalPartidaImporteIVA"
        Me.GridColumn20A.Name = "GridColumn20A"
        Me.GridColumn20A.OptionsColumn.AllowEdit = False
        Me.GridColumn20A.OptionsColumn.ReadOnly = True
        Me.GridColumn20A.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaImporteIVA", "{0:C}")})
        Me.GridColumn20A.Visible = True
        Me.GridColumn20A.VisibleIndex = 11
        Me.GridColumn20A.Width = 49
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = "IVA"
        Me.GridColumn13.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn13.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn13.FieldName = "SucursalPartidaIVA"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.OptionsColumn.AllowEdit = False
        Me.GridColumn13.OptionsColumn.ReadOnly = True
        Me.GridColumn13.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaIVA", "{0:C}")})
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 12
        Me.GridColumn13.Width = 49
        '
        'GridColumn42A
        '
        Me.GridColumn42A.Caption = "SucursalPartidaDescto"
        Me.GridColumn42A.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn42A.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn42A.FieldName = "SucursalPartidaDescto"
        Me.GridColumn42A.Name = "GridColumn42A"
        Me.GridColumn42A.OptionsColumn.AllowEdit = False
        Me.GridColumn42A.OptionsColumn.ReadOnly = True
        Me.GridColumn42A.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaDescto", "{0:C}")})
        Me.GridColumn42A.Visible = True
        Me.GridColumn42A.VisibleIndex = 13
        Me.GridColumn42A.Width = 49
        '
        'GridColumn51
        '
        Me.GridColumn51.Caption = "HOSPITALIZACIÓN"
        Me.GridColumn51.FieldName = "HOSPITALIZACIÓN"
        Me.GridColumn51.Name = "GridColumn51"
        Me.GridColumn51.OptionsColumn.AllowEdit = False
        Me.GridColumn51.OptionsColumn.ReadOnly = True
        Me.GridColumn51.Visible = True
        Me.GridColumn51.VisibleIndex = 14
        '
        'GridColumn53
        '
        Me.GridColumn53.Caption = "FL_MEDICAMENTOS"
        Me.GridColumn53.FieldName = "FL_MEDICAMENTOS"
        Me.GridColumn53.Name = "GridColumn53"
        Me.GridColumn53.OptionsColumn.AllowEdit = False
        Me.GridColumn53.OptionsColumn.ReadOnly = True
        Me.GridColumn53.Visible = True
        Me.GridColumn53.VisibleIndex = 15
        Me.GridColumn53.Width = 50
        '
        'GridColumn54
        '
        Me.GridColumn54.Caption = "FL_HONORARIO_MED"
        Me.GridColumn54.FieldName = "FL_HONORARIO_MED"
        Me.GridColumn54.Name = "GridColumn54"
        Me.GridColumn54.OptionsColumn.AllowEdit = False
        Me.GridColumn54.OptionsColumn.ReadOnly = True
        Me.GridColumn54.Visible = True
        Me.GridColumn54.VisibleIndex = 16
        '
        'GridColumn55
        '
        Me.GridColumn55.Caption = "FL_FISIOTERAPIA"
        Me.GridColumn55.FieldName = "FL_FISIOTERAPIA"
        Me.GridColumn55.Name = "GridColumn55"
        Me.GridColumn55.OptionsColumn.AllowEdit = False
        Me.GridColumn55.OptionsColumn.ReadOnly = True
        Me.GridColumn55.Visible = True
        Me.GridColumn55.VisibleIndex = 17
        '
        'GridColumn56
        '
        Me.GridColumn56.Caption = "FL_TRAYECTOS"
        Me.GridColumn56.FieldName = "FL_TRAYECTOS"
        Me.GridColumn56.Name = "GridColumn56"
        Me.GridColumn56.OptionsColumn.AllowEdit = False
        Me.GridColumn56.OptionsColumn.ReadOnly = True
        Me.GridColumn56.Visible = True
        Me.GridColumn56.VisibleIndex = 18
        '
        'GridColumn57
        '
        Me.GridColumn57.Caption = "CONSUMIBLES"
        Me.GridColumn57.FieldName = "FL_CONSUMIBLES"
        Me.GridColumn57.Name = "GridColumn57"
        Me.GridColumn57.OptionsColumn.AllowEdit = False
        Me.GridColumn57.OptionsColumn.ReadOnly = True
        Me.GridColumn57.Visible = True
        Me.GridColumn57.VisibleIndex = 19
        '
        'GridColumn50
        '
        Me.GridColumn50.Caption = "Timbrado"
        Me.GridColumn50.ColumnEdit = Me.RepositoryItemCheckEdit2
        Me.GridColumn50.FieldName = "TimbradoFolio"
        Me.GridColumn50.Name = "GridColumn50"
        Me.GridColumn50.OptionsColumn.AllowEdit = False
        Me.GridColumn50.OptionsColumn.ReadOnly = True
        Me.GridColumn50.Visible = True
        Me.GridColumn50.VisibleIndex = 20
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        Me.RepositoryItemCheckEdit2.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        Me.RepositoryItemCheckEdit2.ReadOnly = True
        '
        'GridColumn52
        '
        Me.GridColumn52.Caption = "FL CONSULTA MEDICA"
        Me.GridColumn52.FieldName = "FL_CONSULTA_MEDICA"
        Me.GridColumn52.Name = "GridColumn52"
        Me.GridColumn52.OptionsColumn.AllowEdit = False
        Me.GridColumn52.OptionsColumn.ReadOnly = True
        Me.GridColumn52.Visible = True
        Me.GridColumn52.VisibleIndex = 21
        '
        'GridColumn13A
        '
        Me.GridColumn13A.Caption = "Cantidad"
        Me.GridColumn13A.FieldName = "SucursalPartidaCantidad"
        Me.GridColumn13A.Name = "GridColumn13A"
        Me.GridColumn13A.OptionsColumn.AllowEdit = False
        Me.GridColumn13A.OptionsColumn.ReadOnly = True
        Me.GridColumn13A.Visible = True
        Me.GridColumn13A.VisibleIndex = 22
        '
        'GridColumn14A
        '
        Me.GridColumn14A.Caption = "Unidad"
        Me.GridColumn14A.FieldName = "SucursalPartidaUnidad"
        Me.GridColumn14A.Name = "GridColumn14A"
        Me.GridColumn14A.OptionsColumn.AllowEdit = False
        Me.GridColumn14A.OptionsColumn.ReadOnly = True
        Me.GridColumn14A.Visible = True
        Me.GridColumn14A.VisibleIndex = 23
        '
        'GridColumn10A
        '
        Me.GridColumn10A.Caption = "Fecha.Timbrado"
        Me.GridColumn10A.FieldName = "TimbradoFechaNombreMes"
        Me.GridColumn10A.Name = "GridColumn10A"
        Me.GridColumn10A.OptionsColumn.AllowEdit = False
        Me.GridColumn10A.OptionsColumn.ReadOnly = True
        Me.GridColumn10A.Visible = True
        Me.GridColumn10A.VisibleIndex = 24
        '
        'GridColumn8A
        '
        Me.GridColumn8A.Caption = "DESC. ESP."
        Me.GridColumn8A.FieldName = "SucursalPartidaDescto"
        Me.GridColumn8A.Name = "GridColumn8A"
        Me.GridColumn8A.OptionsColumn.AllowEdit = False
        Me.GridColumn8A.OptionsColumn.ReadOnly = True
        Me.GridColumn8A.Visible = True
        Me.GridColumn8A.VisibleIndex = 25
        '
        'GridColumn11A
        '
        Me.GridColumn11A.Caption = "ClienteFiscalAlias"
        Me.GridColumn11A.FieldName = "ClienteFiscalAlias"
        Me.GridColumn11A.Name = "GridColumn11A"
        Me.GridColumn11A.OptionsColumn.AllowEdit = False
        Me.GridColumn11A.OptionsColumn.ReadOnly = True
        Me.GridColumn11A.Visible = True
        Me.GridColumn11A.VisibleIndex = 26
        '
        'GridColumn58
        '
        Me.GridColumn58.Caption = "Empresa"
        Me.GridColumn58.FieldName = "EmpresaAliasBDD"
        Me.GridColumn58.Name = "GridColumn58"
        Me.GridColumn58.OptionsColumn.AllowEdit = False
        Me.GridColumn58.OptionsColumn.ReadOnly = True
        Me.GridColumn58.Visible = True
        Me.GridColumn58.VisibleIndex = 27
        Me.GridColumn58.Width = 50
        '
        'GridColumn12A
        '
        Me.GridColumn12A.Caption = "TimbradoAnio"
        Me.GridColumn12A.FieldName = "TimbradoAnio"
        Me.GridColumn12A.Name = "GridColumn12A"
        Me.GridColumn12A.OptionsColumn.AllowEdit = False
        Me.GridColumn12A.OptionsColumn.ReadOnly = True
        Me.GridColumn12A.Visible = True
        Me.GridColumn12A.VisibleIndex = 28
        '
        'GridColumn62
        '
        Me.GridColumn62.Caption = "CL_ASEGURADO"
        Me.GridColumn62.FieldName = "CL_ASEGURADO"
        Me.GridColumn62.Name = "GridColumn62"
        Me.GridColumn62.Visible = True
        Me.GridColumn62.VisibleIndex = 29
        Me.GridColumn62.Width = 49
        '
        'GridColumn16A
        '
        Me.GridColumn16A.Caption = "SucursalPartidaPrecioU"
        Me.GridColumn16A.FieldName = "SucursalPartidaPrecioU"
        Me.GridColumn16A.Name = "GridColumn16A"
        Me.GridColumn16A.OptionsColumn.AllowEdit = False
        Me.GridColumn16A.OptionsColumn.ReadOnly = True
        Me.GridColumn16A.Visible = True
        Me.GridColumn16A.VisibleIndex = 30
        Me.GridColumn16A.Width = 49
        '
        'GridColumn59
        '
        Me.GridColumn59.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn59.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn59.Caption = "Envío por Correo"
        Me.GridColumn59.FieldName = "CorreoEnviado"
        Me.GridColumn59.Name = "GridColumn59"
        Me.GridColumn59.OptionsColumn.AllowEdit = False
        Me.GridColumn59.OptionsColumn.ReadOnly = True
        Me.GridColumn59.Width = 42
        '
        'GridColumn60
        '
        Me.GridColumn60.Caption = "Cancelado"
        Me.GridColumn60.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn60.FieldName = "FacturaCancelada"
        Me.GridColumn60.Name = "GridColumn60"
        Me.GridColumn60.OptionsColumn.AllowEdit = False
        Me.GridColumn60.OptionsColumn.ReadOnly = True
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageChecked = Global.ImageResources.Unchecked
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        Me.RepositoryItemCheckEdit3.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'GridColumn29
        '
        Me.GridColumn29.Caption = "Otros Imp."
        Me.GridColumn29.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn29.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn29.FieldName = "SucursalPartidaOtrosImptos"
        Me.GridColumn29.Name = "GridColumn29"
        Me.GridColumn29.OptionsColumn.AllowEdit = False
        Me.GridColumn29.OptionsColumn.ReadOnly = True
        Me.GridColumn29.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaOtrosImptos", "{0:C}")})
        Me.GridColumn29.Width = 59
        '
        'GridColumn30
        '
        Me.GridColumn30.Caption = "Total"
        Me.GridColumn30.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn30.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn30.FieldName = "SucursalPartidaTotales"
        Me.GridColumn30.Name = "GridColumn30"
        Me.GridColumn30.OptionsColumn.AllowEdit = False
        Me.GridColumn30.OptionsColumn.ReadOnly = True
        Me.GridColumn30.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SucursalPartidaTotales", "{0:C}")})
        Me.GridColumn30.Width = 59
        '
        'GridColumn15A
        '
        Me.GridColumn15A.Caption = "ProductoDescripcion"
        Me.GridColumn15A.FieldName = "ProductoDescripcion"
        Me.GridColumn15A.Name = "GridColumn15A"
        Me.GridColumn15A.OptionsColumn.AllowEdit = False
        Me.GridColumn15A.OptionsColumn.AllowShowHide = False
        Me.GridColumn15A.OptionsColumn.AllowSize = False
        Me.GridColumn15A.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumn15A.OptionsColumn.ReadOnly = True
        Me.GridColumn15A.Width = 30
        '
        'GridColumn17A
        '
        Me.GridColumn17A.Caption = "ProductoDescripcion"
        Me.GridColumn17A.FieldName = "ProductoDescripcion"
        Me.GridColumn17A.Name = "GridColumn17A"
        Me.GridColumn17A.OptionsColumn.AllowEdit = False
        Me.GridColumn17A.OptionsColumn.ReadOnly = True
        Me.GridColumn17A.ToolTip = "Descripción del producto"
        Me.GridColumn17A.Width = 59
        '
        'GridColumn19A
        '
        Me.GridColumn19A.Caption = "SucursalPartidaDescto"
        Me.GridColumn19A.DisplayFormat.FormatString = "{0:C}"
        Me.GridColumn19A.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn19A.FieldName = "SucursalPartidaDescto"
        Me.GridColumn19A.Name = "GridColumn19A"
        Me.GridColumn19A.OptionsColumn.AllowEdit = False
        Me.GridColumn19A.OptionsColumn.ReadOnly = True
        Me.GridColumn19A.Width = 40
        '
        'GridColumn18A
        '
        Me.GridColumn18A.Caption = "ProductoDescripcion"
        Me.GridColumn18A.FieldName = "ProductoDescripcion"
        Me.GridColumn18A.Name = "GridColumn18A"
        Me.GridColumn18A.OptionsColumn.AllowEdit = False
        Me.GridColumn18A.OptionsColumn.ReadOnly = True
        Me.GridColumn18A.Width = 50
        '
        'GridColumn61
        '
        Me.GridColumn61.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn61.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn61.Caption = "Envía e-mail"
        Me.GridColumn61.ColumnEdit = Me.PictureEditCheck
        Me.GridColumn61.FieldName = "ImagenCorreo"
        Me.GridColumn61.Name = "GridColumn61"
        Me.GridColumn61.OptionsColumn.AllowEdit = False
        Me.GridColumn61.OptionsColumn.ReadOnly = True
        Me.GridColumn61.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.GridColumn61.Width = 50
        '
        'PictureEditCheck
        '
        Me.PictureEditCheck.Name = "PictureEditCheck"
        Me.PictureEditCheck.NullText = " "
        '
        'GridColumn63
        '
        Me.GridColumn63.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn63.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn63.Caption = "Impresión"
        Me.GridColumn63.ColumnEdit = Me.PictureEditCheck
        Me.GridColumn63.FieldName = "FacturaFolio"
        Me.GridColumn63.Name = "GridColumn63"
        Me.GridColumn63.OptionsColumn.AllowEdit = False
        Me.GridColumn63.OptionsColumn.ReadOnly = True
        Me.GridColumn63.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum)})
        Me.GridColumn63.Width = 52
        '
        'GridColumn64
        '
        Me.GridColumn64.Caption = "Timbre"
        Me.GridColumn64.ColumnEdit = Me.PictureEditCheck
        Me.GridColumn64.FieldName = "ImagenTimbrado"
        Me.GridColumn64.Name = "GridColumn64"
        Me.GridColumn64.OptionsColumn.AllowEdit = False
        Me.GridColumn64.OptionsColumn.ReadOnly = True
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2, Me.RibbonPageGroup5, Me.RibbonPageGroup6, Me.RibbonPageGroup3, Me.RibbonPageGroup4})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Operaciones"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem4)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem5)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem6)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItemCancelados)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItemTimbrar)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnXMLDescarga)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnPDFDescarga)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnObervaciones)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnXMLCarga)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnPDFCarga)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnExcelCarga)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Detalle CFD"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "Estatus CFDs"
        Me.BarButtonItem1.Id = 7
        Me.BarButtonItem1.ImageOptions.LargeImageIndex = 16
        Me.BarButtonItem1.Name = "BarButtonItem1"
        ToolTipTitleItem1.Text = "Estatus CFDs"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Ver el detalle del CFD"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "F1 para mayor ayuda"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItem1.SuperTip = SuperToolTip1
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "Estatus Cuenta"
        Me.BarButtonItem4.Id = 8
        Me.BarButtonItem4.ImageOptions.LargeImageIndex = 17
        Me.BarButtonItem4.Name = "BarButtonItem4"
        ToolTipTitleItem3.Text = "Estatus Cuenta"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Ver el detalle del CFD"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "F1 para mayor ayuda"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.BarButtonItem4.SuperTip = SuperToolTip2
        '
        'BarButtonItem5
        '
        Me.BarButtonItem5.Caption = "Imprimir"
        Me.BarButtonItem5.Id = 9
        Me.BarButtonItem5.ImageOptions.LargeImageIndex = 18
        Me.BarButtonItem5.Name = "BarButtonItem5"
        ToolTipTitleItem5.Text = "Imprimir"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Ver el detalle del CFD"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "F1 para mayor ayuda"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.BarButtonItem5.SuperTip = SuperToolTip3
        '
        'BarButtonItem6
        '
        Me.BarButtonItem6.Caption = "Excel"
        Me.BarButtonItem6.Id = 10
        Me.BarButtonItem6.ImageOptions.LargeImageIndex = 15
        Me.BarButtonItem6.Name = "BarButtonItem6"
        ToolTipTitleItem7.Text = "Exportar a Excel"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Ver el detalle del CFD"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "F1 para mayor ayuda"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.BarButtonItem6.SuperTip = SuperToolTip4
        Me.BarButtonItem6.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarButtonItemCancelados
        '
        Me.BarButtonItemCancelados.Caption = "Cancelados"
        Me.BarButtonItemCancelados.Id = 22
        Me.BarButtonItemCancelados.ImageOptions.LargeImageIndex = 29
        Me.BarButtonItemCancelados.Name = "BarButtonItemCancelados"
        Me.BarButtonItemCancelados.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarButtonItemTimbrar
        '
        Me.BarButtonItemTimbrar.Caption = "Timbrar"
        Me.BarButtonItemTimbrar.Id = 31
        Me.BarButtonItemTimbrar.ImageOptions.LargeImageIndex = 35
        Me.BarButtonItemTimbrar.Name = "BarButtonItemTimbrar"
        '
        'btnXMLDescarga
        '
        Me.btnXMLDescarga.Caption = "Timbrado"
        Me.btnXMLDescarga.Id = 33
        Me.btnXMLDescarga.ImageOptions.LargeImageIndex = 36
        Me.btnXMLDescarga.Name = "btnXMLDescarga"
        '
        'btnPDFDescarga
        '
        Me.btnPDFDescarga.Caption = "PDF"
        Me.btnPDFDescarga.Id = 34
        Me.btnPDFDescarga.ImageOptions.LargeImageIndex = 9
        Me.btnPDFDescarga.Name = "btnPDFDescarga"
        '
        'btnObervaciones
        '
        Me.btnObervaciones.Caption = "Observaciones"
        Me.btnObervaciones.Id = 38
        Me.btnObervaciones.ImageOptions.LargeImageIndex = 9
        Me.btnObervaciones.Name = "btnObervaciones"
        '
        'btnXMLCarga
        '
        Me.btnXMLCarga.Caption = "Timbrado"
        Me.btnXMLCarga.Id = 35
        Me.btnXMLCarga.ImageOptions.LargeImageIndex = 25
        Me.btnXMLCarga.Name = "btnXMLCarga"
        '
        'btnPDFCarga
        '
        Me.btnPDFCarga.Caption = "PDF"
        Me.btnPDFCarga.Id = 36
        Me.btnPDFCarga.ImageOptions.LargeImageIndex = 19
        Me.btnPDFCarga.Name = "btnPDFCarga"
        '
        'btnExcelCarga
        '
        Me.btnExcelCarga.Caption = "Excel"
        Me.btnExcelCarga.Id = 37
        Me.btnExcelCarga.ImageOptions.LargeImageIndex = 14
        Me.btnExcelCarga.Name = "btnExcelCarga"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnPoliza)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItemRecibo)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItemResumen)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem2)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Reportes"
        '
        'btnPoliza
        '
        Me.btnPoliza.Caption = "Poliza Contable"
        Me.btnPoliza.Id = 29
        Me.btnPoliza.ImageOptions.LargeImageIndex = 10
        Me.btnPoliza.Name = "btnPoliza"
        '
        'BarButtonItemRecibo
        '
        Me.BarButtonItemRecibo.Caption = "Recibo Simple"
        Me.BarButtonItemRecibo.Id = 16
        Me.BarButtonItemRecibo.ImageOptions.LargeImageIndex = 21
        Me.BarButtonItemRecibo.Name = "BarButtonItemRecibo"
        Me.BarButtonItemRecibo.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'BarButtonItemResumen
        '
        Me.BarButtonItemResumen.Caption = "Res.Ejecutivo"
        Me.BarButtonItemResumen.Id = 13
        Me.BarButtonItemResumen.ImageOptions.LargeImageIndex = 20
        Me.BarButtonItemResumen.Name = "BarButtonItemResumen"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "Cerrar"
        Me.BarButtonItem2.Id = 32
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem3)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "Impresión"
        Me.RibbonPageGroup5.Visible = False
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "Imprimir CFD"
        Me.BarButtonItem3.Id = 20
        Me.BarButtonItem3.ImageOptions.LargeImageIndex = 27
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.btnEnviaCorreo)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "Envío por Correo"
        Me.RibbonPageGroup6.Visible = False
        '
        'btnEnviaCorreo
        '
        Me.btnEnviaCorreo.Caption = "Envía e-mail"
        Me.btnEnviaCorreo.Description = "Opciones de envío"
        Me.btnEnviaCorreo.Hint = "Envía via e-mail los CFDs seleccionados"
        Me.btnEnviaCorreo.Id = 24
        Me.btnEnviaCorreo.ImageOptions.LargeImageIndex = 31
        Me.btnEnviaCorreo.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItemCancelar), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem7), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItemEnvioCorreoTimbrado)})
        Me.btnEnviaCorreo.Name = "btnEnviaCorreo"
        '
        'BarButtonItemCancelar
        '
        Me.BarButtonItemCancelar.Caption = "Cancelar"
        Me.BarButtonItemCancelar.Description = "Cancela los CFDs seleccionados"
        Me.BarButtonItemCancelar.Id = 25
        Me.BarButtonItemCancelar.ImageOptions.ImageIndex = 6
        Me.BarButtonItemCancelar.ImageOptions.LargeImageIndex = 32
        Me.BarButtonItemCancelar.Name = "BarButtonItemCancelar"
        '
        'BarButtonItem7
        '
        Me.BarButtonItem7.Caption = "Reenviar"
        Me.BarButtonItem7.Description = "Reenvía el CFD por correo"
        Me.BarButtonItem7.Id = 21
        Me.BarButtonItem7.ImageOptions.ImageIndex = 5
        Me.BarButtonItem7.ImageOptions.LargeImageIndex = 33
        Me.BarButtonItem7.Name = "BarButtonItem7"
        '
        'BarButtonItemEnvioCorreoTimbrado
        '
        Me.BarButtonItemEnvioCorreoTimbrado.Caption = "Email"
        Me.BarButtonItemEnvioCorreoTimbrado.Description = "Envía el CFD timbrado por correo"
        Me.BarButtonItemEnvioCorreoTimbrado.Id = 28
        Me.BarButtonItemEnvioCorreoTimbrado.ImageOptions.ImageIndex = 7
        Me.BarButtonItemEnvioCorreoTimbrado.ImageOptions.LargeImageIndex = 34
        Me.BarButtonItemEnvioCorreoTimbrado.Name = "BarButtonItemEnvioCorreoTimbrado"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItem8)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItemWebService)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.BarButtonItemBuscar)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Especial"
        '
        'BarButtonItem8
        '
        Me.BarButtonItem8.Caption = "Manual Facturak"
        Me.BarButtonItem8.Id = 11
        Me.BarButtonItem8.ImageOptions.LargeImageIndex = 24
        Me.BarButtonItem8.Name = "BarButtonItem8"
        ToolTipTitleItem9.Text = "Manual de usuario"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Manual en formato PDF de Facturak"
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "F1 para mayor ayuda"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.BarButtonItem8.SuperTip = SuperToolTip5
        '
        'BarButtonItemWebService
        '
        Me.BarButtonItemWebService.Caption = "Web Service"
        Me.BarButtonItemWebService.Id = 12
        Me.BarButtonItemWebService.ImageOptions.LargeImageIndex = 23
        Me.BarButtonItemWebService.Name = "BarButtonItemWebService"
        ToolTipTitleItem11.Text = "Servicio Web"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Servicios de Facturación Electrónica de Proveedor Demo"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "F1 para mayor ayuda"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.BarButtonItemWebService.SuperTip = SuperToolTip6
        '
        'BarButtonItemBuscar
        '
        Me.BarButtonItemBuscar.Caption = "&Buscar"
        Me.BarButtonItemBuscar.Id = 17
        Me.BarButtonItemBuscar.ImageOptions.LargeImageIndex = 22
        Me.BarButtonItemBuscar.Name = "BarButtonItemBuscar"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItemReimprimir)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.BarButtonItemVerificar)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Herramientas"
        '
        'BarButtonItemReimprimir
        '
        Me.BarButtonItemReimprimir.Caption = "Re-imprimir"
        Me.BarButtonItemReimprimir.Id = 18
        Me.BarButtonItemReimprimir.ImageOptions.LargeImageIndex = 26
        Me.BarButtonItemReimprimir.Name = "BarButtonItemReimprimir"
        '
        'BarButtonItemVerificar
        '
        Me.BarButtonItemVerificar.Caption = "Verificar"
        Me.BarButtonItemVerificar.Id = 19
        Me.BarButtonItemVerificar.ImageOptions.LargeImageIndex = 25
        Me.BarButtonItemVerificar.Name = "BarButtonItemVerificar"
        '
        'GeneralImageCollection
        '
        Me.GeneralImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.GeneralImageCollection.ImageStream = CType(resources.GetObject("GeneralImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralImageCollection.Images.SetKeyName(0, "Process.ico")
        Me.GeneralImageCollection.Images.SetKeyName(1, "Print.ico")
        Me.GeneralImageCollection.Images.SetKeyName(2, "DeleteGroup.png")
        Me.GeneralImageCollection.Images.SetKeyName(3, "Thumbnails.ico")
        Me.GeneralImageCollection.Images.SetKeyName(4, "Filter.ico")
        Me.GeneralImageCollection.Images.SetKeyName(5, "Image1.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(6, "Preview.ico")
        Me.GeneralImageCollection.Images.SetKeyName(7, "Retro.ico")
        Me.GeneralImageCollection.Images.SetKeyName(8, "SendMessage.png")
        Me.GeneralImageCollection.Images.SetKeyName(9, "PDFUp.png")
        Me.GeneralImageCollection.Images.SetKeyName(10, "Preview1.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(11, "PDFDownload.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(12, "xxx.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(13, "xlsx.png")
        Me.GeneralImageCollection.Images.SetKeyName(14, "ExcelUp.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(15, "Preview3.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(16, "PDFUp.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(17, "FirmaLibresRecupera.ico")
        Me.GeneralImageCollection.Images.SetKeyName(18, "FirmaLibresVerifica.ico")
        Me.GeneralImageCollection.Images.SetKeyName(19, "PDFDown.ico")
        Me.GeneralImageCollection.Images.SetKeyName(20, "iexplorer.ico")
        Me.GeneralImageCollection.Images.SetKeyName(21, "inbox.ico")
        Me.GeneralImageCollection.Images.SetKeyName(22, "cus002t.ico")
        Me.GeneralImageCollection.Images.SetKeyName(23, "servidor.ico")
        Me.GeneralImageCollection.Images.SetKeyName(24, "Retro.ico")
        Me.GeneralImageCollection.Images.SetKeyName(25, "Open.ico")
        Me.GeneralImageCollection.Images.SetKeyName(26, "trash.ico")
        Me.GeneralImageCollection.Images.SetKeyName(27, "printer_replace.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(28, "Exit.ico")
        Me.GeneralImageCollection.Images.SetKeyName(29, "CollectionSwith.jpg")
        Me.GeneralImageCollection.Images.SetKeyName(30, "Print_01.ico")
        Me.GeneralImageCollection.Images.SetKeyName(31, "CheckOK.ico")
        Me.GeneralImageCollection.Images.SetKeyName(32, "library.ico")
        Me.GeneralImageCollection.Images.SetKeyName(33, "library_next.ico")
        Me.GeneralImageCollection.Images.SetKeyName(34, "shopping_cart_remove.png")
        Me.GeneralImageCollection.Images.SetKeyName(35, "chart2.png")
        Me.GeneralImageCollection.Images.SetKeyName(36, "PDFUp.ico")
        '
        'SmallImageCollection
        '
        Me.SmallImageCollection.ImageStream = CType(resources.GetObject("SmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.SmallImageCollection.Images.SetKeyName(0, "cus002t.ico")
        Me.SmallImageCollection.Images.SetKeyName(1, "imagen1.ico")
        Me.SmallImageCollection.Images.SetKeyName(2, "CheckOK.ico")
        Me.SmallImageCollection.Images.SetKeyName(3, "library_next.ico")
        Me.SmallImageCollection.Images.SetKeyName(4, "library.ico")
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LabelControl7)
        Me.PanelControl1.Controls.Add(Me.LabelControl5)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.btnBuscar)
        Me.PanelControl1.Controls.Add(Me.DateEdit2)
        Me.PanelControl1.Controls.Add(Me.DateEdit1)
        Me.PanelControl1.Controls.Add(Me.EmpresaComboBox)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(966, 39)
        Me.PanelControl1.TabIndex = 0
        '
        'LabelControl7
        '
        Me.LabelControl7.Location = New System.Drawing.Point(9, 10)
        Me.LabelControl7.Name = "LabelControl7"
        Me.LabelControl7.Size = New System.Drawing.Size(40, 13)
        Me.LabelControl7.TabIndex = 12
        Me.LabelControl7.Text = "Empresa:"
        '
        'LabelControl5
        '
        Me.LabelControl5.Location = New System.Drawing.Point(429, 10)
        Me.LabelControl5.Name = "LabelControl5"
        Me.LabelControl5.Size = New System.Drawing.Size(50, 13)
        Me.LabelControl5.TabIndex = 10
        Me.LabelControl5.Text = "Fecha(ini):"
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(222, 10)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(61, 13)
        Me.LabelControl4.TabIndex = 8
        Me.LabelControl4.Text = "Período Fiscal"
        '
        'btnBuscar
        '
        Me.btnBuscar.Location = New System.Drawing.Point(625, 6)
        Me.btnBuscar.Name = "btnBuscar"
        Me.btnBuscar.Size = New System.Drawing.Size(75, 23)
        Me.btnBuscar.TabIndex = 7
        Me.btnBuscar.Text = "&Buscar"
        '
        'DateEdit2
        '
        Me.DateEdit2.EditValue = Nothing
        Me.DateEdit2.Location = New System.Drawing.Point(289, 7)
        Me.DateEdit2.Name = "DateEdit2"
        Me.DateEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit2.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateEdit2.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered
        Me.DateEdit2.Properties.Mask.EditMask = "MM-yyyy"
        Me.DateEdit2.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
        Me.DateEdit2.Properties.Mask.ShowPlaceHolders = False
        Me.DateEdit2.Size = New System.Drawing.Size(123, 20)
        Me.DateEdit2.TabIndex = 9
        '
        'DateEdit1
        '
        Me.DateEdit1.EditValue = Nothing
        Me.DateEdit1.Location = New System.Drawing.Point(485, 7)
        Me.DateEdit1.Name = "DateEdit1"
        Me.DateEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateEdit1.Properties.Mask.EditMask = "MM-yyyy"
        Me.DateEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.DateTime
        Me.DateEdit1.Properties.Mask.ShowPlaceHolders = False
        Me.DateEdit1.Size = New System.Drawing.Size(134, 20)
        Me.DateEdit1.TabIndex = 11
        '
        'EmpresaComboBox
        '
        Me.EmpresaComboBox.Location = New System.Drawing.Point(56, 6)
        Me.EmpresaComboBox.MenuManager = Me.RibbonControl
        Me.EmpresaComboBox.Name = "EmpresaComboBox"
        Me.EmpresaComboBox.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.EmpresaComboBox.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("EmpresaAliasBDD", "Empresa")})
        Me.EmpresaComboBox.Properties.NullText = ""
        Me.EmpresaComboBox.Properties.PopupSizeable = False
        Me.EmpresaComboBox.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.EmpresaComboBox.Size = New System.Drawing.Size(160, 20)
        Me.EmpresaComboBox.TabIndex = 13
        '
        'BarButtonItem9
        '
        Me.BarButtonItem9.Caption = "CLIENTES"
        Me.BarButtonItem9.Id = 30
        Me.BarButtonItem9.ImageOptions.ImageIndex = 1
        Me.BarButtonItem9.Name = "BarButtonItem9"
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(315, 133)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.Step = 0
        Me.XtraProgressControl1.TabIndex = 7
        Me.XtraProgressControl1.Value = 0
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(0, 404)
        Me.GridControl1.MainView = Me.GridView3
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(12, 10)
        Me.GridControl1.TabIndex = 8
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView3})
        Me.GridControl1.Visible = False
        '
        'GridView3
        '
        Me.GridView3.GridControl = Me.GridControl1
        Me.GridView3.Name = "GridView3"
        '
        'ProgressPanel1
        '
        Me.ProgressPanel1.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanel1.Appearance.Options.UseBackColor = True
        Me.ProgressPanel1.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.ProgressPanel1.AppearanceCaption.Options.UseFont = True
        Me.ProgressPanel1.AppearanceDescription.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ProgressPanel1.AppearanceDescription.Options.UseFont = True
        Me.ProgressPanel1.BarAnimationElementThickness = 2
        Me.ProgressPanel1.Caption = "ProgressPanel..."
        Me.ProgressPanel1.Description = "Ver. 2.00"
        Me.ProgressPanel1.Location = New System.Drawing.Point(471, 180)
        Me.ProgressPanel1.Name = "ProgressPanel1"
        Me.ProgressPanel1.Size = New System.Drawing.Size(312, 67)
        Me.ProgressPanel1.TabIndex = 9
        Me.ProgressPanel1.Text = "ProgressPanel1"
        Me.ProgressPanel1.UseWaitCursor = True
        Me.ProgressPanel1.Visible = False
        '
        'Rpt_F_Retenciones1
        '
        Me.Rpt_F_Retenciones1.FileName = "C:\Windows\Temp\FACTURA_2.F_RETENCIONES.v1.rpt"
        '
        'CfdListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(966, 579)
        Me.Name = "Fctrk_CFDsListado"
        Me.Text = "Búsqueda en Catálogo Fiscal - Microsoft Dynamics GP"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GC1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureEditCheck, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.DateEdit2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmpresaComboBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
