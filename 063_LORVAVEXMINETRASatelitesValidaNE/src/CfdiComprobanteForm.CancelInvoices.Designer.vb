Partial NotInheritable Class CfdiComprobanteForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent() Handles Me.Activated, Me.FormClosing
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CfdiComprobanteForm))
        Me.GridViewDetalle = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridControlFacturas = New DevExpress.XtraGrid.GridControl()
        Me.GridViewFacturas = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.ImageCollection1 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.RepositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.ImageCollection2 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup5 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemMassiveInvocingFromExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.FacturaExportxml = New DevExpress.XtraBars.BarButtonItem()
        Me.BtnFirmarXml = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemVisualizarFactura = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemEliminarFacturas = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemEnviarFactura = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemAnularFactura = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemGenerarFacturasRectificativas = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemParametros = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemDesmarcarApuntesMasivo = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup9 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem15 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarBtnListadoAlbaranes = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarBtnGestionCobros = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup10 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemRemesar = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarSubItemImportarFactura = New DevExpress.XtraBars.BarSubItem()
        Me.RibbonPageGroup11 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemAsignarEfecto = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemCambiarEstado = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemDocComercial = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemPresupuestos = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemModificacionPorApunte = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItemImputaciones = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemComprobarNumeracionFacturas = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemModificarDocumento = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemCambiarApunte = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemAveriguarNumFactura = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollection3 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        Me.ProgressBarControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewDetalle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItemMassiveInvocingFromExcel, Me.FacturaExportxml, Me.BtnFirmarXml, Me.BarButtonItemVisualizarFactura, Me.BarButtonItemAsignarEfecto, Me.BarButtonItemCambiarEstado, Me.BarButtonItem5, Me.BarBtnListadoAlbaranes, Me.BarButtonItemDocComercial, Me.BarButtonItemImputaciones, Me.BarButtonItemComprobarNumeracionFacturas, Me.BarButtonItemRemesar, Me.BarButtonItemCambiarApunte, Me.BarButtonItemEliminarFacturas, Me.BarSubItemImportarFactura, Me.BarButtonItemModificarDocumento, Me.BarButtonItemAveriguarNumFactura, Me.BarButtonItem15, Me.BarButtonItemEnviarFactura, Me.BarBtnGestionCobros, Me.BarButtonItemParametros, Me.BarButtonItemPresupuestos, Me.BarButtonItemModificacionPorApunte, Me.BarButtonItemAnularFactura, Me.BarButtonItem3, Me.BarButtonItemGenerarFacturasRectificativas, Me.BarButtonItem4, Me.BarButtonItemDesmarcarApuntesMasivo})
        Me.RibbonControl.LargeImages = Me.ImageCollection3
        Me.RibbonControl.MaxItemId = 41
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(1182, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.ProgressBarControl1)
        Me.ClientPanel.Controls.Add(Me.LayoutControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1182, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Class_64x64.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "PDF_32x32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Ok_16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "firmar_16x16.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "Entrada.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "Salida.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(6, "Rectificativa.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(7, "archivo.png")
        '
        'GridViewDetalle
        '
        Me.GridViewDetalle.GridControl = Me.GridControlFacturas
        Me.GridViewDetalle.Name = "GridViewDetalle"
        '
        'GridControlFacturas
        '
        GridLevelNode1.LevelTemplate = Me.GridViewDetalle
        GridLevelNode1.RelationName = ""
        Me.GridControlFacturas.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControlFacturas.Location = New System.Drawing.Point(2, 50)
        Me.GridControlFacturas.MainView = Me.GridViewFacturas
        Me.GridControlFacturas.MenuManager = Me.RibbonControl
        Me.GridControlFacturas.Name = "GridControlFacturas"
        Me.GridControlFacturas.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1})
        Me.GridControlFacturas.Size = New System.Drawing.Size(1178, 366)
        Me.GridControlFacturas.TabIndex = 0
        Me.GridControlFacturas.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewFacturas, Me.GridViewDetalle})
        '
        'GridViewFacturas
        '
        Me.GridViewFacturas.GridControl = Me.GridControlFacturas
        Me.GridViewFacturas.Name = "GridViewFacturas"
        Me.GridViewFacturas.OptionsView.ShowFooter = True
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageChecked = ImageResources.altas_y_bajas
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageGrayed = ImageResources.devices
        Me.RepositoryItemCheckEdit1.ImageOptions.ImageUnchecked = ImageResources.factura_rectificativa
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageChecked = ImageResources.factura_rectificativa
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageChecked = ImageResources.altas_y_bajas
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        Me.RepositoryItemCheckEdit3.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'ImageCollection1
        '
        Me.ImageCollection1.ImageStream = CType(resources.GetObject("ImageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection1.Images.SetKeyName(0, "test.png")
        Me.ImageCollection1.Images.SetKeyName(1, "firmar_16x16.png")
        '
        'RepositoryItemPictureEdit1
        '
        Me.RepositoryItemPictureEdit1.Name = "RepositoryItemPictureEdit1"
        Me.RepositoryItemPictureEdit1.NullText = ""
        '
        'ImageCollection2
        '
        Me.ImageCollection2.ImageStream = CType(resources.GetObject("ImageCollection2.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection2.Images.SetKeyName(0, "rectificativa_16x16.png")
        Me.ImageCollection2.Images.SetKeyName(1, "entrada_16x16.png")
        Me.ImageCollection2.Images.SetKeyName(2, "Entrada.png")
        Me.ImageCollection2.Images.SetKeyName(3, "Salida.png")
        Me.ImageCollection2.Images.SetKeyName(4, "Rectificativa.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup5, Me.RibbonPageGroup9, Me.RibbonPageGroup10, Me.RibbonPageGroup7, Me.RibbonPageGroup11, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Facturación"
        '
        'RibbonPageGroup5
        '
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemMassiveInvocingFromExcel)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.FacturaExportxml)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BtnFirmarXml)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemVisualizarFactura)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemEliminarFacturas)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemEnviarFactura)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemAnularFactura)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem3)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemGenerarFacturasRectificativas)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItem4)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemParametros)
        Me.RibbonPageGroup5.ItemLinks.Add(Me.BarButtonItemDesmarcarApuntesMasivo)
        Me.RibbonPageGroup5.Name = "RibbonPageGroup5"
        Me.RibbonPageGroup5.Text = "Nuevas"
        '
        'BarButtonItemMassiveInvocingFromExcel
        '
        Me.BarButtonItemMassiveInvocingFromExcel.Caption = "Facturación Desde Excel"
        Me.BarButtonItemMassiveInvocingFromExcel.Id = 7
        Me.BarButtonItemMassiveInvocingFromExcel.ImageOptions.LargeImageIndex = 16
        Me.BarButtonItemMassiveInvocingFromExcel.Name = "BarButtonItemMassiveInvocingFromExcel"
        ToolTipTitleItem1.Text = ""
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = ""
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = ""
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.BarButtonItemMassiveInvocingFromExcel.SuperTip = SuperToolTip1
        '
        'FacturaExportxml
        '
        Me.FacturaExportxml.Caption = "Exportar Xml"
        Me.FacturaExportxml.Id = 8
        Me.FacturaExportxml.ImageOptions.LargeImageIndex = 17
        Me.FacturaExportxml.Name = "FacturaExportxml"
        ToolTipTitleItem3.Text = "Exportar Xml"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = ""
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = ""
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.FacturaExportxml.SuperTip = SuperToolTip2
        '
        'BtnFirmarXml
        '
        Me.BtnFirmarXml.Caption = "Firmar Facturas"
        Me.BtnFirmarXml.Id = 9
        Me.BtnFirmarXml.ImageOptions.LargeImageIndex = 18
        Me.BtnFirmarXml.Name = "BtnFirmarXml"
        ToolTipTitleItem5.Text = ""
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = ""
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = ""
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.BtnFirmarXml.SuperTip = SuperToolTip3
        '
        'BarButtonItemVisualizarFactura
        '
        Me.BarButtonItemVisualizarFactura.Caption = "Visualizar factura"
        Me.BarButtonItemVisualizarFactura.Id = 10
        Me.BarButtonItemVisualizarFactura.ImageOptions.LargeImageIndex = 15
        Me.BarButtonItemVisualizarFactura.Name = "BarButtonItemVisualizarFactura"
        ToolTipTitleItem7.Text = ""
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = ""
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = ""
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.BarButtonItemVisualizarFactura.SuperTip = SuperToolTip4
        '
        'BarButtonItemEliminarFacturas
        '
        Me.BarButtonItemEliminarFacturas.Caption = "Eliminar Facturas"
        Me.BarButtonItemEliminarFacturas.Id = 22
        Me.BarButtonItemEliminarFacturas.ImageOptions.LargeImageIndex = 29
        Me.BarButtonItemEliminarFacturas.Name = "BarButtonItemEliminarFacturas"
        '
        'BarButtonItemEnviarFactura
        '
        Me.BarButtonItemEnviarFactura.Caption = "&Enviar Fra. Electrónica"
        Me.BarButtonItemEnviarFactura.Id = 31
        Me.BarButtonItemEnviarFactura.ImageOptions.LargeImageIndex = 35
        Me.BarButtonItemEnviarFactura.Name = "BarButtonItemEnviarFactura"
        '
        'BarButtonItemAnularFactura
        '
        Me.BarButtonItemAnularFactura.Caption = "&Anular Factura"
        Me.BarButtonItemAnularFactura.Id = 36
        Me.BarButtonItemAnularFactura.ImageOptions.LargeImageIndex = 37
        Me.BarButtonItemAnularFactura.Name = "BarButtonItemAnularFactura"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "&Encriptar Factura"
        Me.BarButtonItem3.Id = 37
        Me.BarButtonItem3.ImageOptions.LargeImageIndex = 9
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'BarButtonItemGenerarFacturasRectificativas
        '
        Me.BarButtonItemGenerarFacturasRectificativas.Caption = "Generar Factura Rectificativa"
        Me.BarButtonItemGenerarFacturasRectificativas.Id = 38
        Me.BarButtonItemGenerarFacturasRectificativas.ImageOptions.LargeImageIndex = 9
        Me.BarButtonItemGenerarFacturasRectificativas.Name = "BarButtonItemGenerarFacturasRectificativas"
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "&Visualizar Fra. Electrónica"
        Me.BarButtonItem4.Id = 39
        Me.BarButtonItem4.ImageOptions.LargeImageIndex = 25
        Me.BarButtonItem4.Name = "BarButtonItem4"
        '
        'BarButtonItemParametros
        '
        Me.BarButtonItemParametros.Caption = "Parámetros de Facturación"
        Me.BarButtonItemParametros.Id = 33
        Me.BarButtonItemParametros.ImageOptions.LargeImageIndex = 19
        Me.BarButtonItemParametros.Name = "BarButtonItemParametros"
        '
        'BarButtonItemDesmarcarApuntesMasivo
        '
        Me.BarButtonItemDesmarcarApuntesMasivo.Caption = "Desmarcar Apuntes"
        Me.BarButtonItemDesmarcarApuntesMasivo.Id = 40
        Me.BarButtonItemDesmarcarApuntesMasivo.ImageOptions.LargeImageIndex = 14
        Me.BarButtonItemDesmarcarApuntesMasivo.Name = "BarButtonItemDesmarcarApuntesMasivo"
        '
        'RibbonPageGroup9
        '
        Me.RibbonPageGroup9.ItemLinks.Add(Me.BarButtonItem15)
        Me.RibbonPageGroup9.ItemLinks.Add(Me.BarBtnListadoAlbaranes)
        Me.RibbonPageGroup9.ItemLinks.Add(Me.BarButtonItem5)
        Me.RibbonPageGroup9.ItemLinks.Add(Me.BarBtnGestionCobros)
        Me.RibbonPageGroup9.Name = "RibbonPageGroup9"
        Me.RibbonPageGroup9.Text = "Gestión"
        '
        'BarButtonItem15
        '
        Me.BarButtonItem15.Caption = "Crear factura"
        Me.BarButtonItem15.Id = 29
        Me.BarButtonItem15.ImageOptions.LargeImageIndex = 10
        Me.BarButtonItem15.Name = "BarButtonItem15"
        '
        'BarBtnListadoAlbaranes
        '
        Me.BarBtnListadoAlbaranes.Caption = "Listado Albaranes"
        Me.BarBtnListadoAlbaranes.Id = 16
        Me.BarBtnListadoAlbaranes.ImageOptions.LargeImageIndex = 21
        Me.BarBtnListadoAlbaranes.Name = "BarBtnListadoAlbaranes"
        '
        'BarButtonItem5
        '
        Me.BarButtonItem5.Caption = "&Asignar nº de Orden"
        Me.BarButtonItem5.Id = 13
        Me.BarButtonItem5.ImageOptions.LargeImageIndex = 20
        Me.BarButtonItem5.Name = "BarButtonItem5"
        '
        'BarBtnGestionCobros
        '
        Me.BarBtnGestionCobros.Caption = "Gestión Cobros"
        Me.BarBtnGestionCobros.Id = 32
        Me.BarBtnGestionCobros.Name = "BarBtnGestionCobros"
        '
        'RibbonPageGroup10
        '
        Me.RibbonPageGroup10.ItemLinks.Add(Me.BarButtonItemRemesar)
        Me.RibbonPageGroup10.Name = "RibbonPageGroup10"
        Me.RibbonPageGroup10.Text = "Documentación"
        Me.RibbonPageGroup10.Visible = False
        '
        'BarButtonItemRemesar
        '
        Me.BarButtonItemRemesar.Caption = "REMESAR"
        Me.BarButtonItemRemesar.Id = 20
        Me.BarButtonItemRemesar.ImageOptions.LargeImageIndex = 27
        Me.BarButtonItemRemesar.Name = "BarButtonItemRemesar"
        '
        'RibbonPageGroup7
        '
        Me.RibbonPageGroup7.ItemLinks.Add(Me.BarSubItemImportarFactura)
        Me.RibbonPageGroup7.Name = "RibbonPageGroup7"
        Me.RibbonPageGroup7.Text = "Analíticas"
        Me.RibbonPageGroup7.Visible = False
        '
        'BarSubItemImportarFactura
        '
        Me.BarSubItemImportarFactura.Caption = "Importar Factura"
        Me.BarSubItemImportarFactura.Description = "Ver"
        Me.BarSubItemImportarFactura.Hint = "Ver"
        Me.BarSubItemImportarFactura.Id = 24
        Me.BarSubItemImportarFactura.ImageOptions.LargeImageIndex = 31
        Me.BarSubItemImportarFactura.Name = "BarSubItemImportarFactura"
        '
        'RibbonPageGroup11
        '
        Me.RibbonPageGroup11.ItemLinks.Add(Me.BarButtonItemAsignarEfecto)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.BarButtonItemCambiarEstado)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.BarButtonItemDocComercial)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.BarButtonItemPresupuestos)
        Me.RibbonPageGroup11.ItemLinks.Add(Me.BarButtonItemModificacionPorApunte)
        Me.RibbonPageGroup11.Name = "RibbonPageGroup11"
        Me.RibbonPageGroup11.Text = "Otras Utilidades"
        '
        'BarButtonItemAsignarEfecto
        '
        Me.BarButtonItemAsignarEfecto.Caption = "Gestión vencimientos"
        Me.BarButtonItemAsignarEfecto.Id = 11
        Me.BarButtonItemAsignarEfecto.ImageOptions.LargeImageIndex = 24
        Me.BarButtonItemAsignarEfecto.Name = "BarButtonItemAsignarEfecto"
        ToolTipTitleItem9.Text = ""
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = ""
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = ""
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.BarButtonItemAsignarEfecto.SuperTip = SuperToolTip5
        '
        'BarButtonItemCambiarEstado
        '
        Me.BarButtonItemCambiarEstado.Caption = "Cambiar Estado"
        Me.BarButtonItemCambiarEstado.Id = 12
        Me.BarButtonItemCambiarEstado.ImageOptions.LargeImageIndex = 23
        Me.BarButtonItemCambiarEstado.Name = "BarButtonItemCambiarEstado"
        ToolTipTitleItem11.Text = ""
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = ""
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = ""
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.BarButtonItemCambiarEstado.SuperTip = SuperToolTip6
        '
        'BarButtonItemDocComercial
        '
        Me.BarButtonItemDocComercial.Caption = "Documentación Comercial"
        Me.BarButtonItemDocComercial.Id = 17
        Me.BarButtonItemDocComercial.ImageOptions.LargeImageIndex = 22
        Me.BarButtonItemDocComercial.Name = "BarButtonItemDocComercial"
        '
        'BarButtonItemPresupuestos
        '
        Me.BarButtonItemPresupuestos.Caption = "Presupuestos"
        Me.BarButtonItemPresupuestos.Id = 34
        Me.BarButtonItemPresupuestos.ImageOptions.LargeImageIndex = 23
        Me.BarButtonItemPresupuestos.Name = "BarButtonItemPresupuestos"
        Me.BarButtonItemPresupuestos.RibbonStyle = CType((DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Default), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        '
        'BarButtonItemModificacionPorApunte
        '
        Me.BarButtonItemModificacionPorApunte.Caption = "Modificación por Apunte"
        Me.BarButtonItemModificacionPorApunte.Id = 35
        Me.BarButtonItemModificacionPorApunte.ImageOptions.LargeImageIndex = 36
        Me.BarButtonItemModificacionPorApunte.Name = "BarButtonItemModificacionPorApunte"
        Me.BarButtonItemModificacionPorApunte.RibbonStyle = CType((DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large Or DevExpress.XtraBars.Ribbon.RibbonItemStyles.Default), DevExpress.XtraBars.Ribbon.RibbonItemStyles)
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItemImputaciones)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItemComprobarNumeracionFacturas)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Servicio Jurídico"
        '
        'BarButtonItemImputaciones
        '
        Me.BarButtonItemImputaciones.Caption = "Imputaciones"
        Me.BarButtonItemImputaciones.Id = 18
        Me.BarButtonItemImputaciones.ImageOptions.LargeImageIndex = 26
        Me.BarButtonItemImputaciones.Name = "BarButtonItemImputaciones"
        '
        'BarButtonItemComprobarNumeracionFacturas
        '
        Me.BarButtonItemComprobarNumeracionFacturas.Caption = "&Comprobar Numeración"
        Me.BarButtonItemComprobarNumeracionFacturas.Id = 19
        Me.BarButtonItemComprobarNumeracionFacturas.ImageOptions.LargeImageIndex = 25
        Me.BarButtonItemComprobarNumeracionFacturas.Name = "BarButtonItemComprobarNumeracionFacturas"
        '
        'BarButtonItemModificarDocumento
        '
        Me.BarButtonItemModificarDocumento.Caption = "Modificar Nº Apunte"
        Me.BarButtonItemModificarDocumento.Description = "Pasatiempo"
        Me.BarButtonItemModificarDocumento.Id = 25
        Me.BarButtonItemModificarDocumento.ImageOptions.ImageIndex = 6
        Me.BarButtonItemModificarDocumento.ImageOptions.LargeImageIndex = 32
        Me.BarButtonItemModificarDocumento.Name = "BarButtonItemModificarDocumento"
        '
        'BarButtonItemCambiarApunte
        '
        Me.BarButtonItemCambiarApunte.Caption = "Cambiar Nº Apunte"
        Me.BarButtonItemCambiarApunte.Description = "Cambiar El numero de Apunte"
        Me.BarButtonItemCambiarApunte.Id = 21
        Me.BarButtonItemCambiarApunte.ImageOptions.ImageIndex = 5
        Me.BarButtonItemCambiarApunte.ImageOptions.LargeImageIndex = 33
        Me.BarButtonItemCambiarApunte.Name = "BarButtonItemCambiarApunte"
        '
        'BarButtonItemAveriguarNumFactura
        '
        Me.BarButtonItemAveriguarNumFactura.Caption = "Averiguar Nº de Factura"
        Me.BarButtonItemAveriguarNumFactura.Description = "Averiguar Nº de Factura"
        Me.BarButtonItemAveriguarNumFactura.Id = 28
        Me.BarButtonItemAveriguarNumFactura.ImageOptions.ImageIndex = 7
        Me.BarButtonItemAveriguarNumFactura.ImageOptions.LargeImageIndex = 34
        Me.BarButtonItemAveriguarNumFactura.Name = "BarButtonItemAveriguarNumFactura"
        '
        'ImageCollection3
        '
        Me.ImageCollection3.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollection3.ImageStream = CType(resources.GetObject("ImageCollection3.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection3.Images.SetKeyName(0, "Ok_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(1, "firmar_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(2, "XML.png")
        Me.ImageCollection3.Images.SetKeyName(3, "PDF_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(4, "Factura_trash.png")
        Me.ImageCollection3.Images.SetKeyName(5, "32-44-send-mail.png")
        Me.ImageCollection3.Images.SetKeyName(6, "pencil.png")
        Me.ImageCollection3.Images.SetKeyName(7, "CupSearch.png")
        Me.ImageCollection3.Images.SetKeyName(8, "clean_lists_32.png")
        Me.ImageCollection3.Images.SetKeyName(9, "Encriptar.png")
        Me.ImageCollection3.Images.SetKeyName(10, "Albaran.png")
        Me.ImageCollection3.Images.SetKeyName(11, "Documentacion.png")
        Me.ImageCollection3.Images.SetKeyName(12, "List.png")
        Me.ImageCollection3.Images.SetKeyName(13, "Abono.png")
        Me.ImageCollection3.Images.SetKeyName(14, "Adjunto_Factura_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(15, "remesas_32_e.png")
        Me.ImageCollection3.Images.SetKeyName(16, "sum_49022.png")
        Me.ImageCollection3.Images.SetKeyName(17, "PDF_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(18, "unbound_mode_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(19, "detail_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(20, "Abono.png")
        Me.ImageCollection3.Images.SetKeyName(21, "RefreshGhost.png")
        Me.ImageCollection3.Images.SetKeyName(22, "rectificativa_16x16.png")
        Me.ImageCollection3.Images.SetKeyName(23, "Analiticas_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(24, "CupSearch.png")
        Me.ImageCollection3.Images.SetKeyName(25, "Documentacion.png")
        Me.ImageCollection3.Images.SetKeyName(26, "utilities.png")
        Me.ImageCollection3.Images.SetKeyName(27, "cut_32x32.png")
        Me.ImageCollection3.Images.SetKeyName(28, "lista1.png")
        Me.ImageCollection3.Images.SetKeyName(29, "BarButtonItemBorarFacturas.ImageIndex")
        Me.ImageCollection3.Images.SetKeyName(30, "thumbs-up-2-warning-icon.png")
        Me.ImageCollection3.Images.SetKeyName(31, "Entrada.png")
        Me.ImageCollection3.Images.SetKeyName(32, "Rectificativa.png")
        Me.ImageCollection3.Images.SetKeyName(33, "Salida.png")
        Me.ImageCollection3.Images.SetKeyName(34, "archivo.png")
        Me.ImageCollection3.Images.SetKeyName(35, "eco.png")
        Me.ImageCollection3.Images.SetKeyName(36, "criolla.png")
        Me.ImageCollection3.Images.SetKeyName(37, "")
        '
        'PanelControl2
        '
        Me.PanelControl2.Location = New System.Drawing.Point(2, 2)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(1178, 44)
        Me.PanelControl2.TabIndex = 1
        '
        'BarButtonItem6
        '
        Me.BarButtonItem6.Caption = "Escuela Verde"
        Me.BarButtonItem6.Id = 30
        Me.BarButtonItem6.ImageOptions.ImageIndex = 1
        Me.BarButtonItem6.Name = "BarButtonItem6"
        '
        'ProgressBarControl1
        '
        Me.ProgressBarControl1.Location = New System.Drawing.Point(316, 147)
        Me.ProgressBarControl1.MaxValue = 100
        Me.ProgressBarControl1.MinValue = 0
        Me.ProgressBarControl1.Name = "ProgressBarControl1"
        Me.ProgressBarControl1.ShowPorcentage = False
        Me.ProgressBarControl1.Size = New System.Drawing.Size(156, 96)
        Me.ProgressBarControl1.Step = 0
        Me.ProgressBarControl1.TabIndex = 7
        Me.ProgressBarControl1.Value = 0
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(0, 399)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(23, 15)
        Me.GridControl1.TabIndex = 8
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        Me.GridControl1.Visible = False
        '
        'GridView1
        '
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GridControlFacturas)
        Me.LayoutControl1.Controls.Add(Me.PanelControl2)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(658, 97, 650, 400))
        Me.LayoutControl1.OptionsView.UseDefaultDragAndDropRendering = False
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(1182, 418)
        Me.LayoutControl1.TabIndex = 11
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Padding = New DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0)
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(1182, 418)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.PanelControl2
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.MaxSize = New System.Drawing.Size(0, 48)
        Me.LayoutControlItem1.MinSize = New System.Drawing.Size(5, 48)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(1182, 48)
        Me.LayoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.GridControlFacturas
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(1182, 370)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "Facturas.xls"
        '
        'SplashScreenManager1
        '
        Me.SplashScreenManager1.ClosingDelay = 500
        '
        'CfdiComprobanteForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1182, 579)
        Me.Name = "CfdiComprobanteForm"
        Me.Text = "Facturas"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewDetalle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
