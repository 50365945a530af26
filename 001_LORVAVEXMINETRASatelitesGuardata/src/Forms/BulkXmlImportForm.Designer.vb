Namespace Forms
Partial Class BulkXmlImportForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BulkXmlImportForm))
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
        RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        ImportXMLBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        DirectoryBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        SearchBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        PreviewBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        ExcelBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        SplashScreenManager2 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(Global.LORVAVEX.MINETRA.WinForms.GeneralWaitForm), True, True)
        LargeImageCollection = New DevExpress.Utils.ImageCollection(components)
        LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        ChkEValidaEstatusSAT = New DevExpress.XtraEditors.CheckEdit()
        GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        ProdTrabajadorCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        ProdProveedorCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        ProductoCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        TrabajadorCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        ProveedorCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        ClienteCheckEdit = New DevExpress.XtraEditors.CheckEdit()
        SucursalLookUpEdit = New DevExpress.XtraEditors.LookUpEdit()
        ImportProcesedPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        ImportXmlPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        ValidatedFilesGridControl = New DevExpress.XtraGrid.GridControl()
        ValidateFiles1GridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        FileNameGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        GridColumnIsValid = New DevExpress.XtraGrid.Columns.GridColumn()
        IsValidRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        GridColumnResult = New DevExpress.XtraGrid.Columns.GridColumn()
        ResultMessageRepositoryItemMemoEdit = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        InvoiceDateGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        EmisorRFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        ReceptorRFCGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        SerieGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        FolioGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        TotalAmountGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        SubTotalGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        NumEmpleadoGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        IvaGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        RetencionesGridColumn = New DevExpress.XtraGrid.Columns.GridColumn()
        RepositoryItemHyperLinkEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        CFDStructRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        OriginalStringRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        CertificateRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        FoliosRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        DigitalSealRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        BasicContentRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        ImportedRepositoryItemCheckEdit = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        ImportErrorPathButtonEdit = New DevExpress.XtraEditors.ButtonEdit()
        ImportXMLRecibidasEdit = New DevExpress.XtraEditors.ButtonEdit()
        ImportXMLRecibosEdit = New DevExpress.XtraEditors.ButtonEdit()
        FiniTextEdit = New DevExpress.XtraEditors.DateEdit()
        FfinTextEdit = New DevExpress.XtraEditors.DateEdit()
        LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        SucursalLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem8 = New DevExpress.XtraLayout.LayoutControlItem()
        LayoutControlItem9 = New DevExpress.XtraLayout.LayoutControlItem()
        EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        LayoutControlItem11 = New DevExpress.XtraLayout.LayoutControlItem()
        EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        FolderBrowserDialog1 = New FolderBrowserDialog()
        CType(RibbonControl, ComponentModel.ISupportInitialize).BeginInit()
        CType(ClientPanel, ComponentModel.ISupportInitialize).BeginInit()
        ClientPanel.SuspendLayout()
        CType(GeneralSmallImageCollection, ComponentModel.ISupportInitialize).BeginInit()
        CType(RepositoryItemProgressBar1, ComponentModel.ISupportInitialize).BeginInit()
        CType(LargeImageCollection, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControl1, ComponentModel.ISupportInitialize).BeginInit()
        LayoutControl1.SuspendLayout()
        CType(ChkEValidaEstatusSAT.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).BeginInit()
        GroupControl1.SuspendLayout()
        CType(ProdTrabajadorCheckEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProdProveedorCheckEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProductoCheckEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(TrabajadorCheckEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ProveedorCheckEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ClienteCheckEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(SucursalLookUpEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportProcesedPathButtonEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportXmlPathButtonEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ValidatedFilesGridControl, ComponentModel.ISupportInitialize).BeginInit()
        CType(ValidateFiles1GridView, ComponentModel.ISupportInitialize).BeginInit()
        CType(IsValidRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(ResultMessageRepositoryItemMemoEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(RepositoryItemHyperLinkEdit2, ComponentModel.ISupportInitialize).BeginInit()
        CType(CFDStructRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(OriginalStringRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(CertificateRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(FoliosRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(DigitalSealRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(BasicContentRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportedRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).BeginInit()
        CType(RepositoryItemTextEdit1, ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportErrorPathButtonEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportXMLRecibidasEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(ImportXMLRecibosEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(FiniTextEdit.Properties.CalendarTimeProperties, ComponentModel.ISupportInitialize).BeginInit()
        CType(FiniTextEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(FfinTextEdit.Properties.CalendarTimeProperties, ComponentModel.ISupportInitialize).BeginInit()
        CType(FfinTextEdit.Properties, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlGroup1, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem1, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem2, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem3, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem4, ComponentModel.ISupportInitialize).BeginInit()
        CType(SucursalLayoutControlItem, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem5, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem6, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem7, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem8, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem9, ComponentModel.ISupportInitialize).BeginInit()
        CType(EmptySpaceItem1, ComponentModel.ISupportInitialize).BeginInit()
        CType(EmptySpaceItem2, ComponentModel.ISupportInitialize).BeginInit()
        CType(LayoutControlItem11, ComponentModel.ISupportInitialize).BeginInit()
        CType(EmptySpaceItem3, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' RibbonControl
        ' 
        RibbonControl.ExpandCollapseItem.Id = 0
        RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {ImportXMLBarButtonItem, SearchBarButtonItem, PreviewBarButtonItem, ExcelBarButtonItem, DirectoryBarButtonItem})
        RibbonControl.LargeImages = LargeImageCollection
        RibbonControl.MaxItemId = 14
        RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {RibbonPage1})
        RibbonControl.Size = New Size(780, 130)
        RibbonControl.Toolbar.ShowCustomizeItem = False
        ' 
        ' ClientPanel
        ' 
        ClientPanel.Controls.Add(LayoutControl1)
        ClientPanel.Location = New Point(0, 130)
        ClientPanel.Size = New Size(780, 557)
        ' 
        ' GeneralSmallImageCollection
        ' 
        GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        ' 
        ' RibbonPage1
        ' 
        RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {RibbonPageGroup2, RibbonPageGroup3})
        RibbonPage1.Name = "RibbonPage1"
        RibbonPage1.Text = "Importación de comprobantes"
        ' 
        ' RibbonPageGroup2
        ' 
        RibbonPageGroup2.ItemLinks.Add(ImportXMLBarButtonItem)
        RibbonPageGroup2.ItemLinks.Add(DirectoryBarButtonItem)
        RibbonPageGroup2.Name = "RibbonPageGroup2"
        RibbonPageGroup2.Text = "Herramientas"
        ' 
        ' ImportXMLBarButtonItem
        ' 
        ImportXMLBarButtonItem.Caption = "Importar xml"
        ImportXMLBarButtonItem.Id = 8
        ImportXMLBarButtonItem.ImageOptions.LargeImageIndex = 3
        ImportXMLBarButtonItem.Name = "ImportXMLBarButtonItem"
        ' 
        ' DirectoryBarButtonItem
        ' 
        DirectoryBarButtonItem.Caption = "Directorio"
        DirectoryBarButtonItem.Id = 13
        DirectoryBarButtonItem.ImageOptions.LargeImageIndex = 5
        DirectoryBarButtonItem.Name = "DirectoryBarButtonItem"
        ' 
        ' RibbonPageGroup3
        ' 
        RibbonPageGroup3.ItemLinks.Add(SearchBarButtonItem)
        RibbonPageGroup3.ItemLinks.Add(PreviewBarButtonItem)
        RibbonPageGroup3.ItemLinks.Add(ExcelBarButtonItem)
        RibbonPageGroup3.Name = "RibbonPageGroup3"
        RibbonPageGroup3.Text = "Herramientas"
        ' 
        ' SearchBarButtonItem
        ' 
        SearchBarButtonItem.Caption = "Buscar"
        SearchBarButtonItem.Id = 10
        SearchBarButtonItem.ImageOptions.LargeImageIndex = 2
        SearchBarButtonItem.Name = "SearchBarButtonItem"
        ' 
        ' PreviewBarButtonItem
        ' 
        PreviewBarButtonItem.Caption = "VistaPrevia"
        PreviewBarButtonItem.Id = 11
        PreviewBarButtonItem.ImageOptions.LargeImageIndex = 1
        PreviewBarButtonItem.Name = "PreviewBarButtonItem"
        ' 
        ' ExcelBarButtonItem
        ' 
        ExcelBarButtonItem.Caption = "Exportar a Excel"
        ExcelBarButtonItem.Id = 12
        ExcelBarButtonItem.ImageOptions.LargeImageIndex = 0
        ExcelBarButtonItem.Name = "ExcelBarButtonItem"
        ' 
        ' LargeImageCollection
        ' 
        LargeImageCollection.ImageSize = New Size(32, 32)
        LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        LargeImageCollection.Images.SetKeyName(0, "Excel.png")
        LargeImageCollection.Images.SetKeyName(1, "Printer.png")
        LargeImageCollection.Images.SetKeyName(2, "Search.png")
        LargeImageCollection.Images.SetKeyName(3, "1412369181_document_xml.png")
        LargeImageCollection.Images.SetKeyName(4, "1412628586_Windows_Media_Player_9.png")
        LargeImageCollection.Images.SetKeyName(5, "Folder.png")
        ' 
        ' LayoutControl1
        ' 
        LayoutControl1.Controls.Add(ChkEValidaEstatusSAT)
        LayoutControl1.Controls.Add(GroupControl1)
        LayoutControl1.Controls.Add(SucursalLookUpEdit)
        LayoutControl1.Controls.Add(ImportProcesedPathButtonEdit)
        LayoutControl1.Controls.Add(ImportXmlPathButtonEdit)
        LayoutControl1.Controls.Add(ValidatedFilesGridControl)
        LayoutControl1.Controls.Add(ImportErrorPathButtonEdit)
        LayoutControl1.Controls.Add(ImportXMLRecibidasEdit)
        LayoutControl1.Controls.Add(ImportXMLRecibosEdit)
        LayoutControl1.Controls.Add(FiniTextEdit)
        LayoutControl1.Controls.Add(FfinTextEdit)
        LayoutControl1.Dock = DockStyle.Fill
        LayoutControl1.Location = New Point(0, 0)
        LayoutControl1.Name = "LayoutControl1"
        LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New Rectangle(846, 290, 250, 350)
        LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        LayoutControl1.Root = LayoutControlGroup1
        LayoutControl1.Size = New Size(780, 557)
        LayoutControl1.TabIndex = 0
        LayoutControl1.Text = "LayoutControl1"
        ' 
        ' ChkEValidaEstatusSAT
        ' 
        ChkEValidaEstatusSAT.Location = New Point(12, 156)
        ChkEValidaEstatusSAT.MenuManager = RibbonControl
        ChkEValidaEstatusSAT.Name = "ChkEValidaEstatusSAT"
        ChkEValidaEstatusSAT.Properties.Caption = "Valida Estatus en SAT"
        ChkEValidaEstatusSAT.Size = New Size(186, 19)
        ChkEValidaEstatusSAT.StyleController = LayoutControl1
        ToolTipTitleItem1.Text = "Valida en SAT"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Indica si el estatus del comprobante que se importará debe tomar el estatus del comprobante en el SAT"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "NorteSoft"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        ChkEValidaEstatusSAT.SuperTip = SuperToolTip1
        ChkEValidaEstatusSAT.TabIndex = 23
        ' 
        ' GroupControl1
        ' 
        GroupControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        GroupControl1.Controls.Add(ProdTrabajadorCheckEdit)
        GroupControl1.Controls.Add(ProdProveedorCheckEdit)
        GroupControl1.Controls.Add(ProductoCheckEdit)
        GroupControl1.Controls.Add(TrabajadorCheckEdit)
        GroupControl1.Controls.Add(ProveedorCheckEdit)
        GroupControl1.Controls.Add(ClienteCheckEdit)
        GroupControl1.Location = New Point(12, 179)
        GroupControl1.Name = "GroupControl1"
        GroupControl1.Size = New Size(756, 22)
        GroupControl1.TabIndex = 21
        GroupControl1.Text = "Importación Automática de:"
        ' 
        ' ProdTrabajadorCheckEdit
        ' 
        ProdTrabajadorCheckEdit.Anchor = AnchorStyles.Top
        ProdTrabajadorCheckEdit.Location = New Point(608, 22)
        ProdTrabajadorCheckEdit.MenuManager = RibbonControl
        ProdTrabajadorCheckEdit.Name = "ProdTrabajadorCheckEdit"
        ProdTrabajadorCheckEdit.Properties.Caption = "Productos Trabajador"
        ProdTrabajadorCheckEdit.Size = New Size(131, 19)
        ProdTrabajadorCheckEdit.TabIndex = 17
        ' 
        ' ProdProveedorCheckEdit
        ' 
        ProdProveedorCheckEdit.Anchor = AnchorStyles.Top
        ProdProveedorCheckEdit.Location = New Point(456, 22)
        ProdProveedorCheckEdit.MenuManager = RibbonControl
        ProdProveedorCheckEdit.Name = "ProdProveedorCheckEdit"
        ProdProveedorCheckEdit.Properties.Caption = "Productos Proveedor"
        ProdProveedorCheckEdit.Size = New Size(129, 19)
        ProdProveedorCheckEdit.TabIndex = 16
        ' 
        ' ProductoCheckEdit
        ' 
        ProductoCheckEdit.Anchor = AnchorStyles.Top
        ProductoCheckEdit.Location = New Point(349, 22)
        ProductoCheckEdit.MenuManager = RibbonControl
        ProductoCheckEdit.Name = "ProductoCheckEdit"
        ProductoCheckEdit.Properties.Caption = "Productos"
        ProductoCheckEdit.Size = New Size(75, 19)
        ProductoCheckEdit.TabIndex = 15
        ' 
        ' TrabajadorCheckEdit
        ' 
        TrabajadorCheckEdit.Anchor = AnchorStyles.Top
        TrabajadorCheckEdit.Location = New Point(238, 22)
        TrabajadorCheckEdit.MenuManager = RibbonControl
        TrabajadorCheckEdit.Name = "TrabajadorCheckEdit"
        TrabajadorCheckEdit.Properties.Caption = "Trabajadores"
        TrabajadorCheckEdit.Size = New Size(75, 19)
        TrabajadorCheckEdit.TabIndex = 14
        ' 
        ' ProveedorCheckEdit
        ' 
        ProveedorCheckEdit.Anchor = AnchorStyles.Top
        ProveedorCheckEdit.Location = New Point(117, 22)
        ProveedorCheckEdit.MenuManager = RibbonControl
        ProveedorCheckEdit.Name = "ProveedorCheckEdit"
        ProveedorCheckEdit.Properties.Caption = "Proveedores"
        ProveedorCheckEdit.Size = New Size(89, 19)
        ProveedorCheckEdit.TabIndex = 13
        ' 
        ' ClienteCheckEdit
        ' 
        ClienteCheckEdit.Anchor = AnchorStyles.Top
        ClienteCheckEdit.Location = New Point(17, 22)
        ClienteCheckEdit.MenuManager = RibbonControl
        ClienteCheckEdit.Name = "ClienteCheckEdit"
        ClienteCheckEdit.Properties.Caption = "Clientes"
        ClienteCheckEdit.Size = New Size(75, 19)
        ClienteCheckEdit.TabIndex = 12
        ' 
        ' SucursalLookUpEdit
        ' 
        SucursalLookUpEdit.Location = New Point(194, 36)
        SucursalLookUpEdit.MenuManager = RibbonControl
        SucursalLookUpEdit.Name = "SucursalLookUpEdit"
        SucursalLookUpEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        SucursalLookUpEdit.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("Nombre", "Nombre")})
        SucursalLookUpEdit.Properties.NullText = "[Seleccione un elemento]"
        SucursalLookUpEdit.Size = New Size(574, 20)
        SucursalLookUpEdit.StyleController = LayoutControl1
        SucursalLookUpEdit.TabIndex = 6
        ' 
        ' ImportProcesedPathButtonEdit
        ' 
        ImportProcesedPathButtonEdit.Location = New Point(194, 132)
        ImportProcesedPathButtonEdit.MenuManager = RibbonControl
        ImportProcesedPathButtonEdit.Name = "ImportProcesedPathButtonEdit"
        ImportProcesedPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        ImportProcesedPathButtonEdit.Size = New Size(194, 20)
        ImportProcesedPathButtonEdit.StyleController = LayoutControl1
        ToolTipTitleItem3.Text = "Directorio de Procesado"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Directorio donde se dejarán los XML que se hayan importado satisfactoriamente al " &
    "sistema."
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "NorteSoft"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        ImportProcesedPathButtonEdit.SuperTip = SuperToolTip2
        ImportProcesedPathButtonEdit.TabIndex = 15
        ' 
        ' ImportXmlPathButtonEdit
        ' 
        ImportXmlPathButtonEdit.Location = New Point(194, 60)
        ImportXmlPathButtonEdit.MenuManager = RibbonControl
        ImportXmlPathButtonEdit.Name = "ImportXmlPathButtonEdit"
        ImportXmlPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        ImportXmlPathButtonEdit.Size = New Size(574, 20)
        ImportXmlPathButtonEdit.StyleController = LayoutControl1
        ToolTipTitleItem5.Text = "Directorio de importación"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Directorio donde se leeran los xml que se desean importar."
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "NorteSoft"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        ImportXmlPathButtonEdit.SuperTip = SuperToolTip3
        ImportXmlPathButtonEdit.TabIndex = 14
        ' 
        ' ValidatedFilesGridControl
        ' 
        ValidatedFilesGridControl.AllowDrop = True
        ValidatedFilesGridControl.Location = New Point(12, 215)
        ValidatedFilesGridControl.MainView = ValidateFiles1GridView
        ValidatedFilesGridControl.Name = "ValidatedFilesGridControl"
        ValidatedFilesGridControl.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {RepositoryItemHyperLinkEdit2, CFDStructRepositoryItemCheckEdit, OriginalStringRepositoryItemCheckEdit, CertificateRepositoryItemCheckEdit, FoliosRepositoryItemCheckEdit, DigitalSealRepositoryItemCheckEdit, BasicContentRepositoryItemCheckEdit, IsValidRepositoryItemCheckEdit, ImportedRepositoryItemCheckEdit, ResultMessageRepositoryItemMemoEdit, RepositoryItemTextEdit1})
        ValidatedFilesGridControl.Size = New Size(756, 330)
        ValidatedFilesGridControl.TabIndex = 13
        ValidatedFilesGridControl.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {ValidateFiles1GridView})
        ' 
        ' ValidateFiles1GridView
        ' 
        ValidateFiles1GridView.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {FileNameGridColumn, GridColumnIsValid, GridColumnResult, InvoiceDateGridColumn, EmisorRFCGridColumn, ReceptorRFCGridColumn, SerieGridColumn, FolioGridColumn, TotalAmountGridColumn, SubTotalGridColumn, NumEmpleadoGridColumn, GridColumn1, IvaGridColumn, RetencionesGridColumn})
        ValidateFiles1GridView.GridControl = ValidatedFilesGridControl
        ValidateFiles1GridView.Name = "ValidateFiles1GridView"
        ValidateFiles1GridView.OptionsBehavior.Editable = False
        ValidateFiles1GridView.OptionsBehavior.ReadOnly = True
        ValidateFiles1GridView.OptionsView.ShowFooter = True
        ValidateFiles1GridView.OptionsView.ShowPreview = True
        ValidateFiles1GridView.PreviewFieldName = "ResultMessage"
        ' 
        ' FileNameGridColumn
        ' 
        FileNameGridColumn.Caption = "Archivo"
        FileNameGridColumn.FieldName = "FileName"
        FileNameGridColumn.Name = "FileNameGridColumn"
        FileNameGridColumn.OptionsColumn.ReadOnly = True
        FileNameGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "FileName", "{0} Archivos")})
        FileNameGridColumn.Visible = True
        FileNameGridColumn.VisibleIndex = 0
        FileNameGridColumn.Width = 90
        ' 
        ' GridColumnIsValid
        ' 
        GridColumnIsValid.Caption = "Estatus"
        GridColumnIsValid.ColumnEdit = IsValidRepositoryItemCheckEdit
        GridColumnIsValid.FieldName = "IsValid"
        GridColumnIsValid.MaxWidth = 60
        GridColumnIsValid.MinWidth = 60
        GridColumnIsValid.Name = "GridColumnIsValid"
        GridColumnIsValid.OptionsColumn.ReadOnly = True
        GridColumnIsValid.UnboundType = DevExpress.Data.UnboundColumnType.Boolean
        GridColumnIsValid.Width = 60
        ' 
        ' IsValidRepositoryItemCheckEdit
        ' 
        IsValidRepositoryItemCheckEdit.AutoHeight = False
        IsValidRepositoryItemCheckEdit.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        IsValidRepositoryItemCheckEdit.DisplayValueChecked = "1"
        IsValidRepositoryItemCheckEdit.DisplayValueUnchecked = "0"
        IsValidRepositoryItemCheckEdit.Name = "IsValidRepositoryItemCheckEdit"
        ' 
        ' GridColumnResult
        ' 
        GridColumnResult.Caption = "Mensaje"
        GridColumnResult.ColumnEdit = ResultMessageRepositoryItemMemoEdit
        GridColumnResult.FieldName = "ResultMessage"
        GridColumnResult.Name = "GridColumnResult"
        GridColumnResult.OptionsColumn.ReadOnly = True
        GridColumnResult.Visible = True
        GridColumnResult.VisibleIndex = 11
        GridColumnResult.Width = 110
        ' 
        ' ResultMessageRepositoryItemMemoEdit
        ' 
        ResultMessageRepositoryItemMemoEdit.Name = "ResultMessageRepositoryItemMemoEdit"
        ' 
        ' InvoiceDateGridColumn
        ' 
        InvoiceDateGridColumn.Caption = "Fecha de Pago"
        InvoiceDateGridColumn.FieldName = "FechaTimbrado"
        InvoiceDateGridColumn.Name = "InvoiceDateGridColumn"
        InvoiceDateGridColumn.OptionsColumn.ReadOnly = True
        InvoiceDateGridColumn.Visible = True
        InvoiceDateGridColumn.VisibleIndex = 2
        InvoiceDateGridColumn.Width = 68
        ' 
        ' EmisorRFCGridColumn
        ' 
        EmisorRFCGridColumn.Caption = "Emisor RFC"
        EmisorRFCGridColumn.FieldName = "RFCEmisor"
        EmisorRFCGridColumn.Name = "EmisorRFCGridColumn"
        EmisorRFCGridColumn.OptionsColumn.ReadOnly = True
        EmisorRFCGridColumn.Visible = True
        EmisorRFCGridColumn.VisibleIndex = 3
        EmisorRFCGridColumn.Width = 68
        ' 
        ' ReceptorRFCGridColumn
        ' 
        ReceptorRFCGridColumn.Caption = "Receptor RFC"
        ReceptorRFCGridColumn.FieldName = "RFCReceptor"
        ReceptorRFCGridColumn.Name = "ReceptorRFCGridColumn"
        ReceptorRFCGridColumn.OptionsColumn.ReadOnly = True
        ReceptorRFCGridColumn.Visible = True
        ReceptorRFCGridColumn.VisibleIndex = 4
        ReceptorRFCGridColumn.Width = 94
        ' 
        ' SerieGridColumn
        ' 
        SerieGridColumn.Caption = "Serie"
        SerieGridColumn.FieldName = "Serie"
        SerieGridColumn.Name = "SerieGridColumn"
        SerieGridColumn.OptionsColumn.ReadOnly = True
        SerieGridColumn.Visible = True
        SerieGridColumn.VisibleIndex = 5
        SerieGridColumn.Width = 63
        ' 
        ' FolioGridColumn
        ' 
        FolioGridColumn.Caption = "Folio"
        FolioGridColumn.FieldName = "Folio"
        FolioGridColumn.Name = "FolioGridColumn"
        FolioGridColumn.OptionsColumn.ReadOnly = True
        FolioGridColumn.Visible = True
        FolioGridColumn.VisibleIndex = 6
        FolioGridColumn.Width = 63
        ' 
        ' TotalAmountGridColumn
        ' 
        TotalAmountGridColumn.Caption = "Total"
        TotalAmountGridColumn.DisplayFormat.FormatString = "C"
        TotalAmountGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        TotalAmountGridColumn.FieldName = "Total"
        TotalAmountGridColumn.Name = "TotalAmountGridColumn"
        TotalAmountGridColumn.OptionsColumn.ReadOnly = True
        TotalAmountGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:C}")})
        TotalAmountGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Decimal
        TotalAmountGridColumn.Visible = True
        TotalAmountGridColumn.VisibleIndex = 10
        TotalAmountGridColumn.Width = 63
        ' 
        ' SubTotalGridColumn
        ' 
        SubTotalGridColumn.Caption = "Subtotal"
        SubTotalGridColumn.DisplayFormat.FormatString = "C"
        SubTotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        SubTotalGridColumn.FieldName = "Subtotal"
        SubTotalGridColumn.Name = "SubTotalGridColumn"
        SubTotalGridColumn.OptionsColumn.ReadOnly = True
        SubTotalGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", "{0:c2}")})
        SubTotalGridColumn.Visible = True
        SubTotalGridColumn.VisibleIndex = 9
        SubTotalGridColumn.Width = 63
        ' 
        ' NumEmpleadoGridColumn
        ' 
        NumEmpleadoGridColumn.Caption = "Origen"
        NumEmpleadoGridColumn.FieldName = "Origen"
        NumEmpleadoGridColumn.Name = "NumEmpleadoGridColumn"
        NumEmpleadoGridColumn.OptionsColumn.ReadOnly = True
        NumEmpleadoGridColumn.Visible = True
        NumEmpleadoGridColumn.VisibleIndex = 1
        NumEmpleadoGridColumn.Width = 68
        ' 
        ' GridColumn1
        ' 
        GridColumn1.Caption = "FullFileName"
        GridColumn1.FieldName = "FullFileName"
        GridColumn1.Name = "GridColumn1"
        ' 
        ' IvaGridColumn
        ' 
        IvaGridColumn.Caption = "IVA"
        IvaGridColumn.DisplayFormat.FormatString = "C"
        IvaGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        IvaGridColumn.FieldName = "Iva"
        IvaGridColumn.Name = "IvaGridColumn"
        IvaGridColumn.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", "{0:c2}")})
        IvaGridColumn.Visible = True
        IvaGridColumn.VisibleIndex = 7
        ' 
        ' RetencionesGridColumn
        ' 
        RetencionesGridColumn.Caption = "Retencion"
        RetencionesGridColumn.FieldName = "Retencion"
        RetencionesGridColumn.Name = "RetencionesGridColumn"
        RetencionesGridColumn.Visible = True
        RetencionesGridColumn.VisibleIndex = 8
        ' 
        ' RepositoryItemHyperLinkEdit2
        ' 
        RepositoryItemHyperLinkEdit2.AutoHeight = False
        RepositoryItemHyperLinkEdit2.Name = "RepositoryItemHyperLinkEdit2"
        RepositoryItemHyperLinkEdit2.SingleClick = True
        ' 
        ' CFDStructRepositoryItemCheckEdit
        ' 
        CFDStructRepositoryItemCheckEdit.AutoHeight = False
        CFDStructRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        CFDStructRepositoryItemCheckEdit.Name = "CFDStructRepositoryItemCheckEdit"
        ' 
        ' OriginalStringRepositoryItemCheckEdit
        ' 
        OriginalStringRepositoryItemCheckEdit.AutoHeight = False
        OriginalStringRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        OriginalStringRepositoryItemCheckEdit.Name = "OriginalStringRepositoryItemCheckEdit"
        ' 
        ' CertificateRepositoryItemCheckEdit
        ' 
        CertificateRepositoryItemCheckEdit.AutoHeight = False
        CertificateRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        CertificateRepositoryItemCheckEdit.Name = "CertificateRepositoryItemCheckEdit"
        ' 
        ' FoliosRepositoryItemCheckEdit
        ' 
        FoliosRepositoryItemCheckEdit.AutoHeight = False
        FoliosRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        FoliosRepositoryItemCheckEdit.Name = "FoliosRepositoryItemCheckEdit"
        ' 
        ' DigitalSealRepositoryItemCheckEdit
        ' 
        DigitalSealRepositoryItemCheckEdit.AutoHeight = False
        DigitalSealRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        DigitalSealRepositoryItemCheckEdit.Name = "DigitalSealRepositoryItemCheckEdit"
        ' 
        ' BasicContentRepositoryItemCheckEdit
        ' 
        BasicContentRepositoryItemCheckEdit.AutoHeight = False
        BasicContentRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        BasicContentRepositoryItemCheckEdit.Name = "BasicContentRepositoryItemCheckEdit"
        ' 
        ' ImportedRepositoryItemCheckEdit
        ' 
        ImportedRepositoryItemCheckEdit.AutoHeight = False
        ImportedRepositoryItemCheckEdit.CheckStyle = CType(16, DevExpress.XtraEditors.Controls.CheckStyles)
        ImportedRepositoryItemCheckEdit.Name = "ImportedRepositoryItemCheckEdit"
        ' 
        ' RepositoryItemTextEdit1
        ' 
        RepositoryItemTextEdit1.AutoHeight = False
        RepositoryItemTextEdit1.DisplayFormat.FormatString = "{0:c2}"
        RepositoryItemTextEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        ' 
        ' ImportErrorPathButtonEdit
        ' 
        ImportErrorPathButtonEdit.Location = New Point(574, 132)
        ImportErrorPathButtonEdit.MenuManager = RibbonControl
        ImportErrorPathButtonEdit.Name = "ImportErrorPathButtonEdit"
        ImportErrorPathButtonEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        ImportErrorPathButtonEdit.Size = New Size(194, 20)
        ImportErrorPathButtonEdit.StyleController = LayoutControl1
        ToolTipTitleItem7.Text = "Directorio de Errores"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "Directorio donde se almacenan los XML que marcaron algún error al intentar realiz" &
    "ar la importación."
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "NorteSoft"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        ImportErrorPathButtonEdit.SuperTip = SuperToolTip4
        ImportErrorPathButtonEdit.TabIndex = 16
        ' 
        ' ImportXMLRecibidasEdit
        ' 
        ImportXMLRecibidasEdit.Location = New Point(194, 84)
        ImportXMLRecibidasEdit.MenuManager = RibbonControl
        ImportXMLRecibidasEdit.Name = "ImportXMLRecibidasEdit"
        ImportXMLRecibidasEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        ImportXMLRecibidasEdit.Size = New Size(574, 20)
        ImportXMLRecibidasEdit.StyleController = LayoutControl1
        ToolTipTitleItem9.Text = "Directorio de importación"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "Directorio donde se leeran los xml que se desean importar."
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "NorteSoft"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        ImportXMLRecibidasEdit.SuperTip = SuperToolTip5
        ImportXMLRecibidasEdit.TabIndex = 17
        ' 
        ' ImportXMLRecibosEdit
        ' 
        ImportXMLRecibosEdit.Location = New Point(194, 108)
        ImportXMLRecibosEdit.MenuManager = RibbonControl
        ImportXMLRecibosEdit.Name = "ImportXMLRecibosEdit"
        ImportXMLRecibosEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        ImportXMLRecibosEdit.Size = New Size(574, 20)
        ImportXMLRecibosEdit.StyleController = LayoutControl1
        ToolTipTitleItem11.Text = "Directorio de importación"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Directorio donde se leeran los xml que se desean importar."
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "NorteSoft"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        ImportXMLRecibosEdit.SuperTip = SuperToolTip6
        ImportXMLRecibosEdit.TabIndex = 18
        ' 
        ' FiniTextEdit
        ' 
        FiniTextEdit.EditValue = Nothing
        FiniTextEdit.Location = New Point(194, 12)
        FiniTextEdit.MenuManager = RibbonControl
        FiniTextEdit.Name = "FiniTextEdit"
        FiniTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        FiniTextEdit.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        FiniTextEdit.Properties.Mask.EditMask = ""
        FiniTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        FiniTextEdit.Size = New Size(194, 20)
        FiniTextEdit.StyleController = LayoutControl1
        ToolTipTitleItem13.Text = "Fecha Inicio"
        ToolTipItem7.LeftIndent = 6
        ToolTipItem7.Text = "Fecha mínima de creación del archivo (de Windows) para considerar en la importaci" &
    "ón"
        ToolTipTitleItem14.LeftIndent = 6
        ToolTipTitleItem14.Text = "NorteSoft"
        SuperToolTip7.Items.Add(ToolTipTitleItem13)
        SuperToolTip7.Items.Add(ToolTipItem7)
        SuperToolTip7.Items.Add(ToolTipTitleItem14)
        FiniTextEdit.SuperTip = SuperToolTip7
        FiniTextEdit.TabIndex = 19
        ' 
        ' FfinTextEdit
        ' 
        FfinTextEdit.EditValue = Nothing
        FfinTextEdit.Location = New Point(574, 12)
        FfinTextEdit.MenuManager = RibbonControl
        FfinTextEdit.Name = "FfinTextEdit"
        FfinTextEdit.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        FfinTextEdit.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        FfinTextEdit.Properties.Mask.EditMask = ""
        FfinTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        FfinTextEdit.Size = New Size(194, 20)
        FfinTextEdit.StyleController = LayoutControl1
        ToolTipTitleItem15.Text = "Fecha Fin"
        ToolTipItem8.LeftIndent = 6
        ToolTipItem8.Text = "Fecha máxima de creación del archivo (de Windows) para considerar en la importació" &
    "n"
        ToolTipTitleItem16.LeftIndent = 6
        ToolTipTitleItem16.Text = "NorteSoft"
        SuperToolTip8.Items.Add(ToolTipTitleItem15)
        SuperToolTip8.Items.Add(ToolTipItem8)
        SuperToolTip8.Items.Add(ToolTipTitleItem16)
        FfinTextEdit.SuperTip = SuperToolTip8
        FfinTextEdit.TabIndex = 20
        ' 
        ' LayoutControlGroup1
        ' 
        LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True
        LayoutControlGroup1.GroupBordersVisible = False
        LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {LayoutControlItem1, LayoutControlItem2, LayoutControlItem3, LayoutControlItem4, SucursalLayoutControlItem, LayoutControlItem5, LayoutControlItem6, LayoutControlItem7, LayoutControlItem8, LayoutControlItem9, EmptySpaceItem1, EmptySpaceItem2, LayoutControlItem11, EmptySpaceItem3})
        LayoutControlGroup1.Name = "Root"
        LayoutControlGroup1.Size = New Size(780, 557)
        LayoutControlGroup1.TextVisible = False
        ' 
        ' LayoutControlItem1
        ' 
        LayoutControlItem1.Control = ValidatedFilesGridControl
        LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        LayoutControlItem1.Location = New Point(0, 203)
        LayoutControlItem1.Name = "LayoutControlItem1"
        LayoutControlItem1.Size = New Size(760, 334)
        LayoutControlItem1.TextSize = New Size(0, 0)
        LayoutControlItem1.TextVisible = False
        ' 
        ' LayoutControlItem2
        ' 
        LayoutControlItem2.Control = ImportXmlPathButtonEdit
        LayoutControlItem2.CustomizationFormText = "Directorio de importación:"
        LayoutControlItem2.Location = New Point(0, 48)
        LayoutControlItem2.Name = "LayoutControlItem2"
        LayoutControlItem2.Size = New Size(760, 24)
        LayoutControlItem2.Text = "Directorio de importación (Emitidas):"
        LayoutControlItem2.TextSize = New Size(179, 13)
        ' 
        ' LayoutControlItem3
        ' 
        LayoutControlItem3.Control = ImportProcesedPathButtonEdit
        LayoutControlItem3.CustomizationFormText = "Directorio de Procesado:"
        LayoutControlItem3.Location = New Point(0, 120)
        LayoutControlItem3.Name = "LayoutControlItem3"
        LayoutControlItem3.Size = New Size(380, 24)
        LayoutControlItem3.Text = "Directorio de Procesado:"
        LayoutControlItem3.TextSize = New Size(179, 13)
        ' 
        ' LayoutControlItem4
        ' 
        LayoutControlItem4.Control = ImportErrorPathButtonEdit
        LayoutControlItem4.CustomizationFormText = "Directorio de Errores:"
        LayoutControlItem4.Location = New Point(380, 120)
        LayoutControlItem4.Name = "LayoutControlItem4"
        LayoutControlItem4.Size = New Size(380, 24)
        LayoutControlItem4.Text = "Directorio de Errores:"
        LayoutControlItem4.TextSize = New Size(179, 13)
        ' 
        ' SucursalLayoutControlItem
        ' 
        SucursalLayoutControlItem.AppearanceItemCaption.Font = New Font("Tahoma", 8.25F, FontStyle.Bold)
        SucursalLayoutControlItem.AppearanceItemCaption.ForeColor = Color.Red
        SucursalLayoutControlItem.AppearanceItemCaption.Options.UseFont = True
        SucursalLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = True
        SucursalLayoutControlItem.Control = SucursalLookUpEdit
        SucursalLayoutControlItem.CustomizationFormText = "Sucursal:"
        SucursalLayoutControlItem.Location = New Point(0, 24)
        SucursalLayoutControlItem.Name = "SucursalLayoutControlItem"
        SucursalLayoutControlItem.Size = New Size(760, 24)
        SucursalLayoutControlItem.Text = "Sucursal:"
        SucursalLayoutControlItem.TextSize = New Size(179, 13)
        ' 
        ' LayoutControlItem5
        ' 
        LayoutControlItem5.Control = ImportXMLRecibidasEdit
        LayoutControlItem5.CustomizationFormText = "Directorio de importación (Recibidas):"
        LayoutControlItem5.Location = New Point(0, 72)
        LayoutControlItem5.Name = "LayoutControlItem5"
        LayoutControlItem5.Size = New Size(760, 24)
        LayoutControlItem5.Text = "Directorio de importación (Recibidas):"
        LayoutControlItem5.TextSize = New Size(179, 13)
        ' 
        ' LayoutControlItem6
        ' 
        LayoutControlItem6.Control = ImportXMLRecibosEdit
        LayoutControlItem6.CustomizationFormText = "Directorio de importación (Recibos):"
        LayoutControlItem6.Location = New Point(0, 96)
        LayoutControlItem6.Name = "LayoutControlItem6"
        LayoutControlItem6.Size = New Size(760, 24)
        LayoutControlItem6.Text = "Directorio de importación (Recibos):"
        LayoutControlItem6.TextSize = New Size(179, 13)
        ' 
        ' LayoutControlItem7
        ' 
        LayoutControlItem7.Control = FiniTextEdit
        LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        LayoutControlItem7.Location = New Point(0, 0)
        LayoutControlItem7.Name = "LayoutControlItem7"
        LayoutControlItem7.Size = New Size(380, 24)
        LayoutControlItem7.Text = "Fecha Inicio (Creación):"
        LayoutControlItem7.TextSize = New Size(179, 13)
        ' 
        ' LayoutControlItem8
        ' 
        LayoutControlItem8.Control = FfinTextEdit
        LayoutControlItem8.CustomizationFormText = "Fecha Fin (Creación):"
        LayoutControlItem8.Location = New Point(380, 0)
        LayoutControlItem8.Name = "LayoutControlItem8"
        LayoutControlItem8.Size = New Size(380, 24)
        LayoutControlItem8.Text = "Fecha Fin (Creación):"
        LayoutControlItem8.TextSize = New Size(179, 13)
        ' 
        ' LayoutControlItem9
        ' 
        LayoutControlItem9.Control = GroupControl1
        LayoutControlItem9.CustomizationFormText = "LayoutControlItem9"
        LayoutControlItem9.Location = New Point(0, 167)
        LayoutControlItem9.Name = "LayoutControlItem9"
        LayoutControlItem9.Size = New Size(760, 26)
        LayoutControlItem9.TextSize = New Size(0, 0)
        LayoutControlItem9.TextVisible = False
        ' 
        ' EmptySpaceItem1
        ' 
        EmptySpaceItem1.AllowHotTrack = False
        EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        EmptySpaceItem1.Location = New Point(190, 144)
        EmptySpaceItem1.Name = "EmptySpaceItem1"
        EmptySpaceItem1.Size = New Size(190, 23)
        EmptySpaceItem1.TextSize = New Size(0, 0)
        ' 
        ' EmptySpaceItem2
        ' 
        EmptySpaceItem2.AllowHotTrack = False
        EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        EmptySpaceItem2.Location = New Point(380, 144)
        EmptySpaceItem2.Name = "EmptySpaceItem2"
        EmptySpaceItem2.Size = New Size(380, 23)
        EmptySpaceItem2.TextSize = New Size(0, 0)
        ' 
        ' LayoutControlItem11
        ' 
        LayoutControlItem11.Control = ChkEValidaEstatusSAT
        LayoutControlItem11.CustomizationFormText = "LayoutControlItem11"
        LayoutControlItem11.Location = New Point(0, 144)
        LayoutControlItem11.Name = "LayoutControlItem11"
        LayoutControlItem11.Size = New Size(190, 23)
        LayoutControlItem11.TextSize = New Size(0, 0)
        LayoutControlItem11.TextVisible = False
        ' 
        ' EmptySpaceItem3
        ' 
        EmptySpaceItem3.AllowHotTrack = False
        EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        EmptySpaceItem3.Location = New Point(0, 193)
        EmptySpaceItem3.Name = "EmptySpaceItem3"
        EmptySpaceItem3.Size = New Size(760, 10)
        EmptySpaceItem3.TextSize = New Size(0, 0)
        ' 
        ' BulkXmlImportForm
        ' 
        AutoScaleDimensions = New SizeF(6F, 13F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(780, 718)
        IsMdiContainer = True
        Name = "xSYSALIX110014"
        Text = "Importación de comprobantes"
        Controls.SetChildIndex(RibbonControl, 0)
        Controls.SetChildIndex(ClientPanel, 0)
        CType(RibbonControl, ComponentModel.ISupportInitialize).EndInit()
        CType(ClientPanel, ComponentModel.ISupportInitialize).EndInit()
        ClientPanel.ResumeLayout(False)
        CType(GeneralSmallImageCollection, ComponentModel.ISupportInitialize).EndInit()
        CType(RepositoryItemProgressBar1, ComponentModel.ISupportInitialize).EndInit()
        CType(LargeImageCollection, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControl1, ComponentModel.ISupportInitialize).EndInit()
        LayoutControl1.ResumeLayout(False)
        CType(ChkEValidaEstatusSAT.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(GroupControl1, ComponentModel.ISupportInitialize).EndInit()
        GroupControl1.ResumeLayout(False)
        CType(ProdTrabajadorCheckEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProdProveedorCheckEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProductoCheckEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(TrabajadorCheckEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ProveedorCheckEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ClienteCheckEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(SucursalLookUpEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ImportProcesedPathButtonEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ImportXmlPathButtonEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ValidatedFilesGridControl, ComponentModel.ISupportInitialize).EndInit()
        CType(ValidateFiles1GridView, ComponentModel.ISupportInitialize).EndInit()
        CType(IsValidRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(ResultMessageRepositoryItemMemoEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(RepositoryItemHyperLinkEdit2, ComponentModel.ISupportInitialize).EndInit()
        CType(CFDStructRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(OriginalStringRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(CertificateRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(FoliosRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(DigitalSealRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(BasicContentRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(ImportedRepositoryItemCheckEdit, ComponentModel.ISupportInitialize).EndInit()
        CType(RepositoryItemTextEdit1, ComponentModel.ISupportInitialize).EndInit()
        CType(ImportErrorPathButtonEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ImportXMLRecibidasEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(ImportXMLRecibosEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(FiniTextEdit.Properties.CalendarTimeProperties, ComponentModel.ISupportInitialize).EndInit()
        CType(FiniTextEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(FfinTextEdit.Properties.CalendarTimeProperties, ComponentModel.ISupportInitialize).EndInit()
        CType(FfinTextEdit.Properties, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlGroup1, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem1, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem2, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem3, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem4, ComponentModel.ISupportInitialize).EndInit()
        CType(SucursalLayoutControlItem, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem5, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem6, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem7, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem8, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem9, ComponentModel.ISupportInitialize).EndInit()
        CType(EmptySpaceItem1, ComponentModel.ISupportInitialize).EndInit()
        CType(EmptySpaceItem2, ComponentModel.ISupportInitialize).EndInit()
        CType(LayoutControlItem11, ComponentModel.ISupportInitialize).EndInit()
        CType(EmptySpaceItem3, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
End Namespace
