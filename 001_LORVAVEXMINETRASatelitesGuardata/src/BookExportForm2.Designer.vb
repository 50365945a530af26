Partial Public NotInheritable Class BookExportForm2
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: El Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BookExportForm2))
        Dim SuperToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim ToolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim ToolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.toImageCargarDocumentos = New DevExpress.XtraBars.BarButtonItem()
        Me.btnFirmaPreviewDocumentosCarga = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.toSubirDocumentosAPisam = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnDgnVersiondeDocumento = New DevExpress.XtraBars.BarButtonItem()
        Me.btnSplashScreenManager = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(SplashForm), True, True)
        Me.btnImageCollection = New DevExpress.Utils.ImageCollection()
        Me.btnControlDeformacion = New DevExpress.XtraLayout.LayoutControl()
        Me.toDestinatarioSurte = New DevExpress.XtraEditors.LookUpEdit()
        Me.tePisamIdDocto = New DevExpress.XtraEditors.TextEdit()
        Me.chSubirAPisamsinFactura = New DevExpress.XtraEditors.CheckEdit()
        Me.tgGrupoCreditosNotas = New DevExpress.XtraEditors.GroupControl()
        Me.chFacturas = New DevExpress.XtraEditors.CheckEdit()
        Me.chRemisiones = New DevExpress.XtraEditors.CheckEdit()
        Me.chNotasDeCargo = New DevExpress.XtraEditors.CheckEdit()
        Me.chFuentesDePago = New DevExpress.XtraEditors.CheckEdit()
        Me.chOtros = New DevExpress.XtraEditors.CheckEdit()
        Me.chComprobanteDePago = New DevExpress.XtraEditors.CheckEdit()
        Me.gridCargarDocumentos = New DevExpress.XtraGrid.GridControl()
        Me.btnGridViewDocumentos = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.toProveedor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcArchivosPDFEncontrados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcArchivosPDFTotales = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcArchivosXMLEncontrados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcArchivosXMLTotales = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcImagenesEncontradas = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.gcImagenesTotales = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.gcEstadosDeErroresEnRevision = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemMemoEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
        Me.gcDestinatarioSurte = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemHyperLinkEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemHyperLinkEdit()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit5 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit6 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit7 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemCheckEdit8 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.RepositoryItemTextEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit()
        Me.efFechaInicio = New DevExpress.XtraEditors.DateEdit()
        Me.DateEdit1 = New DevExpress.XtraEditors.DateEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.efItemLayoutDestinatarioSurte = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.efItemLayoutIdDoctoPisam = New DevExpress.XtraLayout.LayoutControlItem()
        Me.efItemLayoutSubirAPisamsinFactura = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.efItemLayoutFacturas = New DevExpress.XtraLayout.LayoutControlItem()
        Me.efItemLayoutRemisiones = New DevExpress.XtraLayout.LayoutControlItem()
        Me.efItemLayoutFuentesDePago = New DevExpress.XtraLayout.LayoutControlItem()
        Me.btnFolderBrowserDialogDirectorioRaiz = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnTimer = New System.Windows.Forms.Timer()
        Me.btnMostrarAnunciosVentanasFlotantes = New System.Windows.Forms.NotifyIcon()
        Me.btnBackGroundWorkerProcesoScanner = New System.ComponentModel.BackgroundWorker()
        Me.btnBackGroundWorkerProcesoAnalisis = New System.ComponentModel.BackgroundWorker()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnControlDeformacion, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.btnControlDeformacion.SuspendLayout()
        CType(Me.toDestinatarioSurte.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tePisamIdDocto.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chSubirAPisamsinFactura.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tgGrupoCreditosNotas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tgGrupoCreditosNotas.SuspendLayout()
        CType(Me.chFacturas.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chRemisiones.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chNotasDeCargo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chFuentesDePago.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chOtros.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chComprobanteDePago.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridCargarDocumentos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnGridViewDocumentos, System.ComponentModel.ISupportInitialize).BeginInit()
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
        CType(Me.efFechaInicio.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.efFechaInicio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.efItemLayoutDestinatarioSurte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.efItemLayoutIdDoctoPisam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.efItemLayoutSubirAPisamsinFactura, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.efItemLayoutFacturas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.efItemLayoutRemisiones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.efItemLayoutFuentesDePago, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1, Me.toSubirDocumentosAPisam, Me.BarButtonItem2, Me.btnDgnVersiondeDocumento, Me.btnFirmaPreviewDocumentosCarga, Me.toImageCargarDocumentos})
        Me.RibbonControl.LargeImages = Me.btnImageCollection
        Me.RibbonControl.MaxItemId = 21
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(780, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.btnControlDeformacion)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(780, 449)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "book_edit.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "book_next.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "books_next.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "page2_next.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1, Me.RibbonPageGroup2, Me.RibbonPageGroup3})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Proveedores"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.toImageCargarDocumentos)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnFirmaPreviewDocumentosCarga)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Carga de Documentos"
        '
        'toImageCargarDocumentos
        '
        Me.toImageCargarDocumentos.Caption = "Carga de Documentos"
        Me.toImageCargarDocumentos.Id = 19
        Me.toImageCargarDocumentos.ImageOptions.LargeImageIndex = 11
        Me.toImageCargarDocumentos.Name = "toImageCargarDocumentos"
        '
        'btnFirmaPreviewDocumentosCarga
        '
        Me.btnFirmaPreviewDocumentosCarga.Caption = "Firma Preview Documentos"
        Me.btnFirmaPreviewDocumentosCarga.Enabled = False
        Me.btnFirmaPreviewDocumentosCarga.Id = 18
        Me.btnFirmaPreviewDocumentosCarga.ImageOptions.LargeImageIndex = 13
        Me.btnFirmaPreviewDocumentosCarga.Name = "btnFirmaPreviewDocumentosCarga"
        Me.btnFirmaPreviewDocumentosCarga.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.toSubirDocumentosAPisam)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonItem2)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Subir Documentos a Pisam"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = StringLookup.a(1663644943)
        Me.BarButtonItem1.Id = 10
        Me.BarButtonItem1.ImageOptions.LargeImageIndex = 2
        Me.BarButtonItem1.Name = StringLookup.a(1663664069)
        Me.BarButtonItem1.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        '
        'toSubirDocumentosAPisam
        '
        Me.toSubirDocumentosAPisam.Caption = "Subir Documentos a Pisam"
        Me.toSubirDocumentosAPisam.Id = 11
        Me.toSubirDocumentosAPisam.ImageOptions.LargeImageIndex = 1
        Me.toSubirDocumentosAPisam.Name = "toSubirDocumentosAPisam"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = StringLookup.a(1663659710)
        Me.BarButtonItem2.Id = 12
        Me.BarButtonItem2.ImageOptions.LargeImageIndex = 0
        Me.BarButtonItem2.Name = StringLookup.a(1663665589)
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.btnDgnVersiondeDocumento)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Versión Documento"
        '
        'btnDgnVersiondeDocumento
        '
        Me.btnDgnVersiondeDocumento.Caption = "Diagnóstico Versión de Documento"
        Me.btnDgnVersiondeDocumento.Id = 17
        Me.btnDgnVersiondeDocumento.ImageOptions.LargeImageIndex = 12
        Me.btnDgnVersiondeDocumento.Name = "btnDgnVersiondeDocumento"
        '
        'btnImageCollection
        '
        Me.btnImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.btnImageCollection.ImageStream = CType(resources.GetObject("btnImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.btnImageCollection.Images.SetKeyName(0, "BarListItem_32x32.png")
        Me.btnImageCollection.Images.SetKeyName(1, "Documentos_32x32_OK.png")
        Me.btnImageCollection.Images.SetKeyName(2, "PreviewRevision_32x32_OK.png")
        Me.btnImageCollection.Images.SetKeyName(3, "PDFDocument_32x32.png")
        Me.btnImageCollection.Images.SetKeyName(4, "LimpiarFactura_32.png")
        Me.btnImageCollection.Images.SetKeyName(5, "ScanDoc_32x32_Rojo.png")
        Me.btnImageCollection.Images.SetKeyName(7, "check 24.png")
        Me.btnImageCollection.Images.SetKeyName(8, "userStatus_Suspended_32.png")
        Me.btnImageCollection.Images.SetKeyName(9, "ExplorerDocAtrasado.gif")
        Me.btnImageCollection.Images.SetKeyName(10, "ExplorerDocAtrasado.gif")
        Me.btnImageCollection.Images.SetKeyName(11, "SinRevisarDocs.png")
        Me.btnImageCollection.Images.SetKeyName(12, "asignarZeroDocumentos.png")
        Me.btnImageCollection.Images.SetKeyName(13, "flag_red_32x32_blue_outline_bg.png")
        Me.btnImageCollection.Images.SetKeyName(14, "flag_blue_32.png")
        '
        'btnControlDeformacion
        '
        Me.btnControlDeformacion.Controls.Add(Me.toDestinatarioSurte)
        Me.btnControlDeformacion.Controls.Add(Me.tePisamIdDocto)
        Me.btnControlDeformacion.Controls.Add(Me.chSubirAPisamsinFactura)
        Me.btnControlDeformacion.Controls.Add(Me.tgGrupoCreditosNotas)
        Me.btnControlDeformacion.Controls.Add(Me.gridCargarDocumentos)
        Me.btnControlDeformacion.Controls.Add(Me.efFechaInicio)
        Me.btnControlDeformacion.Controls.Add(Me.DateEdit1)
        Me.btnControlDeformacion.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnControlDeformacion.Location = New System.Drawing.Point(0, 0)
        Me.btnControlDeformacion.Name = "LayoutControl1"
        Me.btnControlDeformacion.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(846, 290, 250, 350)
        Me.btnControlDeformacion.OptionsView.UseDefaultDragAndDropRendering = False
        Me.btnControlDeformacion.Root = Me.LayoutControlGroup1
        Me.btnControlDeformacion.Size = New System.Drawing.Size(780, 449)
        Me.btnControlDeformacion.TabIndex = 0
        Me.btnControlDeformacion.Text = "LayoutControl1"
        '
        'toDestinatarioSurte
        '
        Me.toDestinatarioSurte.Location = New System.Drawing.Point(147, 36)
        Me.toDestinatarioSurte.MenuManager = Me.RibbonControl
        Me.toDestinatarioSurte.Name = "toDestinatarioSurte"
        Me.toDestinatarioSurte.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.toDestinatarioSurte.Properties.Columns.AddRange(New DevExpress.XtraEditors.Controls.LookUpColumnInfo() {New DevExpress.XtraEditors.Controls.LookUpColumnInfo("DESCRIPCION", "Nombre"), New DevExpress.XtraEditors.Controls.LookUpColumnInfo("IDEMPRESA", "Id")})
        Me.toDestinatarioSurte.Size = New System.Drawing.Size(621, 20)
        Me.toDestinatarioSurte.StyleController = Me.btnControlDeformacion
        Me.toDestinatarioSurte.TabIndex = 25
        '
        'tePisamIdDocto
        '
        Me.tePisamIdDocto.Location = New System.Drawing.Point(147, 60)
        Me.tePisamIdDocto.MenuManager = Me.RibbonControl
        Me.tePisamIdDocto.Name = "tePisamIdDocto"
        Me.tePisamIdDocto.Properties.ReadOnly = True
        Me.tePisamIdDocto.Size = New System.Drawing.Size(621, 20)
        Me.tePisamIdDocto.StyleController = Me.btnControlDeformacion
        Me.tePisamIdDocto.TabIndex = 24
        '
        'chSubirAPisamsinFactura
        '
        Me.chSubirAPisamsinFactura.Location = New System.Drawing.Point(12, 84)
        Me.chSubirAPisamsinFactura.MenuManager = Me.RibbonControl
        Me.chSubirAPisamsinFactura.Name = "chSubirAPisamsinFactura"
        Me.chSubirAPisamsinFactura.Properties.Caption = "Subir a PISAM sin documento validado"
        Me.chSubirAPisamsinFactura.Size = New System.Drawing.Size(186, 19)
        Me.chSubirAPisamsinFactura.StyleController = Me.btnControlDeformacion
        ToolTipTitleItem2.Text = StringLookup.a(1663665696)
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "Selecciona la casilla que desees que aparezca en el panel de busqueda de carga B" &
    "OM ""Proveedor"""
        ToolTipTitleItem1.LeftIndent = 6
        ToolTipTitleItem1.Text = ". "
        SuperToolTip2.Items.Add(ToolTipTitleItem2)
        SuperToolTip2.Items.Add(ToolTipItem1)
        SuperToolTip2.Items.Add(ToolTipTitleItem1)
        Me.chSubirAPisamsinFactura.SuperTip = SuperToolTip2
        Me.chSubirAPisamsinFactura.TabIndex = 23
        '
        'tgGrupoCreditosNotas
        '
        Me.tgGrupoCreditosNotas.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tgGrupoCreditosNotas.Controls.Add(Me.chFacturas)
        Me.tgGrupoCreditosNotas.Controls.Add(Me.chRemisiones)
        Me.tgGrupoCreditosNotas.Controls.Add(Me.chNotasDeCargo)
        Me.tgGrupoCreditosNotas.Controls.Add(Me.chFuentesDePago)
        Me.tgGrupoCreditosNotas.Controls.Add(Me.chOtros)
        Me.tgGrupoCreditosNotas.Controls.Add(Me.chComprobanteDePago)
        Me.tgGrupoCreditosNotas.Location = New System.Drawing.Point(12, 107)
        Me.tgGrupoCreditosNotas.Name = "tgGrupoCreditosNotas"
        Me.tgGrupoCreditosNotas.Size = New System.Drawing.Size(756, 52)
        Me.tgGrupoCreditosNotas.TabIndex = 21
        Me.tgGrupoCreditosNotas.Text = "Selecciona que Documentos revisaras"
        Me.tgGrupoCreditosNotas.Visible = False
        '
        'chFacturas
        '
        Me.chFacturas.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chFacturas.Location = New System.Drawing.Point(617, 22)
        Me.chFacturas.MenuManager = Me.RibbonControl
        Me.chFacturas.Name = "chFacturas"
        Me.chFacturas.Properties.Caption = "Facturas"
        Me.chFacturas.Size = New System.Drawing.Size(131, 19)
        Me.chFacturas.TabIndex = 17
        '
        'chRemisiones
        '
        Me.chRemisiones.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chRemisiones.Location = New System.Drawing.Point(465, 22)
        Me.chRemisiones.MenuManager = Me.RibbonControl
        Me.chRemisiones.Name = "chRemisiones"
        Me.chRemisiones.Properties.Caption = "Remisiones"
        Me.chRemisiones.Size = New System.Drawing.Size(129, 19)
        Me.chRemisiones.TabIndex = 16
        '
        'chNotasDeCargo
        '
        Me.chNotasDeCargo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chNotasDeCargo.Location = New System.Drawing.Point(358, 22)
        Me.chNotasDeCargo.MenuManager = Me.RibbonControl
        Me.chNotasDeCargo.Name = "chNotasDeCargo"
        Me.chNotasDeCargo.Properties.Caption = "Notas"
        Me.chNotasDeCargo.Size = New System.Drawing.Size(75, 19)
        Me.chNotasDeCargo.TabIndex = 15
        '
        'chFuentesDePago
        '
        Me.chFuentesDePago.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chFuentesDePago.Location = New System.Drawing.Point(247, 22)
        Me.chFuentesDePago.MenuManager = Me.RibbonControl
        Me.chFuentesDePago.Name = "chFuentesDePago"
        Me.chFuentesDePago.Properties.Caption = "Facturas de Pago"
        Me.chFuentesDePago.Size = New System.Drawing.Size(86, 19)
        Me.chFuentesDePago.TabIndex = 14
        '
        'chOtros
        '
        Me.chOtros.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chOtros.Location = New System.Drawing.Point(126, 22)
        Me.chOtros.MenuManager = Me.RibbonControl
        Me.chOtros.Name = "chOtros"
        Me.chOtros.Properties.Caption = "Otros"
        Me.chOtros.Size = New System.Drawing.Size(89, 19)
        Me.chOtros.TabIndex = 13
        '
        'chComprobanteDePago
        '
        Me.chComprobanteDePago.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.chComprobanteDePago.Location = New System.Drawing.Point(26, 22)
        Me.chComprobanteDePago.MenuManager = Me.RibbonControl
        Me.chComprobanteDePago.Name = "chComprobanteDePago"
        Me.chComprobanteDePago.Properties.Caption = "Complemento de Pago"
        Me.chComprobanteDePago.Size = New System.Drawing.Size(75, 19)
        Me.chComprobanteDePago.TabIndex = 12
        '
        'gridCargarDocumentos
        '
        Me.gridCargarDocumentos.AllowDrop = True
        Me.gridCargarDocumentos.Location = New System.Drawing.Point(12, 163)
        Me.gridCargarDocumentos.MainView = Me.btnGridViewDocumentos
        Me.gridCargarDocumentos.Name = "gridCargarDocumentos"
        Me.gridCargarDocumentos.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit1, Me.RepositoryItemCheckEdit2, Me.RepositoryItemCheckEdit3, Me.RepositoryItemCheckEdit4, Me.RepositoryItemCheckEdit5, Me.RepositoryItemCheckEdit6, Me.RepositoryItemCheckEdit7, Me.RepositoryItemHyperLinkEdit1, Me.RepositoryItemCheckEdit8, Me.RepositoryItemMemoEdit1, Me.RepositoryItemTextEdit1})
        Me.gridCargarDocumentos.Size = New System.Drawing.Size(756, 274)
        Me.gridCargarDocumentos.TabIndex = 13
        Me.gridCargarDocumentos.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.btnGridViewDocumentos})
        '
        'btnGridViewDocumentos
        '
        Me.btnGridViewDocumentos.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.toProveedor, Me.GridColumn1, Me.gcArchivosPDFEncontrados, Me.gcArchivosPDFTotales, Me.gcArchivosXMLEncontrados, Me.gcArchivosXMLTotales, Me.gcImagenesEncontradas, Me.gcImagenesTotales, Me.GridColumn11, Me.GridColumn10, Me.GridColumn2, Me.GridColumn3, Me.GridColumn4, Me.gcEstadosDeErroresEnRevision, Me.gcDestinatarioSurte})
        Me.btnGridViewDocumentos.GridControl = Me.gridCargarDocumentos
        Me.btnGridViewDocumentos.Name = "btnGridViewDocumentos"
        Me.btnGridViewDocumentos.OptionsBehavior.Editable = False
        Me.btnGridViewDocumentos.OptionsBehavior.ReadOnly = True
        Me.btnGridViewDocumentos.OptionsView.ShowFooter = True
        Me.btnGridViewDocumentos.OptionsView.ShowPreview = True
        Me.btnGridViewDocumentos.PreviewFieldName = "Gd_Pisam_Reporte_Errores_Editable"
        '
        'toProveedor
        '
        Me.toProveedor.Caption = "Sucursal"
        Me.toProveedor.FieldName = "Sucursal"
        Me.toProveedor.Name = "toProveedor"
        Me.toProveedor.OptionsColumn.ReadOnly = True
        Me.toProveedor.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "Sucursal", "Sucursales: {0:0,0}")})
        Me.toProveedor.Visible = True
        Me.toProveedor.VisibleIndex = 0
        Me.toProveedor.Width = 90
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Fecha"
        Me.GridColumn1.FieldName = "Fecha"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 1
        Me.GridColumn1.Width = 68
        '
        'gcArchivosPDFEncontrados
        '
        Me.gcArchivosPDFEncontrados.Caption = "Archivos Encontrados"
        Me.gcArchivosPDFEncontrados.FieldName = "PDF"
        Me.gcArchivosPDFEncontrados.Name = "gcArchivosPDFEncontrados"
        Me.gcArchivosPDFEncontrados.OptionsColumn.ReadOnly = True
        Me.gcArchivosPDFEncontrados.Visible = True
        Me.gcArchivosPDFEncontrados.VisibleIndex = 2
        Me.gcArchivosPDFEncontrados.Width = 68
        '
        'gcArchivosPDFTotales
        '
        Me.gcArchivosPDFTotales.Caption = "Archivos Totales"
        Me.gcArchivosPDFTotales.FieldName = "PDFAII"
        Me.gcArchivosPDFTotales.Name = "gcArchivosPDFTotales"
        Me.gcArchivosPDFTotales.OptionsColumn.ReadOnly = True
        Me.gcArchivosPDFTotales.Visible = True
        Me.gcArchivosPDFTotales.VisibleIndex = 3
        Me.gcArchivosPDFTotales.Width = 68
        '
        'gcArchivosXMLEncontrados
        '
        Me.gcArchivosXMLEncontrados.Caption = "Archivos Encontrados"
        Me.gcArchivosXMLEncontrados.FieldName = "XML"
        Me.gcArchivosXMLEncontrados.Name = "gcArchivosXMLEncontrados"
        Me.gcArchivosXMLEncontrados.OptionsColumn.ReadOnly = True
        Me.gcArchivosXMLEncontrados.Visible = True
        Me.gcArchivosXMLEncontrados.VisibleIndex = 4
        Me.gcArchivosXMLEncontrados.Width = 94
        '
        'gcArchivosXMLTotales
        '
        Me.gcArchivosXMLTotales.Caption = "XMLAII"
        Me.gcArchivosXMLTotales.FieldName = "XMLAII"
        Me.gcArchivosXMLTotales.Name = "gcArchivosXMLTotales"
        Me.gcArchivosXMLTotales.OptionsColumn.ReadOnly = True
        Me.gcArchivosXMLTotales.Visible = True
        Me.gcArchivosXMLTotales.VisibleIndex = 5
        Me.gcArchivosXMLTotales.Width = 63
        '
        'gcImagenesEncontradas
        '
        Me.gcImagenesEncontradas.Caption = "IMG"
        Me.gcImagenesEncontradas.FieldName = "IMG"
        Me.gcImagenesEncontradas.Name = "gcImagenesEncontradas"
        Me.gcImagenesEncontradas.OptionsColumn.ReadOnly = True
        Me.gcImagenesEncontradas.Visible = True
        Me.gcImagenesEncontradas.VisibleIndex = 6
        Me.gcImagenesEncontradas.Width = 63
        '
        'gcImagenesTotales
        '
        Me.gcImagenesTotales.Caption = "IMGAII"
        Me.gcImagenesTotales.FieldName = "IMGAII"
        Me.gcImagenesTotales.Name = "gcImagenesTotales"
        Me.gcImagenesTotales.Visible = True
        Me.gcImagenesTotales.VisibleIndex = 7
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "Registros"
        Me.GridColumn11.DisplayFormat.FormatString = "n0"
        Me.GridColumn11.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn11.FieldName = "Registros"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Registros", "Suma={0:n0}")})
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 8
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "Folder"
        Me.GridColumn10.FieldName = "Folder"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 9
        '
        'GridColumn2
        '
        Me.GridColumn2.Caption = "Procesados"
        Me.GridColumn2.DisplayFormat.FormatString = "n0"
        Me.GridColumn2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn2.FieldName = "Procesados"
        Me.GridColumn2.Name = "GridColumn2"
        Me.GridColumn2.OptionsColumn.ReadOnly = True
        Me.GridColumn2.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Procesados", "Suma={0:n0}")})
        Me.GridColumn2.Visible = True
        Me.GridColumn2.VisibleIndex = 10
        Me.GridColumn2.Width = 63
        '
        'GridColumn3
        '
        Me.GridColumn3.Caption = StringLookup.a(1663635224)
        Me.GridColumn3.DisplayFormat.FormatString = "n0"
        Me.GridColumn3.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn3.FieldName = StringLookup.a(1663635224)
        Me.GridColumn3.Name = StringLookup.a(1663664742)
        Me.GridColumn3.OptionsColumn.ReadOnly = True
        Me.GridColumn3.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, StringLookup.a(1663635224), StringLookup.a(1663650861))})
        Me.GridColumn3.UnboundType = DevExpress.Data.UnboundColumnType.[Decimal]
        Me.GridColumn3.Visible = True
        Me.GridColumn3.VisibleIndex = 11
        Me.GridColumn3.Width = 63
        '
        'GridColumn4
        '
        Me.GridColumn4.Caption = "Reporte de diagnóstico"
        Me.GridColumn4.ColumnEdit = Me.RepositoryItemCheckEdit1
        Me.GridColumn4.FieldName = "Proveedor_Error_Problema"
        Me.GridColumn4.MaxWidth = 60
        Me.GridColumn4.MinWidth = 60
        Me.GridColumn4.Name = "GridColumn4"
        Me.GridColumn4.OptionsColumn.ReadOnly = True
        Me.GridColumn4.UnboundType = DevExpress.Data.UnboundColumnType.[Boolean]
        Me.GridColumn4.Width = 60
        '
        'RepositoryItemCheckEdit1
        '
        Me.RepositoryItemCheckEdit1.AutoHeight = False
        Me.RepositoryItemCheckEdit1.CheckStyle = CType(-1, DevExpress.XtraEditors.Controls.CheckStyles)
        Me.RepositoryItemCheckEdit1.DisplayValueChecked = "Si"
        Me.RepositoryItemCheckEdit1.DisplayValueUnchecked = "No"
        Me.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1"
        '
        'gcEstadosDeErroresEnRevision
        '
        Me.gcEstadosDeErroresEnRevision.Caption = "Diagnóstico"
        Me.gcEstadosDeErroresEnRevision.ColumnEdit = Me.RepositoryItemMemoEdit1
        Me.gcEstadosDeErroresEnRevision.FieldName = "Gd_Pisam_Reporte_Errores_Editable"
        Me.gcEstadosDeErroresEnRevision.Name = "gcEstadosDeErroresEnRevision"
        Me.gcEstadosDeErroresEnRevision.OptionsColumn.ReadOnly = True
        Me.gcEstadosDeErroresEnRevision.Visible = True
        Me.gcEstadosDeErroresEnRevision.VisibleIndex = 12
        Me.gcEstadosDeErroresEnRevision.Width = 110
        '
        'RepositoryItemMemoEdit1
        '
        Me.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1"
        '
        'gcDestinatarioSurte
        '
        Me.gcDestinatarioSurte.Caption = "Destinatario"
        Me.gcDestinatarioSurte.FieldName = "Destinatario"
        Me.gcDestinatarioSurte.Name = "gcDestinatarioSurte"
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
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        '
        'RepositoryItemCheckEdit4
        '
        Me.RepositoryItemCheckEdit4.AutoHeight = False
        Me.RepositoryItemCheckEdit4.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit4.Name = "RepositoryItemCheckEdit4"
        '
        'RepositoryItemCheckEdit5
        '
        Me.RepositoryItemCheckEdit5.AutoHeight = False
        Me.RepositoryItemCheckEdit5.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit5.Name = "RepositoryItemCheckEdit5"
        '
        'RepositoryItemCheckEdit6
        '
        Me.RepositoryItemCheckEdit6.AutoHeight = False
        Me.RepositoryItemCheckEdit6.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit6.Name = "RepositoryItemCheckEdit6"
        '
        'RepositoryItemCheckEdit7
        '
        Me.RepositoryItemCheckEdit7.AutoHeight = False
        Me.RepositoryItemCheckEdit7.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit7.Name = "RepositoryItemCheckEdit7"
        '
        'RepositoryItemCheckEdit8
        '
        Me.RepositoryItemCheckEdit8.AutoHeight = False
        Me.RepositoryItemCheckEdit8.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit8.Name = StringLookup.a(1663671317)
        '
        'RepositoryItemTextEdit1
        '
        Me.RepositoryItemTextEdit1.AutoHeight = False
        Me.RepositoryItemTextEdit1.DisplayFormat.FormatString = "Suma={0:n0}"
        Me.RepositoryItemTextEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.RepositoryItemTextEdit1.Name = "RepositoryItemTextEdit1"
        '
        'efFechaInicio
        '
        Me.efFechaInicio.EditValue = Nothing
        Me.efFechaInicio.Location = New System.Drawing.Point(147, 12)
        Me.efFechaInicio.MenuManager = Me.RibbonControl
        Me.efFechaInicio.Name = "efFechaInicio"
        Me.efFechaInicio.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.efFechaInicio.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.efFechaInicio.Properties.Mask.EditMask = String.Empty
        Me.efFechaInicio.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.efFechaInicio.Size = New System.Drawing.Size(241, 20)
        Me.efFechaInicio.StyleController = Me.btnControlDeformacion
        ToolTipTitleItem4.Text = StringLookup.a(1663671640)
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "Selecciona la fecha inicial para la carga de documentos"
        ToolTipTitleItem3.LeftIndent = 6
        ToolTipTitleItem3.Text = ". "
        SuperToolTip3.Items.Add(ToolTipTitleItem4)
        SuperToolTip3.Items.Add(ToolTipItem2)
        SuperToolTip3.Items.Add(ToolTipTitleItem3)
        Me.efFechaInicio.SuperTip = SuperToolTip3
        Me.efFechaInicio.TabIndex = 19
        '
        'DateEdit1
        '
        Me.DateEdit1.EditValue = Nothing
        Me.DateEdit1.Location = New System.Drawing.Point(527, 12)
        Me.DateEdit1.MenuManager = Me.RibbonControl
        Me.DateEdit1.Name = "DateEdit1"
        Me.DateEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.DateEdit1.Properties.Mask.EditMask = String.Empty
        Me.DateEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None
        Me.DateEdit1.Size = New System.Drawing.Size(241, 20)
        Me.DateEdit1.StyleController = Me.btnControlDeformacion
        ToolTipTitleItem6.Text = StringLookup.a(1663671768)
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "Selecciona la fecha final para la carga de documentos"
        ToolTipTitleItem5.LeftIndent = 6
        ToolTipTitleItem5.Text = ". "
        SuperToolTip1.Items.Add(ToolTipTitleItem6)
        SuperToolTip1.Items.Add(ToolTipItem3)
        SuperToolTip1.Items.Add(ToolTipTitleItem5)
        Me.DateEdit1.SuperTip = SuperToolTip1
        Me.DateEdit1.TabIndex = 20
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.efItemLayoutDestinatarioSurte, Me.LayoutControlItem1, Me.efItemLayoutIdDoctoPisam, Me.efItemLayoutSubirAPisamsinFactura, Me.EmptySpaceItem1, Me.EmptySpaceItem2, Me.efItemLayoutFacturas, Me.efItemLayoutRemisiones, Me.efItemLayoutFuentesDePago})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(780, 449)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'efItemLayoutDestinatarioSurte
        '
        Me.efItemLayoutDestinatarioSurte.Control = Me.gridCargarDocumentos
        Me.efItemLayoutDestinatarioSurte.CustomizationFormText = "efItemLayoutDestinatarioSurte"
        Me.efItemLayoutDestinatarioSurte.Location = New System.Drawing.Point(0, 151)
        Me.efItemLayoutDestinatarioSurte.Name = "efItemLayoutDestinatarioSurte"
        Me.efItemLayoutDestinatarioSurte.Size = New System.Drawing.Size(760, 278)
        Me.efItemLayoutDestinatarioSurte.TextSize = New System.Drawing.Size(0, 0)
        Me.efItemLayoutDestinatarioSurte.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LayoutControlItem1.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseFont = True
        Me.LayoutControlItem1.AppearanceItemCaption.Options.UseForeColor = True
        Me.LayoutControlItem1.Control = Me.efFechaInicio
        Me.LayoutControlItem1.CustomizationFormText = "Del | Fechas de Busqueda Factura"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.Name = "Del | Fechas de Busqueda Factura"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(380, 24)
        Me.LayoutControlItem1.Text = "Del | Fechas de Cargas de Documentos"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(132, 13)
        '
        'efItemLayoutIdDoctoPisam
        '
        Me.efItemLayoutIdDoctoPisam.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.efItemLayoutIdDoctoPisam.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.efItemLayoutIdDoctoPisam.AppearanceItemCaption.Options.UseFont = True
        Me.efItemLayoutIdDoctoPisam.AppearanceItemCaption.Options.UseForeColor = True
        Me.efItemLayoutIdDoctoPisam.Control = Me.DateEdit1
        Me.efItemLayoutIdDoctoPisam.CustomizationFormText = "Al | Fechas de Cargas de Documentos"
        Me.efItemLayoutIdDoctoPisam.Location = New System.Drawing.Point(380, 0)
        Me.efItemLayoutIdDoctoPisam.Name = "Al | Fechas de Busqueda Factura"
        Me.efItemLayoutIdDoctoPisam.Size = New System.Drawing.Size(380, 24)
        Me.efItemLayoutIdDoctoPisam.Text = "Al | Fechas de Cargas de Documentos"
        Me.efItemLayoutIdDoctoPisam.TextSize = New System.Drawing.Size(132, 13)
        '
        'efItemLayoutSubirAPisamsinFactura
        '
        Me.efItemLayoutSubirAPisamsinFactura.Control = Me.tgGrupoCreditosNotas
        Me.efItemLayoutSubirAPisamsinFactura.CustomizationFormText = "Por Factura"
        Me.efItemLayoutSubirAPisamsinFactura.Location = New System.Drawing.Point(0, 95)
        Me.efItemLayoutSubirAPisamsinFactura.Name = "Por Factura"
        Me.efItemLayoutSubirAPisamsinFactura.Size = New System.Drawing.Size(760, 56)
        Me.efItemLayoutSubirAPisamsinFactura.TextSize = New System.Drawing.Size(0, 0)
        Me.efItemLayoutSubirAPisamsinFactura.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(190, 72)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(190, 23)
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(380, 72)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(380, 23)
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'efItemLayoutFacturas
        '
        Me.efItemLayoutFacturas.Control = Me.chSubirAPisamsinFactura
        Me.efItemLayoutFacturas.CustomizationFormText = "Facturas | Proveedores Alta"
        Me.efItemLayoutFacturas.Location = New System.Drawing.Point(0, 72)
        Me.efItemLayoutFacturas.Name = "Facturas | Proveedores Alta"
        Me.efItemLayoutFacturas.Size = New System.Drawing.Size(190, 23)
        Me.efItemLayoutFacturas.TextSize = New System.Drawing.Size(0, 0)
        Me.efItemLayoutFacturas.TextVisible = False
        '
        'efItemLayoutRemisiones
        '
        Me.efItemLayoutRemisiones.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.efItemLayoutRemisiones.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.efItemLayoutRemisiones.AppearanceItemCaption.Options.UseFont = True
        Me.efItemLayoutRemisiones.AppearanceItemCaption.Options.UseForeColor = True
        Me.efItemLayoutRemisiones.Control = Me.tePisamIdDocto
        Me.efItemLayoutRemisiones.Location = New System.Drawing.Point(0, 48)
        Me.efItemLayoutRemisiones.Name = "Remisiones | Facturas Proveedor Baja"
        Me.efItemLayoutRemisiones.Size = New System.Drawing.Size(760, 24)
        Me.efItemLayoutRemisiones.Text = "Documentos a Cargar"
        Me.efItemLayoutRemisiones.TextSize = New System.Drawing.Size(132, 13)
        '
        'efItemLayoutFuentesDePago
        '
        Me.efItemLayoutFuentesDePago.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.efItemLayoutFuentesDePago.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red
        Me.efItemLayoutFuentesDePago.AppearanceItemCaption.Options.UseFont = True
        Me.efItemLayoutFuentesDePago.AppearanceItemCaption.Options.UseForeColor = True
        Me.efItemLayoutFuentesDePago.Control = Me.toDestinatarioSurte
        Me.efItemLayoutFuentesDePago.Location = New System.Drawing.Point(0, 24)
        Me.efItemLayoutFuentesDePago.Name = "efItemLayoutFuentesDePago"
        Me.efItemLayoutFuentesDePago.Size = New System.Drawing.Size(760, 24)
        Me.efItemLayoutFuentesDePago.Text = "Destinatario responsable"
        Me.efItemLayoutFuentesDePago.TextSize = New System.Drawing.Size(132, 13)
        '
        'btnMostrarAnunciosVentanasFlotantes
        '
        Me.btnMostrarAnunciosVentanasFlotantes.Text = StringLookup.a(1663676706)
        Me.btnMostrarAnunciosVentanasFlotantes.Visible = True
        '
        'BookExportForm2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(780, 610)
        Me.DescripcionFormulario = "Permite cargar completamente los documentos que requiere cada proveedor para prep" &
    "ararlos en la revision"
        Me.FechaCreacionFormulario = New Date(2019, 5, 15, 18, 1, 55, 0)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.Name = "CargaDocumentos_Modificada"
        Me.ProgramadorAutor = "Mario Torres"
        Me.Text = "Proveedores"
        Me.Controls.SetChildIndex(Me.RibbonControl, 0)
        Me.Controls.SetChildIndex(Me.ClientPanel, 0)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnControlDeformacion, System.ComponentModel.ISupportInitialize).EndInit()
        Me.btnControlDeformacion.ResumeLayout(False)
        CType(Me.toDestinatarioSurte.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tePisamIdDocto.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chSubirAPisamsinFactura.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tgGrupoCreditosNotas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tgGrupoCreditosNotas.ResumeLayout(False)
        CType(Me.chFacturas.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chRemisiones.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chNotasDeCargo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chFuentesDePago.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chOtros.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chComprobanteDePago.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridCargarDocumentos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnGridViewDocumentos, System.ComponentModel.ISupportInitialize).EndInit()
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
        CType(Me.efFechaInicio.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.efFechaInicio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.efItemLayoutDestinatarioSurte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.efItemLayoutIdDoctoPisam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.efItemLayoutSubirAPisamsinFactura, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.efItemLayoutFacturas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.efItemLayoutRemisiones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.efItemLayoutFuentesDePago, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
