Partial Public NotInheritable Class InvoiceImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

#Region "Metodos privados"

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InvoiceImportForm))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim ToolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip8 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem15 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem8 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem16 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnConsultar = New DevExpress.XtraBars.BarButtonItem()
        Me.btnExportarFiltro = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnDeshacer = New DevExpress.XtraBars.BarButtonItem()
        Me.btnEjecutarFiltro = New DevExpress.XtraBars.BarButtonItem()
        Me.btnReporte = New DevExpress.XtraBars.BarButtonItem()
        Me.SplashScreenManager = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(SplashForm), True, True)
        Me.GeneralLargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.chkBajas2 = New DevExpress.XtraEditors.CheckEdit()
        Me.GroupBox1 = New DevExpress.XtraEditors.GroupControl()
        Me.chkInformesContablesACPs = New DevExpress.XtraEditors.CheckEdit()
        Me.chkTiposdeTrabajador = New DevExpress.XtraEditors.CheckEdit()
        Me.chkConceptosImporte = New DevExpress.XtraEditors.CheckEdit()
        Me.chkConceptos = New DevExpress.XtraEditors.CheckEdit()
        Me.chkBajas = New DevExpress.XtraEditors.CheckEdit()
        Me.chkAltas = New DevExpress.XtraEditors.CheckEdit()
        Me.LookupAgenciaRecaudadora = New DevExpress.XtraEditors.LookUpEdit()
        Me.btnBorrar = New DevExpress.XtraEditors.ButtonEdit()
        Me.btnEditar = New DevExpress.XtraEditors.ButtonEdit()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colAltas2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemHyperLinkEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit8 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.btnAgencia = New DevExpress.XtraEditors.ButtonEdit()
        Me.btnTipodeTrabajo = New DevExpress.XtraEditors.ButtonEdit()
        Me.btnNivel1 = New DevExpress.XtraEditors.ButtonEdit()
        Me.FechaInicial = New DevExpress.XtraEditors.DateEdit()
        Me.FechaOperacion = New DevExpress.XtraEditors.DateEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GeneralLargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.chkBajas2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.chkInformesContablesACPs.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkTiposdeTrabajador.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkConceptosImporte.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkConceptos.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkBajas.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkAltas.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LookupAgenciaRecaudadora.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnBorrar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnEditar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAgencia.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnTipodeTrabajo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnNivel1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FechaInicial.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FechaInicial.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FechaOperacion.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FechaOperacion.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnConsultar, Me.btnDeshacer, Me.btnEjecutarFiltro, Me.btnReporte, Me.btnExportarFiltro})
        Me.RibbonControl.LargeImages = Me.GeneralLargeImageCollection
        Me.RibbonControl.MaxItemId = 14
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 557)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "FiltersFill_16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Delete_16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Reports_16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Add_16x16.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Guardata"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnConsultar)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnExportarFiltro)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = StringLookup.a(1663642019)
        '
        'btnConsultar
        '
        Me.btnConsultar.Caption = StringLookup.a(1663665492)
        Me.btnConsultar.Id = 8
        Me.btnConsultar.ImageOptions.LargeImageIndex = 3
        Me.btnConsultar.Name = "btnConsultar"
        '
        'btnExportarFiltro
        '
        Me.btnExportarFiltro.Caption = StringLookup.a(1663649667)
        Me.btnExportarFiltro.Id = 13
        Me.btnExportarFiltro.ImageOptions.LargeImageIndex = 5
        Me.btnExportarFiltro.Name = "btnExportarFiltro"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnDeshacer)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnEjecutarFiltro)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnReporte)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = StringLookup.a(1663642019)
        '
        'btnDeshacer
        '
        Me.btnDeshacer.Caption = StringLookup.a(1663644943)
        Me.btnDeshacer.Id = 10
        Me.btnDeshacer.ImageOptions.LargeImageIndex = 2
        Me.btnDeshacer.Name = "btnDeshacer"
        '
        'btnEjecutarFiltro
        '
        Me.btnEjecutarFiltro.Caption = StringLookup.a(1663665539)
        Me.btnEjecutarFiltro.Id = 11
        Me.btnEjecutarFiltro.ImageOptions.LargeImageIndex = 1
        Me.btnEjecutarFiltro.Name = "btnEjecutarFiltro"
        '
        'btnReporte
        '
        Me.btnReporte.Caption = StringLookup.a(1663659710)
        Me.btnReporte.Id = 12
        Me.btnReporte.ImageOptions.LargeImageIndex = 0
        Me.btnReporte.Name = "btnReporte"
        '
        'GeneralLargeImageCollection
        '
        Me.GeneralLargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.GeneralLargeImageCollection.ImageStream = CType(resources.GetObject(StringLookup.a(1663646219)), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralLargeImageCollection.Images.SetKeyName(0, StringLookup.a(1663657512))
        Me.GeneralLargeImageCollection.Images.SetKeyName(1, StringLookup.a(1663657560))
        Me.GeneralLargeImageCollection.Images.SetKeyName(2, StringLookup.a(1663657546))
        Me.GeneralLargeImageCollection.Images.SetKeyName(3, StringLookup.a(1663661673))
        Me.GeneralLargeImageCollection.Images.SetKeyName(4, StringLookup.a(1663665628))
        Me.GeneralLargeImageCollection.Images.SetKeyName(5, StringLookup.a(1663665640))
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.chkBajas2)
        Me.LayoutControl1.Controls.Add(Me.GroupBox1)
        Me.LayoutControl1.Controls.Add(Me.LookupAgenciaRecaudadora)
        Me.LayoutControl1.Controls.Add(Me.btnBorrar)
        Me.LayoutControl1.Controls.Add(Me.btnEditar)
        Me.LayoutControl1.Controls.Add(Me.GridControl1)
        Me.LayoutControl1.Controls.Add(Me.btnAgencia)
        Me.LayoutControl1.Controls.Add(Me.btnTipodeTrabajo)
        Me.LayoutControl1.Controls.Add(Me.btnNivel1)
        Me.LayoutControl1.Controls.Add(Me.FechaInicial)
        Me.LayoutControl1.Controls.Add(Me.FechaOperacion)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(846, 290, 250, 350)
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(780, 557)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'chkBajas2
        '
        Me.chkBajas2.Location = New System.Drawing.Point(12, 156)
        Me.chkBajas2.MenuManager = Me.RibbonControl
        Me.chkBajas2.Name = "chkBajas2"
        Me.chkBajas2.Properties.Caption = "Bajas"
        Me.chkBajas2.Size = New System.Drawing.Size(186, 19)
        Me.chkBajas2.StyleController = Me.LayoutControl1
        ToolTipTitleItem1.Text = "Bajas"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Muestra en el reporte todo Bajas disponibles en el filtro"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = StringLookup.a(1663665824)
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.chkBajas2.SuperTip = SuperToolTip1
        Me.chkBajas2.TabIndex = 23
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.chkInformesContablesACPs)
        Me.GroupBox1.Controls.Add(Me.chkTiposdeTrabajador)
        Me.GroupBox1.Controls.Add(Me.chkConceptosImporte)
        Me.GroupBox1.Controls.Add(Me.chkConceptos)
        Me.GroupBox1.Controls.Add(Me.chkBajas)
        Me.GroupBox1.Controls.Add(Me.chkAltas)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 179)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(756, 22)
        Me.GroupBox1.TabIndex = 21
        Me.GroupBox1.Text = "TipoMovimiento"
        '
        'chkInformesContablesACPs
        '
        Me.chkInformesContablesACPs.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chkInformesContablesACPs.Location = New System.Drawing.Point(608, 22)
        Me.chkInformesContablesACPs.MenuManager = Me.RibbonControl
        Me.chkInformesContablesACPs.Name = "chkInformesContablesACPs"
        Me.chkInformesContablesACPs.Properties.Caption = "ACPs"
        Me.chkInformesContablesACPs.Size = New System.Drawing.Size(131, 19)
        Me.chkInformesContablesACPs.TabIndex = 17
        '
        'chkTiposdeTrabajador
        '
        Me.chkTiposdeTrabajador.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chkTiposdeTrabajador.Location = New System.Drawing.Point(456, 22)
        Me.chkTiposdeTrabajador.MenuManager = Me.RibbonControl
        Me.chkTiposdeTrabajador.Name = "chkTiposdeTrabajador"
        Me.chkTiposdeTrabajador.Properties.Caption = "Trabajador"
        Me.chkTiposdeTrabajador.Size = New System.Drawing.Size(129, 19)
        Me.chkTiposdeTrabajador.TabIndex = 16
        '
        'chkConceptosImporte
        '
        Me.chkConceptosImporte.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chkConceptosImporte.Location = New System.Drawing.Point(349, 22)
        Me.chkConceptosImporte.MenuManager = Me.RibbonControl
        Me.chkConceptosImporte.Name = "chkConceptosImporte"
        Me.chkConceptosImporte.Properties.Caption = "Concepto"
        Me.chkConceptosImporte.Size = New System.Drawing.Size(75, 19)
        Me.chkConceptosImporte.TabIndex = 15
        '
        'chkConceptos
        '
        Me.chkConceptos.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chkConceptos.Location = New System.Drawing.Point(238, 22)
        Me.chkConceptos.MenuManager = Me.RibbonControl
        Me.chkConceptos.Name = "chkConceptos"
        Me.chkConceptos.Properties.Caption = "Concepto"
        Me.chkConceptos.Size = New System.Drawing.Size(75, 19)
        Me.chkConceptos.TabIndex = 14
        '
        'chkBajas
        '
        Me.chkBajas.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chkBajas.Location = New System.Drawing.Point(117, 22)
        Me.chkBajas.MenuManager = Me.RibbonControl
        Me.chkBajas.Name = "chkBajas"
        Me.chkBajas.Properties.Caption = "Bajas Recaudación"
        Me.chkBajas.Size = New System.Drawing.Size(89, 19)
        Me.chkBajas.TabIndex = 13
        '
        'chkAltas
        '
        Me.chkAltas.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chkAltas.Location = New System.Drawing.Point(17, 22)
        Me.chkAltas.MenuManager = Me.RibbonControl
        Me.chkAltas.Name = "chkAltas"
        Me.chkAltas.Properties.Caption = "Altas"
        Me.chkAltas.Size = New System.Drawing.Size(75, 19)
        Me.chkAltas.TabIndex = 12
        '
        'LookupAgenciaRecaudadora
        '
        Me.LookupAgenciaRecaudadora.Location = New System.Drawing.Point(194, 36)
        Me.LookupAgenciaRecaudadora.MenuManager = Me.RibbonControl
        Me.LookupAgenciaRecaudadora.Name = "LookupAgenciaRecaudadora"
        Me.LookupAgenciaRecaudadora.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.LookupAgenciaRecaudadora.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Agencia", "Agencia")})
        Me.LookupAgenciaRecaudadora.Properties.NullText = "Todas las Agencias"
        Me.LookupAgenciaRecaudadora.Size = New System.Drawing.Size(574, 20)
        Me.LookupAgenciaRecaudadora.StyleController = Me.LayoutControl1
        Me.LookupAgenciaRecaudadora.TabIndex = 6
        '
        'btnBorrar
        '
        Me.btnBorrar.Location = New System.Drawing.Point(194, 132)
        Me.btnBorrar.MenuManager = Me.RibbonControl
        Me.btnBorrar.Name = "btnBorrar"
        Me.btnBorrar.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnBorrar.Size = New System.Drawing.Size(194, 20)
        Me.btnBorrar.StyleController = Me.LayoutControl1
        ToolTipTitleItem3.Text = "Puestos"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Escriba el puesto que deseas buscar"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = StringLookup.a(1663657094)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.btnBorrar.SuperTip = SuperToolTip2
        Me.btnBorrar.TabIndex = 15
        '
        'btnEditar
        '
        Me.btnEditar.Location = New System.Drawing.Point(194, 60)
        Me.btnEditar.MenuManager = Me.RibbonControl
        Me.btnEditar.Name = "btnEditar"
        Me.btnEditar.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnEditar.Size = New System.Drawing.Size(574, 20)
        Me.btnEditar.StyleController = Me.LayoutControl1
        ToolTipTitleItem5.Text = StringLookup.a(1663664370)
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = StringLookup.a(1663664402)
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = StringLookup.a(1663657094)
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.btnEditar.SuperTip = SuperToolTip3
        Me.btnEditar.TabIndex = 14
        '
        'GridControl1
        '
        Me.GridControl1.AllowDrop = True
        Me.GridControl1.Location = New System.Drawing.Point(12, 215)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit3, Me.RepositoryItemCheckEdit4, Me.RepositoryItemCheckEdit5, Me.RepositoryItemCheckEdit6, Me.RepositoryItemCheckEdit7, Me.RepositoryItemMemoEdit1, Me.RepositoryItemCheckEdit8, Me.RepositoryItemHyperLinkEdit1, Me.RepositoryItemTextEdit1})
        Me.GridControl1.Size = New System.Drawing.Size(756, 330)
        Me.GridControl1.TabIndex = 13
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.colAltas2, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.Editable = False
        Me.GridView1.OptionsBehavior.ReadOnly = True
        Me.GridView1.OptionsView.ShowFooter = True
        Me.GridView1.OptionsView.ShowPreview = True
        Me.GridView1.PreviewFieldName = "Valor"
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "TipoNomina"
        Me.GridColumn1.FieldName = "TipoNomina"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "TipoNomina", "Total {0}")})
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 90
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Check"
        Me.GridColumn2.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.GridColumn2.FieldName = "SelectorTemporal"
        Me.GridColumn2.MaxWidth = 60
        Me.GridColumn2.MinWidth = 60
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.ReadOnly = True
        Me.GridColumn2.UnboundType = DevExpress.Data.UnboundColumnType.[Boolean]
        Me.GridColumn2.Width = 60
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit1.DisplayValueChecked = "Si"
        Me.RepositoryItemCheckEdit1.DisplayValueUnchecked = "No"
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = "Id Encabezado Paquete"
        Me.GridColumn3.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.GridColumn3.FieldName = "Valor"
        Me.GridColumn3.Name = "GridColumn3"
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 11
        Me.GridColumn3.Width = 110
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Quincena"
        Me.GridColumn4.FieldName = "Quincena"
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 2
        Me.GridColumn4.Width = 68
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = "Centro Costo"
        Me.GridColumn5.FieldName = "CentroCosto"
        Me.GridColumn5.Name = "GridColumn5"
        Me.GridColumn5.OptionsColumn.ReadOnly = True
        Me.GridColumn5.Visible = True
        Me.GridColumn5.VisibleIndex = 3
        Me.GridColumn5.Width = 68
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "Area Proyecto"
        Me.GridColumn6.FieldName = "AreaProyecto"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.OptionsColumn.ReadOnly = True
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 4
        Me.GridColumn6.Width = 94
        '
        'colAltas2
        '
        Me.colAltas2.Caption = StringLookup.a(1663639779)
        Me.colAltas2.FieldName = StringLookup.a(1663639779)
        Me.colAltas2.Name = "colAltas2"
        Me.colAltas2.OptionsColumn.ReadOnly = True
        Me.colAltas2.Visible = True
        Me.colAltas2.VisibleIndex = 5
        Me.colAltas2.Width = 63
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "Agencia"
        Me.GridColumn7.FieldName = "Agencia"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.ReadOnly = True
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 6
        Me.GridColumn7.Width = 63
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = StringLookup.a(1663635224)
        Me.GridColumn8.DisplayFormat.FormatString = "c2"
        Me.GridColumn8.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn8.FieldName = StringLookup.a(1663635224)
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.ReadOnly = True
        Me.GridColumn8.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635224), "sum Importe {0}")})
        Me.GridColumn8.UnboundType = DevExpress.Data.UnboundColumnType.[Decimal]
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 10
        Me.GridColumn8.Width = 63
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = StringLookup.a(1663635415)
        Me.GridColumn9.DisplayFormat.FormatString = "c2"
        Me.GridColumn9.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn9.FieldName = StringLookup.a(1663635415)
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.OptionsColumn.ReadOnly = True
        Me.GridColumn9.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635415), StringLookup.a(1663635220))})
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 9
        Me.GridColumn9.Width = 63
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = StringLookup.a(1663635089)
        Me.GridColumn10.FieldName = StringLookup.a(1663635089)
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.OptionsColumn.ReadOnly = True
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 1
        Me.GridColumn10.Width = 68
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = StringLookup.a(1663664814)
        Me.GridColumn11.FieldName = StringLookup.a(1663664814)
        Me.GridColumn11.Name = "GridColumn11"
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = "ACP"
        Me.GridColumn12.DisplayFormat.FormatString = "c2"
        Me.GridColumn12.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn12.FieldName = "ACP"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ACP", StringLookup.a(1663635220))})
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 7
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = StringLookup.a(1663664851)
        Me.GridColumn13.FieldName = StringLookup.a(1663664851)
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 8
        '
        'RepositoryItemHyperLinkEdit1
        '
        Me.RepositoryItemHyperLinkEdit1.AutoHeight = False
        Me.RepositoryItemHyperLinkEdit1.Name = "RepositoryItemHyperLinkEdit1"
        Me.RepositoryItemHyperLinkEdit1.SingleClick = True
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        '
        'RepositoryItemCheckEdit4
        '
        Me.RepositoryItemCheckEdit4.AutoHeight = False
        Me.RepositoryItemCheckEdit4.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit4.Name = "RepositoryItemCheckEdit4"
        '
        'RepositoryItemCheckEdit5
        '
        Me.RepositoryItemCheckEdit5.AutoHeight = False
        Me.RepositoryItemCheckEdit5.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit5.Name = "RepositoryItemCheckEdit5"
        '
        'RepositoryItemCheckEdit6
        '
        Me.RepositoryItemCheckEdit6.AutoHeight = False
        Me.RepositoryItemCheckEdit6.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit6.Name = "RepositoryItemCheckEdit6"
        '
        'RepositoryItemCheckEdit7
        '
        Me.RepositoryItemCheckEdit7.AutoHeight = False
        Me.RepositoryItemCheckEdit7.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit7.Name = "RepositoryItemCheckEdit7"
        '
        'RepositoryItemCheckEdit8
        '
        Me.RepositoryItemCheckEdit8.AutoHeight = False
        Me.RepositoryItemCheckEdit8.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit8.Name = "RepositoryItemCheckEdit8"
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.DisplayFormat.FormatString = StringLookup.a(1663635220)
        Me.RepositoryItemTextEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'btnAgencia
        '
        Me.btnAgencia.Location = New System.Drawing.Point(574, 132)
        Me.btnAgencia.MenuManager = Me.RibbonControl
        Me.btnAgencia.Name = "btnAgencia"
        Me.btnAgencia.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnAgencia.Size = New System.Drawing.Size(194, 20)
        Me.btnAgencia.StyleController = Me.LayoutControl1
        ToolTipTitleItem7.Text = "Alta"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Muestra en el reporte todo Agencias disponibles en el filtro"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = StringLookup.a(1663657094)
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.btnAgencia.SuperTip = SuperToolTip4
        Me.btnAgencia.TabIndex = 16
        '
        'btnTipodeTrabajo
        '
        Me.btnTipodeTrabajo.Location = New System.Drawing.Point(194, 84)
        Me.btnTipodeTrabajo.MenuManager = Me.RibbonControl
        Me.btnTipodeTrabajo.Name = "btnTipodeTrabajo"
        Me.btnTipodeTrabajo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnTipodeTrabajo.Size = New System.Drawing.Size(574, 20)
        Me.btnTipodeTrabajo.StyleController = Me.LayoutControl1
        ToolTipTitleItem9.Text = StringLookup.a(1663664370)
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = StringLookup.a(1663664402)
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = StringLookup.a(1663665824)
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.btnTipodeTrabajo.SuperTip = SuperToolTip5
        Me.btnTipodeTrabajo.TabIndex = 17
        '
        'btnNivel1
        '
        Me.btnNivel1.Location = New System.Drawing.Point(194, 108)
        Me.btnNivel1.MenuManager = Me.RibbonControl
        Me.btnNivel1.Name = "btnNivel1"
        Me.btnNivel1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.btnNivel1.Size = New System.Drawing.Size(574, 20)
        Me.btnNivel1.StyleController = Me.LayoutControl1
        ToolTipTitleItem11.Text = StringLookup.a(1663664370)
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = StringLookup.a(1663664402)
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = StringLookup.a(1663665824)
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.btnNivel1.SuperTip = SuperToolTip6
        Me.btnNivel1.TabIndex = 18
        '
        'FechaInicial
        '
        Me.FechaInicial.EditValue = Nothing
        Me.FechaInicial.Location = New System.Drawing.Point(194, 12)
        Me.FechaInicial.MenuManager = Me.RibbonControl
        Me.FechaInicial.Name = "FechaInicial"
        Me.FechaInicial.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FechaInicial.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FechaInicial.Properties.Mask.EditMask = String.Empty
        Me.FechaInicial.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.FechaInicial.Size = New System.Drawing.Size(194, 20)
        Me.FechaInicial.StyleController = Me.LayoutControl1
        ToolTipTitleItem13.Text = "Cuando el concepto es"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "La viñeta va a seleccionar todos los conceptos de percepciones y deducciones. Esto"& _ 
    " puede colapzar el sistema"
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = StringLookup.a(1663665824)
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        Me.FechaInicial.SuperTip = SuperToolTip7
        Me.FechaInicial.TabIndex = 19
        '
        'FechaOperacion
        '
        Me.FechaOperacion.EditValue = Nothing
        Me.FechaOperacion.Location = New System.Drawing.Point(574, 12)
        Me.FechaOperacion.MenuManager = Me.RibbonControl
        Me.FechaOperacion.Name = "FechaOperacion"
        Me.FechaOperacion.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.FechaOperacion.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.FechaOperacion.Properties.Mask.EditMask = String.Empty
        Me.FechaOperacion.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.FechaOperacion.Size = New System.Drawing.Size(194, 20)
        Me.FechaOperacion.StyleController = Me.LayoutControl1
        ToolTipTitleItem15.Text = "Fecha de Operacion"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "El sistema utiliza la fecha de operación para todos los cáculos de interés, las r"& _ 
    "ecargas e indexación que se necesiten para cobranza"
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = StringLookup.a(1663665824)
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        Me.FechaOperacion.SuperTip = SuperToolTip8
        Me.FechaOperacion.TabIndex = 20
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "Root"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem6, Me.LayoutControlItem7, Me.LayoutControlItem8, Me.LayoutControlItem9, Me.LayoutControlItem10, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.LayoutControlItem11, Me.EmptySpaceItem3})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(780, 557)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.GridControl1
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 203)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(760, 334)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.btnEditar
        Me.LayoutControlItem2.CustomizationFormText = StringLookup.a(1663671858)
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem2.Text = StringLookup.a(1663671893)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.btnBorrar
        Me.LayoutControlItem3.CustomizationFormText = StringLookup.a(1663671905)
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 120)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem3.Text = StringLookup.a(1663671905)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.btnAgencia
        Me.LayoutControlItem4.CustomizationFormText = StringLookup.a(1663671950)
        Me.LayoutControlItem4.Location = New System.Drawing.Point(380, 120)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem4.Text = StringLookup.a(1663671950)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem5.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem5.Control = Me.LookupAgenciaRecaudadora
        Me.LayoutControlItem5.CustomizationFormText = StringLookup.a(1663671981)
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem5.Text = StringLookup.a(1663671981)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.btnTipodeTrabajo
        Me.LayoutControlItem6.CustomizationFormText = StringLookup.a(1663672061)
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem6.Text = StringLookup.a(1663672061)
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.btnNivel1
        Me.LayoutControlItem7.CustomizationFormText = StringLookup.a(1663672072)
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 96)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(760, 24)
        Me.LayoutControlItem7.Text = StringLookup.a(1663672072)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem8
        '
        Me.LayoutControlItem8.Control = Me.FechaInicial
        Me.LayoutControlItem8.CustomizationFormText = "LayoutControlItem8"
        Me.LayoutControlItem8.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem8.Name = "LayoutControlItem8"
        Me.LayoutControlItem8.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem8.Text = StringLookup.a(1663672101)
        Me.LayoutControlItem8.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem9
        '
        Me.LayoutControlItem9.Control = Me.FechaOperacion
        Me.LayoutControlItem9.CustomizationFormText = StringLookup.a(1663672130)
        Me.LayoutControlItem9.Location = New System.Drawing.Point(380, 0)
        Me.LayoutControlItem9.Name = "LayoutControlItem9"
        Me.LayoutControlItem9.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem9.Text = StringLookup.a(1663672130)
        Me.LayoutControlItem9.TextSize = New System.Drawing.Size(179, 13)
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.GroupBox1
        Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
        Me.LayoutControlItem10.Location = New System.Drawing.Point(0, 167)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(760, 26)
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(190, 144)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(190, 23)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(380, 144)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(380, 23)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem11
        '
        Me.LayoutControlItem11.Control = Me.chkBajas2
        Me.LayoutControlItem11.CustomizationFormText = "LayoutControlItem11"
        Me.LayoutControlItem11.Location = New System.Drawing.Point(0, 144)
        Me.LayoutControlItem11.Name = "LayoutControlItem11"
        Me.LayoutControlItem11.Size = New System.Drawing.Size(190, 23)
        Me.LayoutControlItem11.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem11.TextVisible = False
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 193)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(760, 10)
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'InvoiceImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 718)
        Me.IsMdiContainer = True
        Me.Name = "InvoiceImportForm"
        Me.Text = "Guardata"
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GeneralLargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.chkBajas2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.chkInformesContablesACPs.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkTiposdeTrabajador.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkConceptosImporte.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkConceptos.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkBajas.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkAltas.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LookupAgenciaRecaudadora.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnBorrar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnEditar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemHyperLinkEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemTextEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAgencia.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnTipodeTrabajo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnNivel1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FechaInicial.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FechaInicial.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FechaOperacion.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FechaOperacion.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region
End Class
