Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraSplashScreen

Partial NotInheritable Class InvoiceListForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento.
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InvoiceListForm))
        Me.RibbonPage2 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup11 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnViewRecord = New DevExpress.XtraBars.BarButtonItem()
        Me.btnPolizaContable = New DevExpress.XtraBars.BarButtonItem()
        Me.btnInsertRow = New DevExpress.XtraBars.BarButtonItem()
        Me.btnUpdate = New DevExpress.XtraBars.BarButtonItem()
        Me.btnPDF = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup10 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnEditExcludeImportFromReport = New DevExpress.XtraBars.BarButtonItem()
        Me.btnEditExcludeImportFromReportAll = New DevExpress.XtraBars.BarButtonItem()
        Me.btnDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup13 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnActionReload = New DevExpress.XtraBars.BarButtonItem()
        Me.btnActionReloadAll = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.bbtnActivityLogUpdate = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnActivityLogNeeds = New DevExpress.XtraBars.BarButtonItem()
        Me.btnReady = New DevExpress.XtraBars.BarButtonItem()
        Me.btnActionRevalue = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnAddCancel = New DevExpress.XtraBars.BarButtonItem()
        Me.btnFunctionalAmortization = New DevExpress.XtraBars.BarButtonItem()
        Me.btnPrepaidExpenses = New DevExpress.XtraBars.BarButtonItem()
        Me.bbtnAddAccount = New DevExpress.XtraBars.BarButtonItem()
        Me.btnAddGuarantee = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup9 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnAddGroup = New DevExpress.XtraBars.BarButtonItem()
        Me.btnDeleteTracking = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnCaptureOption1 = New DevExpress.XtraBars.BarButtonItem()
        Me.btnCaptureOption2 = New DevExpress.XtraBars.BarButtonItem()
        Me.btnExportIFRS = New DevExpress.XtraBars.BarButtonItem()
        Me.btnExportIFRSBulk = New DevExpress.XtraBars.BarButtonItem()
        Me.btnAccountingControl = New DevExpress.XtraBars.BarButtonItem()
        Me.btnExportModifyPoliza = New DevExpress.XtraBars.BarButtonItem()
        Me.splcPolicies = New DevExpress.XtraEditors.SplitContainerControl()
        Me.DataService1 = New DataService()
        Me.xGrid = New DevExpress.XtraGrid.GridControl()
        Me.vGrid = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemLookUpEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn16 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn19 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn20 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.GridColumn21 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn22 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn23 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn24 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumn25 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn26 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn27 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn28 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn29 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn30 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemLookUpEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit()
        Me.speYear = New DevExpress.XtraEditors.SpinEdit()
        Me.btnLoad = New DevExpress.XtraEditors.SimpleButton()
        Me.lblYear = New DevExpress.XtraEditors.LabelControl()
        Me.lblMonth = New DevExpress.XtraEditors.LabelControl()
        Me.cboMonth = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.RibbonLargeImageCollection = New DevExpress.Utils.ImageCollection(Me._components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(SplashForm), True, True)
        Me.GridToolsPageCategory = New DevExpress.XtraBars.Ribbon.RibbonPageCategory()
        Me.lblInfo = New DevExpress.XtraEditors.LabelControl()
        Me.GridColumn31 = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splcPolicies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splcPolicies.SuspendLayout()
        CType(Me.xGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.vGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemLookUpEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.speYear.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboMonth.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RibbonLargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnCaptureOption1, Me.btnCaptureOption2, Me.btnPolizaContable, Me.btnInsertRow, Me.btnUpdate, Me.bbtnActivityLogUpdate, Me.bbtnActivityLogNeeds, Me.btnReady, Me.btnExportIFRS, Me.btnExportIFRSBulk, Me.btnAccountingControl, Me.btnExportModifyPoliza, Me.btnEditExcludeImportFromReport, Me.btnEditExcludeImportFromReportAll, Me.btnViewRecord, Me.bbtnAddCancel, Me.bbtnAddAccount, Me.btnAddGroup, Me.btnActionRevalue, Me.btnAddGuarantee, Me.btnActionReload, Me.btnActionReloadAll, Me.btnDelete, Me.btnPDF, Me.btnDeleteTracking, Me.btnPrepaidExpenses, Me.btnFunctionalAmortization})
        Me.RibbonControl.LargeImages = Me.RibbonLargeImageCollection
        Me.RibbonControl.MaxItemId = 56
        Me.RibbonControl.PageCategories.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageCategory() {Me.GridToolsPageCategory})
        Me.RibbonControl.PageCategoryAlignment = DevExpress.XtraBars.Ribbon.RibbonPageCategoryAlignment.Left
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage2})
        Me.RibbonControl.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.Office2010
        Me.RibbonControl.Size = New System.Drawing.Size(1127, 143)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.lblInfo)
        Me.ClientPanel.Controls.Add(Me.cboMonth)
        Me.ClientPanel.Controls.Add(Me.lblMonth)
        Me.ClientPanel.Controls.Add(Me.lblYear)
        Me.ClientPanel.Controls.Add(Me.btnLoad)
        Me.ClientPanel.Controls.Add(Me.speYear)
        Me.ClientPanel.Controls.Add(Me.splcPolicies)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 143)
        Me.ClientPanel.Size = New System.Drawing.Size(1127, 439)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "application_key.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "application_view_gallery.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "server_gear.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "drive_gear.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "drive_error.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "Move.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(6, "Page.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(7, "Chart.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(8, "draw.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(9, "arrow_left.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(10, "database.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(11, "arrow_right.ico")
        '
        'RibbonPage2
        '
        Me.RibbonPage2.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup11, Me.RibbonPageGroup10, Me.RibbonPageGroup13, Me.RibbonPageGroup6, Me.RibbonPageGroup9, Me.RibbonPageGroup7})
        Me.RibbonPage2.Name = StringLookup.a(1663642652)
        Me.RibbonPage2.Text = "Contrato"
        '
        'RibbonPageGroup11
        '
        Me.RibbonPageGroup11.ItemLinks.Add(Me.btnViewRecord)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.btnPolizaContable)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.btnInsertRow)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.btnUpdate)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.btnPDF)
        Me.RibbonPageGroup11.Name = StringLookup.a(1663642638)
        Me.RibbonPageGroup11.Text = "Herramientas"
        '
        'btnViewRecord
        '
        Me.btnViewRecord.Caption = "Ver expediente"
        Me.btnViewRecord.Id = 25
        Me.btnViewRecord.ImageOptions.LargeImageIndex = 0
        Me.btnViewRecord.Name = StringLookup.a(1663656403)
        Me.btnViewRecord.Visibility = DevExpress.XtraBars.BarItemVisibility.OnlyInCustomizing
        '
        'btnPolizaContable
        '
        Me.btnPolizaContable.Caption = "Exportar a Oracle"
        Me.btnPolizaContable.Id = 13
        Me.btnPolizaContable.ImageOptions.ImageIndex = 5
        Me.btnPolizaContable.ImageOptions.LargeImageIndex = 4
        Me.btnPolizaContable.Name = "btnPolizaContable"
        '
        'btnInsertRow
        '
        Me.btnInsertRow.Caption = "Insertar fila"
        Me.btnInsertRow.Id = 14
        Me.btnInsertRow.ImageOptions.ImageIndex = 6
        Me.btnInsertRow.ImageOptions.LargeImageIndex = 5
        Me.btnInsertRow.Name = "btnInsertRow"
        '
        'btnUpdate
        '
        Me.btnUpdate.Caption = "Guardar cambios"
        Me.btnUpdate.Id = 15
        Me.btnUpdate.ImageOptions.ImageIndex = 7
        Me.btnUpdate.ImageOptions.LargeImageIndex = 21
        Me.btnUpdate.Name = "btnUpdate"
        '
        'btnPDF
        '
        Me.btnPDF.Caption = StringLookup.a(1663656570)
        Me.btnPDF.Id = 34
        Me.btnPDF.ImageOptions.LargeImageIndex = 4
        Me.btnPDF.Name = "btnPDF"
        '
        'RibbonPageGroup10
        '
        Me.RibbonPageGroup10.ItemLinks.Add(Me.btnEditExcludeImportFromReport)
        Me.RibbonPageGroup10.ItemLinks.Add(Me.btnEditExcludeImportFromReportAll)
        Me.RibbonPageGroup10.ItemLinks.Add(Me.btnDelete)
        Me.RibbonPageGroup10.Name = "RibbonPageGroup10"
        Me.RibbonPageGroup10.Text = "Editar"
        '
        'btnEditExcludeImportFromReport
        '
        Me.btnEditExcludeImportFromReport.Caption = "Excluir de Reporte"
        Me.btnEditExcludeImportFromReport.Id = 23
        Me.btnEditExcludeImportFromReport.ImageOptions.ImageIndex = 11
        Me.btnEditExcludeImportFromReport.ImageOptions.LargeImageIndex = 25
        Me.btnEditExcludeImportFromReport.Name = "btnEditExcludeImportFromReport"
        Me.btnEditExcludeImportFromReport.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'btnEditExcludeImportFromReportAll
        '
        Me.btnEditExcludeImportFromReportAll.Caption = "(Todos)"
        Me.btnEditExcludeImportFromReportAll.Id = 24
        Me.btnEditExcludeImportFromReportAll.ImageOptions.ImageIndex = 11
        Me.btnEditExcludeImportFromReportAll.ImageOptions.LargeImageIndex = 25
        Me.btnEditExcludeImportFromReportAll.Name = "btnEditExcludeImportFromReportAll"
        Me.btnEditExcludeImportFromReportAll.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'btnDelete
        '
        Me.btnDelete.Caption = StringLookup.a(1663656734)
        Me.btnDelete.Id = 33
        Me.btnDelete.ImageOptions.DisabledLargeImageIndex = 25
        Me.btnDelete.Name = "btnDelete"
        '
        'RibbonPageGroup13
        '
        Me.RibbonPageGroup13.ItemLinks.Add(Me.btnActionReload)
        Me.RibbonPageGroup13.ItemLinks.Add(Me.btnActionReloadAll)
        Me.RibbonPageGroup13.Name = "RibbonPageGroup13"
        Me.RibbonPageGroup13.Text = StringLookup.a(1663656816)
        '
        'btnActionReload
        '
        Me.btnActionReload.Caption = StringLookup.a(1663656807)
        Me.btnActionReload.Id = 30
        Me.btnActionReload.ImageOptions.LargeImageIndex = 29
        Me.btnActionReload.Name = "btnActionReload"
        '
        'btnActionReloadAll
        '
        Me.btnActionReloadAll.Caption = StringLookup.a(1663656870)
        Me.btnActionReloadAll.Id = 31
        Me.btnActionReloadAll.ImageOptions.LargeImageIndex = 30
        Me.btnActionReloadAll.Name = "btnActionReloadAll"
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.bbtnActivityLogUpdate)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.bbtnActivityLogNeeds)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.btnReady, True)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.btnActionRevalue, True)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.bbtnAddCancel)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.btnFunctionalAmortization)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.btnPrepaidExpenses)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.bbtnAddAccount, True)
        Me.RibbonPageGroup6.ItemLinks.Add(Me.btnAddGuarantee)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "Acciones"
        '
        'bbtnActivityLogUpdate
        '
        Me.bbtnActivityLogUpdate.Caption = StringLookup.a(1663663116)
        Me.bbtnActivityLogUpdate.Id = 16
        Me.bbtnActivityLogUpdate.ImageOptions.LargeImageIndex = 10
        Me.bbtnActivityLogUpdate.Name = StringLookup.a(1663663144)
        '
        'bbtnActivityLogNeeds
        '
        Me.bbtnActivityLogNeeds.Caption = StringLookup.a(1663663190)
        Me.bbtnActivityLogNeeds.Id = 17
        Me.bbtnActivityLogNeeds.ImageOptions.LargeImageIndex = 22
        Me.bbtnActivityLogNeeds.Name = StringLookup.a(1663663230)
        '
        'btnReady
        '
        Me.btnReady.Caption = StringLookup.a(1663633135)
        Me.btnReady.Id = 18
        Me.btnReady.ImageOptions.LargeImageIndex = 23
        Me.btnReady.Name = StringLookup.a(1663663260)
        '
        'btnActionRevalue
        '
        Me.btnActionRevalue.Caption = "Reclasificar"
        Me.btnActionRevalue.Id = 29
        Me.btnActionRevalue.ImageOptions.LargeImageIndex = 28
        Me.btnActionRevalue.Name = "btnActionRevalue"
        '
        'bbtnAddCancel
        '
        Me.bbtnAddCancel.Caption = StringLookup.a(1663663314)
        Me.bbtnAddCancel.Id = 26
        Me.bbtnAddCancel.ImageOptions.LargeImageIndex = 7
        Me.bbtnAddCancel.Name = StringLookup.a(1663663357)
        '
        'btnFunctionalAmortization
        '
        Me.btnFunctionalAmortization.Caption = StringLookup.a(1663663388)
        Me.btnFunctionalAmortization.Id = 47
        Me.btnFunctionalAmortization.ImageOptions.LargeImageIndex = 33
        Me.btnFunctionalAmortization.Name = StringLookup.a(1663663417)
        '
        'btnPrepaidExpenses
        '
        Me.btnPrepaidExpenses.Caption = StringLookup.a(1663663454)
        Me.btnPrepaidExpenses.Id = 46
        Me.btnPrepaidExpenses.ImageOptions.LargeImageIndex = 32
        Me.btnPrepaidExpenses.Name = StringLookup.a(1663663431)
        '
        'bbtnAddAccount
        '
        Me.bbtnAddAccount.Caption = StringLookup.a(1663663512)
        Me.bbtnAddAccount.Id = 27
        Me.bbtnAddAccount.ImageOptions.LargeImageIndex = 26
        Me.bbtnAddAccount.Name = StringLookup.a(1663663490)
        '
        'btnAddGuarantee
        '
        Me.btnAddGuarantee.Caption = StringLookup.a(1663663534)
        Me.btnAddGuarantee.Description = StringLookup.a(1663663575)
        Me.btnAddGuarantee.Id = 55
        Me.btnAddGuarantee.ImageOptions.LargeImageIndex = 29
        Me.btnAddGuarantee.Name = StringLookup.a(1663663630)
        ToolTipTitleItem1.Text = StringLookup.a(1663663651)
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = StringLookup.a(1663663689)
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = StringLookup.a(1663657094)
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.btnAddGuarantee.SuperTip = SuperToolTip1
        '
        'RibbonPageGroup9
        '
        Me.RibbonPageGroup9.ItemLinks.Add(Me.btnAddGroup)
        Me.RibbonPageGroup9.ItemLinks.Add(Me.btnDeleteTracking)
        Me.RibbonPageGroup9.Name = StringLookup.a(1663645990)
        Me.RibbonPageGroup9.Text = StringLookup.a(1663663792)
        '
        'btnAddGroup
        '
        Me.btnAddGroup.Caption = StringLookup.a(1663663779)
        Me.btnAddGroup.Id = 28
        Me.btnAddGroup.ImageOptions.LargeImageIndex = 27
        Me.btnAddGroup.Name = StringLookup.a(1663663818)
        '
        'btnDeleteTracking
        '
        Me.btnDeleteTracking.Caption = "Eliminar folio..."
        Me.btnDeleteTracking.Id = 41
        Me.btnDeleteTracking.ImageOptions.LargeImageIndex = 31
        Me.btnDeleteTracking.Name = "btnDeleteTracking"
        '
        'RibbonPageGroup7
        '
        Me.RibbonPageGroup7.ItemLinks.Add(Me.btnCaptureOption1)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.btnCaptureOption2)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.btnExportIFRS)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.btnExportIFRSBulk, True)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.btnAccountingControl)
        Me.RibbonPageGroup7.ItemLinks.Add(Me.btnExportModifyPoliza)
        Me.RibbonPageGroup7.Name = "RibbonPageGroup7"
        Me.RibbonPageGroup7.Text = "Captura"
        '
        'btnCaptureOption1
        '
        Me.btnCaptureOption1.Caption = StringLookup.a(1663663909)
        Me.btnCaptureOption1.Id = 10
        Me.btnCaptureOption1.ImageOptions.ImageIndex = 9
        Me.btnCaptureOption1.ImageOptions.LargeImageIndex = 20
        Me.btnCaptureOption1.Name = StringLookup.a(1663663954)
        Me.btnCaptureOption1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'btnCaptureOption2
        '
        Me.btnCaptureOption2.Caption = StringLookup.a(1663663996)
        Me.btnCaptureOption2.Id = 11
        Me.btnCaptureOption2.ImageOptions.ImageIndex = 8
        Me.btnCaptureOption2.ImageOptions.LargeImageIndex = 19
        Me.btnCaptureOption2.Name = StringLookup.a(1663663981)
        Me.btnCaptureOption2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'btnExportIFRS
        '
        Me.btnExportIFRS.Caption = StringLookup.a(1663664023)
        Me.btnExportIFRS.Id = 19
        Me.btnExportIFRS.ImageOptions.ImageIndex = 10
        Me.btnExportIFRS.ImageOptions.LargeImageIndex = 24
        Me.btnExportIFRS.Name = StringLookup.a(1663664005)
        Me.btnExportIFRS.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        ToolTipTitleItem3.Text = StringLookup.a(1663664023)
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = StringLookup.a(1663664046)
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = StringLookup.a(1663657094)
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.btnExportIFRS.SuperTip = SuperToolTip2
        '
        'btnExportIFRSBulk
        '
        Me.btnExportIFRSBulk.Caption = "Mercantil"
        Me.btnExportIFRSBulk.Id = 20
        Me.btnExportIFRSBulk.ImageOptions.LargeImageIndex = 3
        Me.btnExportIFRSBulk.Name = "btnExportIFRSBulk"
        ToolTipTitleItem5.Text = "Mercantil"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = StringLookup.a(1663664111)
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = StringLookup.a(1663657094)
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.btnExportIFRSBulk.SuperTip = SuperToolTip3
        '
        'btnAccountingControl
        '
        Me.btnAccountingControl.Caption = "Control contable"
        Me.btnAccountingControl.Id = 21
        Me.btnAccountingControl.ImageOptions.LargeImageIndex = 1
        Me.btnAccountingControl.Name = "btnAccountingControl"
        ToolTipTitleItem7.Text = "Control contable"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = StringLookup.a(1663662118)
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = StringLookup.a(1663657094)
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.btnAccountingControl.SuperTip = SuperToolTip4
        '
        'btnExportModifyPoliza
        '
        Me.btnExportModifyPoliza.Caption = StringLookup.a(1663662239)
        Me.btnExportModifyPoliza.Id = 22
        Me.btnExportModifyPoliza.ImageOptions.LargeImageIndex = 2
        Me.btnExportModifyPoliza.Name = "btnExportModifyPoliza"
        ToolTipTitleItem9.Text = StringLookup.a(1663662240)
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = StringLookup.a(1663662293)
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = StringLookup.a(1663657094)
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.btnExportModifyPoliza.SuperTip = SuperToolTip5
        '
        'splcPolicies
        '
        Me.splcPolicies.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splcPolicies.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel1
        Me.splcPolicies.Location = New System.Drawing.Point(0, 35)
        Me.splcPolicies.Name = StringLookup.a(1663635005)
        Me.splcPolicies.Panel1.Controls.Add(Me.DataService1)
        Me.splcPolicies.Panel1.Text = StringLookup.a(1663634476)
        Me.splcPolicies.Panel2.Controls.Add(Me.xGrid)
        Me.splcPolicies.Panel2.Text = StringLookup.a(1663635032)
        Me.splcPolicies.Size = New System.Drawing.Size(1127, 404)
        Me.splcPolicies.SplitterPosition = 505
        Me.splcPolicies.TabIndex = 6
        Me.splcPolicies.Text = StringLookup.a(1663635005)
        '
        'DataService1
        '
        Me.DataService1.a(CType(Nothing, List(Of Integer)))
        Me.DataService1.BackColor = System.Drawing.Color.FromArgb(235, 236, 239)
        Me.DataService1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataService1.b(False)
        Me.DataService1.a(False)
        Me.DataService1.Location = New System.Drawing.Point(0, 0)
        Me.DataService1.Name = StringLookup.a(1663662362)
        Me.DataService1.Size = New System.Drawing.Size(505, 404)
        Me.DataService1.TabIndex = 0
        '
        'xGrid
        '
        Me.xGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xGrid.Location = New System.Drawing.Point(0, 0)
        Me.xGrid.MainView = Me.vGrid
        Me.xGrid.MenuManager = Me.RibbonControl
        Me.xGrid.Name = StringLookup.a(1663662394)
        Me.xGrid.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemLookUpEdit1, Me.RepositoryItemLookUpEdit2, Me.RepositoryItemCheckEdit1, Me.RepositoryItemMemoEdit1, Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit3})
        Me.xGrid.Size = New System.Drawing.Size(617, 404)
        Me.xGrid.TabIndex = 15
        Me.xGrid.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.vGrid})
        '
        'vGrid
        '
        Me.vGrid.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.GridColumn5, Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumn16, Me.GridColumn17, Me.GridColumn18, Me.GridColumn19, Me.GridColumn20, Me.GridColumn21, Me.GridColumn22, Me.GridColumn23, Me.GridColumn24, Me.GridColumn25, Me.GridColumn26, Me.GridColumn27, Me.GridColumn28, Me.GridColumn29, Me.GridColumn30, Me.GridColumn31})
        Me.vGrid.CustomizationFormBounds = New System.Drawing.Rectangle(816, 516, 208, 168)
        Me.vGrid.GridControl = Me.xGrid
        Me.vGrid.GroupCount = 2
        Me.vGrid.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635224), Me.GridColumn10, StringLookup.a(1663650861)), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, StringLookup.a(1663641379), Me.GridColumn1, StringLookup.a(1663662372)), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635415), Me.GridColumn16, StringLookup.a(1663650861)), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635333), Me.GridColumn17, StringLookup.a(1663650861))})
        Me.vGrid.Name = StringLookup.a(1663662408)
        Me.vGrid.OptionsBehavior.Editable = False
        Me.vGrid.OptionsBehavior.ReadOnly = True
        Me.vGrid.OptionsView.ShowFooter = True
        Me.vGrid.PreviewFieldName = StringLookup.a(1663633662)
        Me.vGrid.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn2, DevExpress.Data.ColumnSortOrder.Ascending), New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.GridColumn12, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = StringLookup.a(1663641379)
        Me.GridColumn1.FieldName = StringLookup.a(1663640726)
        Me.GridColumn1.Name = StringLookup.a(1663653536)
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, StringLookup.a(1663640726), StringLookup.a(1663662372))})
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 0
        Me.GridColumn1.Width = 82
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = StringLookup.a(1663635089)
        Me.GridColumn2.FieldName = StringLookup.a(1663635089)
        Me.GridColumn2.Name = StringLookup.a(1663639728)
        Me.GridColumn2.OptionsColumn.ReadOnly = True
        Me.GridColumn2.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 0
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = StringLookup.a(1663639779)
        Me.GridColumn3.FieldName = StringLookup.a(1663639779)
        Me.GridColumn3.Name = StringLookup.a(1663639839)
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 1
        Me.GridColumn3.Width = 80
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = StringLookup.a(1663650629)
        Me.GridColumn4.FieldName = StringLookup.a(1663650629)
        Me.GridColumn4.Name = StringLookup.a(1663662462)
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.Visible = True
        Me.GridColumn4.VisibleIndex = 2
        Me.GridColumn4.Width = 73
        '
        'GridColumn5
        '
        Me.GridColumn5.Caption = StringLookup.a(1663662436)
        Me.GridColumn5.FieldName = StringLookup.a(1663662487)
        Me.GridColumn5.Name = StringLookup.a(1663662471)
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = StringLookup.a(1663662497)
        Me.GridColumn6.DisplayFormat.FormatString = StringLookup.a(1663662549)
        Me.GridColumn6.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn6.FieldName = StringLookup.a(1663662541)
        Me.GridColumn6.Name = StringLookup.a(1663662578)
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 3
        Me.GridColumn6.Width = 74
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = StringLookup.a(1663662609)
        Me.GridColumn7.DisplayFormat.FormatString = StringLookup.a(1663662549)
        Me.GridColumn7.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
        Me.GridColumn7.FieldName = StringLookup.a(1663662596)
        Me.GridColumn7.Name = StringLookup.a(1663662632)
        Me.GridColumn7.OptionsColumn.ReadOnly = True
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 4
        Me.GridColumn7.Width = 73
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = StringLookup.a(1663641597)
        Me.GridColumn8.FieldName = StringLookup.a(1663641580)
        Me.GridColumn8.Name = StringLookup.a(1663639580)
        Me.GridColumn8.OptionsColumn.ReadOnly = True
        Me.GridColumn8.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 5
        Me.GridColumn8.Width = 73
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = StringLookup.a(1663657229)
        Me.GridColumn9.FieldName = StringLookup.a(1663639650)
        Me.GridColumn9.Name = StringLookup.a(1663639700)
        Me.GridColumn9.OptionsColumn.ReadOnly = True
        Me.GridColumn9.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 7
        Me.GridColumn9.Width = 73
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = StringLookup.a(1663635224)
        Me.GridColumn10.DisplayFormat.FormatString = StringLookup.a(1663662678)
        Me.GridColumn10.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn10.FieldName = StringLookup.a(1663635224)
        Me.GridColumn10.Name = StringLookup.a(1663640185)
        Me.GridColumn10.OptionsColumn.ReadOnly = True
        Me.GridColumn10.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635224), StringLookup.a(1663650861))})
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 10
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = StringLookup.a(1663662670)
        Me.GridColumn11.ColumnEdit = Me.RepositoryItemLookUpEdit1
        Me.GridColumn11.FieldName = StringLookup.a(1663635427)
        Me.GridColumn11.Name = StringLookup.a(1663662705)
        Me.GridColumn11.OptionsColumn.AllowEdit = False
        Me.GridColumn11.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        '
        'RepositoryItemLookUpEdit1
        '
        Me.RepositoryItemLookUpEdit1.AutoHeight = False
        Me.RepositoryItemLookUpEdit1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemLookUpEdit1.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo(StringLookup.a(1663655257), StringLookup.a(1663655257))})
        Me.RepositoryItemLookUpEdit1.Name = StringLookup.a(1663662746)
        Me.RepositoryItemLookUpEdit1.NullText = StringLookup.a(1663632159)
        Me.RepositoryItemLookUpEdit1.ReadOnly = True
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = StringLookup.a(1663662773)
        Me.GridColumn12.FieldName = StringLookup.a(1663635166)
        Me.GridColumn12.Name = StringLookup.a(1663639747)
        Me.GridColumn12.OptionsColumn.ReadOnly = True
        Me.GridColumn12.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 0
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = StringLookup.a(1663657201)
        Me.GridColumn13.FieldName = StringLookup.a(1663641523)
        Me.GridColumn13.Name = StringLookup.a(1663641563)
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 6
        Me.GridColumn13.Width = 71
        '
        'GridColumn14
        '
        Me.GridColumn14.Caption = StringLookup.a(1663657248)
        Me.GridColumn14.FieldName = StringLookup.a(1663639588)
        Me.GridColumn14.Name = StringLookup.a(1663639630)
        Me.GridColumn14.OptionsColumn.AllowEdit = False
        Me.GridColumn14.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 8
        Me.GridColumn14.Width = 73
        '
        'GridColumn15
        '
        Me.GridColumn15.Caption = StringLookup.a(1663639813)
        Me.GridColumn15.FieldName = StringLookup.a(1663662810)
        Me.GridColumn15.Name = StringLookup.a(1663639870)
        Me.GridColumn15.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 9
        Me.GridColumn15.Width = 73
        '
        'GridColumn16
        '
        Me.GridColumn16.Caption = StringLookup.a(1663635415)
        Me.GridColumn16.DisplayFormat.FormatString = StringLookup.a(1663662678)
        Me.GridColumn16.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn16.FieldName = StringLookup.a(1663635415)
        Me.GridColumn16.Name = StringLookup.a(1663662807)
        Me.GridColumn16.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635415), StringLookup.a(1663650861))})
        '
        'GridColumn17
        '
        Me.GridColumn17.Caption = StringLookup.a(1663635339)
        Me.GridColumn17.DisplayFormat.FormatString = StringLookup.a(1663662678)
        Me.GridColumn17.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn17.FieldName = StringLookup.a(1663635333)
        Me.GridColumn17.Name = StringLookup.a(1663662846)
        Me.GridColumn17.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635333), StringLookup.a(1663650861))})
        '
        'GridColumn18
        '
        Me.GridColumn18.Caption = StringLookup.a(1663640062)
        Me.GridColumn18.FieldName = StringLookup.a(1663640062)
        Me.GridColumn18.Name = StringLookup.a(1663640045)
        Me.GridColumn18.OptionsColumn.AllowEdit = False
        Me.GridColumn18.OptionsColumn.ReadOnly = True
        Me.GridColumn18.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        '
        'GridColumn19
        '
        Me.GridColumn19.Caption = StringLookup.a(1663662818)
        Me.GridColumn19.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.GridColumn19.FieldName = StringLookup.a(1663656073)
        Me.GridColumn19.Name = StringLookup.a(1663662866)
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = LocalizedResources.GetBitmap08()
        Me.RepositoryItemCheckEdit1.Name = StringLookup.a(1663662910)
        '
        'GridColumn20
        '
        Me.GridColumn20.Caption = StringLookup.a(1663639520)
        Me.GridColumn20.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.GridColumn20.FieldName = StringLookup.a(1663633662)
        Me.GridColumn20.Name = StringLookup.a(1663662921)
        Me.GridColumn20.OptionsColumn.AllowEdit = False
        Me.GridColumn20.OptionsColumn.ReadOnly = True
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = StringLookup.a(1663662961)
        '
        'GridColumn21
        '
        Me.GridColumn21.Caption = StringLookup.a(1663663007)
        Me.GridColumn21.ColumnEdit = Me.RepositoryItemCheckEdit2
        Me.GridColumn21.FieldName = StringLookup.a(1663662991)
        Me.GridColumn21.Name = StringLookup.a(1663663037)
        Me.GridColumn21.OptionsColumn.AllowEdit = False
        Me.GridColumn21.OptionsColumn.ReadOnly = True
        Me.GridColumn21.Visible = True
        Me.GridColumn21.VisibleIndex = 11
        Me.GridColumn21.Width = 74
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageChecked = LocalizedResources.GetBitmap07()
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageUnchecked = LocalizedResources.GetBitmap10()
        Me.RepositoryItemCheckEdit2.Name = StringLookup.a(1663663013)
        '
        'GridColumn22
        '
        Me.GridColumn22.Caption = StringLookup.a(1663663096)
        Me.GridColumn22.FieldName = StringLookup.a(1663663082)
        Me.GridColumn22.Name = StringLookup.a(1663661085)
        '
        'GridColumn23
        '
        Me.GridColumn23.Caption = StringLookup.a(1663661062)
        Me.GridColumn23.FieldName = StringLookup.a(1663661099)
        Me.GridColumn23.Name = StringLookup.a(1663661136)
        '
        'GridColumn24
        '
        Me.GridColumn24.Caption = StringLookup.a(1663661183)
        Me.GridColumn24.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn24.FieldName = StringLookup.a(1663661159)
        Me.GridColumn24.Name = StringLookup.a(1663661194)
        Me.GridColumn24.OptionsColumn.AllowEdit = False
        Me.GridColumn24.OptionsColumn.AllowFocus = False
        Me.GridColumn24.OptionsColumn.ReadOnly = True
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageChecked = LocalizedResources.GetBitmap07()
        Me.RepositoryItemCheckEdit3.Name = StringLookup.a(1663661227)
        '
        'GridColumn25
        '
        Me.GridColumn25.Caption = StringLookup.a(1663661255)
        Me.GridColumn25.FieldName = StringLookup.a(1663661290)
        Me.GridColumn25.Name = StringLookup.a(1663661342)
        Me.GridColumn25.OptionsColumn.ReadOnly = True
        '
        'GridColumn26
        '
        Me.GridColumn26.Caption = StringLookup.a(1663661372)
        Me.GridColumn26.DisplayFormat.FormatString = StringLookup.a(1663662678)
        Me.GridColumn26.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn26.FieldName = StringLookup.a(1663661358)
        Me.GridColumn26.Name = StringLookup.a(1663661393)
        Me.GridColumn26.OptionsColumn.ReadOnly = True
        Me.GridColumn26.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663661358), StringLookup.a(1663650861))})
        '
        'GridColumn27
        '
        Me.GridColumn27.Caption = StringLookup.a(1663639845)
        Me.GridColumn27.FieldName = StringLookup.a(1663661434)
        Me.GridColumn27.Name = StringLookup.a(1663639891)
        Me.GridColumn27.OptionsColumn.ReadOnly = True
        Me.GridColumn27.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn27.Visible = True
        Me.GridColumn27.VisibleIndex = 12
        Me.GridColumn27.Width = 74
        '
        'GridColumn28
        '
        Me.GridColumn28.Caption = StringLookup.a(1663639996)
        Me.GridColumn28.FieldName = StringLookup.a(1663639968)
        Me.GridColumn28.Name = StringLookup.a(1663640018)
        Me.GridColumn28.OptionsColumn.ReadOnly = True
        Me.GridColumn28.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn28.Visible = True
        Me.GridColumn28.VisibleIndex = 13
        Me.GridColumn28.Width = 40
        '
        'GridColumn29
        '
        Me.GridColumn29.Caption = StringLookup.a(1663661420)
        Me.GridColumn29.FieldName = StringLookup.a(1663639918)
        Me.GridColumn29.Name = StringLookup.a(1663661459)
        Me.GridColumn29.OptionsColumn.ReadOnly = True
        Me.GridColumn29.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Like
        Me.GridColumn29.Visible = True
        Me.GridColumn29.VisibleIndex = 14
        '
        'GridColumn30
        '
        Me.GridColumn30.Caption = StringLookup.a(1663661502)
        Me.GridColumn30.DisplayFormat.FormatString = StringLookup.a(1663662678)
        Me.GridColumn30.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn30.FieldName = StringLookup.a(1663661473)
        Me.GridColumn30.Name = StringLookup.a(1663661521)
        Me.GridColumn30.OptionsColumn.AllowEdit = False
        Me.GridColumn30.OptionsColumn.ReadOnly = True
        Me.GridColumn30.Visible = True
        Me.GridColumn30.VisibleIndex = 15
        '
        'RepositoryItemLookUpEdit2
        '
        Me.RepositoryItemLookUpEdit2.Name = StringLookup.a(1663661563)
        '
        'speYear
        '
        Me.speYear.EditValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.speYear.Location = New System.Drawing.Point(44, 7)
        Me.speYear.MenuManager = Me.RibbonControl
        Me.speYear.Name = StringLookup.a(1663661597)
        Me.speYear.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.speYear.Properties.DisplayFormat.FormatString = StringLookup.a(1663661582)
        Me.speYear.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.speYear.Properties.IsFloatValue = False
        Me.speYear.Properties.Mask.EditMask = StringLookup.a(1663661629)
        Me.speYear.Size = New System.Drawing.Size(100, 20)
        Me.speYear.TabIndex = 7
        '
        'btnLoad
        '
        Me.btnLoad.Location = New System.Drawing.Point(321, 6)
        Me.btnLoad.Name = StringLookup.a(1663644900)
        Me.btnLoad.Size = New System.Drawing.Size(75, 23)
        Me.btnLoad.TabIndex = 9
        Me.btnLoad.Text = "Mercantil"
        '
        'lblYear
        '
        Me.lblYear.Location = New System.Drawing.Point(12, 10)
        Me.lblYear.Name = StringLookup.a(1663653837)
        Me.lblYear.Size = New System.Drawing.Size(23, 13)
        Me.lblYear.TabIndex = 10
        Me.lblYear.Text = StringLookup.a(1663661623)
        '
        'lblMonth
        '
        Me.lblMonth.Location = New System.Drawing.Point(166, 10)
        Me.lblMonth.Name = StringLookup.a(1663661600)
        Me.lblMonth.Size = New System.Drawing.Size(23, 13)
        Me.lblMonth.TabIndex = 11
        Me.lblMonth.Text = StringLookup.a(1663661652)
        '
        'cboMonth
        '
        Me.cboMonth.Location = New System.Drawing.Point(195, 7)
        Me.cboMonth.MenuManager = Me.RibbonControl
        Me.cboMonth.Name = StringLookup.a(1663661633)
        Me.cboMonth.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboMonth.Properties.Items.AddRange(New Object() {StringLookup.a(1663644449), StringLookup.a(1663644509), StringLookup.a(1663644491), StringLookup.a(1663644487), StringLookup.a(1663644531), StringLookup.a(1663644524), StringLookup.a(1663644568), StringLookup.a(1663644564), StringLookup.a(1663644547), StringLookup.a(1663644594), StringLookup.a(1663644576), StringLookup.a(1663644624)})
        Me.cboMonth.Size = New System.Drawing.Size(100, 20)
        Me.cboMonth.TabIndex = 12
        '
        'RibbonLargeImageCollection
        '
        Me.RibbonLargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.RibbonLargeImageCollection.ImageStream = CType(resources.GetObject(StringLookup.a(1663646219)), DevExpress.Utils.ImageCollectionStreamer)
        Me.RibbonLargeImageCollection.Images.SetKeyName(0, StringLookup.a(1663657531))
        Me.RibbonLargeImageCollection.Images.SetKeyName(1, StringLookup.a(1663657512))
        Me.RibbonLargeImageCollection.Images.SetKeyName(2, StringLookup.a(1663657560))
        Me.RibbonLargeImageCollection.Images.SetKeyName(3, StringLookup.a(1663657546))
        Me.RibbonLargeImageCollection.Images.SetKeyName(4, StringLookup.a(1663661673))
        Me.RibbonLargeImageCollection.Images.SetKeyName(5, StringLookup.a(1663661707))
        Me.RibbonLargeImageCollection.Images.SetKeyName(6, StringLookup.a(1663661741))
        Me.RibbonLargeImageCollection.Images.SetKeyName(7, StringLookup.a(1663661775))
        Me.RibbonLargeImageCollection.Images.SetKeyName(8, StringLookup.a(1663661797))
        Me.RibbonLargeImageCollection.Images.SetKeyName(9, StringLookup.a(1663661832))
        Me.RibbonLargeImageCollection.Images.SetKeyName(10, StringLookup.a(1663661881))
        Me.RibbonLargeImageCollection.Images.SetKeyName(11, StringLookup.a(1663661915))
        Me.RibbonLargeImageCollection.Images.SetKeyName(12, StringLookup.a(1663661832))
        Me.RibbonLargeImageCollection.Images.SetKeyName(13, StringLookup.a(1663661899))
        Me.RibbonLargeImageCollection.Images.SetKeyName(14, StringLookup.a(1663661945))
        Me.RibbonLargeImageCollection.Images.SetKeyName(15, StringLookup.a(1663661932))
        Me.RibbonLargeImageCollection.Images.SetKeyName(16, StringLookup.a(1663661978))
        Me.RibbonLargeImageCollection.Images.SetKeyName(17, StringLookup.a(1663661960))
        Me.RibbonLargeImageCollection.Images.SetKeyName(18, StringLookup.a(1663662009))
        Me.RibbonLargeImageCollection.Images.SetKeyName(19, StringLookup.a(1663662007))
        Me.RibbonLargeImageCollection.Images.SetKeyName(20, StringLookup.a(1663662033))
        Me.RibbonLargeImageCollection.Images.SetKeyName(21, StringLookup.a(1663662074))
        Me.RibbonLargeImageCollection.Images.SetKeyName(22, StringLookup.a(1663660057))
        Me.RibbonLargeImageCollection.Images.SetKeyName(23, StringLookup.a(1663646294))
        Me.RibbonLargeImageCollection.Images.SetKeyName(24, StringLookup.a(1663657597))
        Me.RibbonLargeImageCollection.Images.SetKeyName(25, StringLookup.a(1663660089))
        Me.RibbonLargeImageCollection.Images.SetKeyName(26, StringLookup.a(1663660069))
        Me.RibbonLargeImageCollection.Images.SetKeyName(27, StringLookup.a(1663660102))
        Me.RibbonLargeImageCollection.Images.SetKeyName(28, StringLookup.a(1663660130))
        Me.RibbonLargeImageCollection.Images.SetKeyName(29, StringLookup.a(1663660165))
        Me.RibbonLargeImageCollection.Images.SetKeyName(30, StringLookup.a(1663660214))
        Me.RibbonLargeImageCollection.Images.SetKeyName(31, StringLookup.a(1663660242))
        Me.RibbonLargeImageCollection.Images.SetKeyName(32, StringLookup.a(1663660227))
        Me.RibbonLargeImageCollection.Images.SetKeyName(33, StringLookup.a(1663660278))
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnCaptureOption1)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnCaptureOption2)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnExportIFRS)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnExportIFRSBulk, True)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnAccountingControl)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnExportModifyPoliza)
        Me.RibbonPageGroup4.Name = StringLookup.a(1663647444)
        Me.RibbonPageGroup4.Text = "Captura"
        '
        'GridToolsPageCategory
        '
        Me.GridToolsPageCategory.Color = System.Drawing.Color.FromArgb(121, 199, 233)
        Me.GridToolsPageCategory.Name = StringLookup.a(1663659668)
        Me.GridToolsPageCategory.Text = StringLookup.a(1663660319)
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(474, 10)
        Me.lblInfo.Name = StringLookup.a(1663660342)
        Me.lblInfo.Size = New System.Drawing.Size(0, 13)
        Me.lblInfo.TabIndex = 13
        '
        'GridColumn31
        '
        Me.GridColumn31.Caption = StringLookup.a(1663660369)
        Me.GridColumn31.FieldName = StringLookup.a(1663660369)
        Me.GridColumn31.Name = StringLookup.a(1663660353)
        Me.GridColumn31.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663660369), StringLookup.a(1663650861))})
        Me.GridColumn31.Visible = True
        Me.GridColumn31.VisibleIndex = 16
        '
        'InvoiceListForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1127, 613)
        Me.Name = StringLookup.a(1663660395)
        Me.Text = "Tabla de control"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        Me.ClientPanel.PerformLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.splcPolicies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splcPolicies.ResumeLayout(False)
        CType(Me.xGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.vGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemLookUpEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemMemoEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemLookUpEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.speYear.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboMonth.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RibbonLargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
