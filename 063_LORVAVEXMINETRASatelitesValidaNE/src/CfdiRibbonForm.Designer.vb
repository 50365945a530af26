Partial Public NotInheritable Class CfdiRibbonForm
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim gridLevelNode1 As DevExpress.XtraGrid.GridLevelNode = New DevExpress.XtraGrid.GridLevelNode()
        Dim superToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem1 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem1 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem2 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip2 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem3 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem2 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem2 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem4 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip3 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem5 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem3 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem3 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem6 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip4 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem7 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem4 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem4 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem8 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip5 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem9 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem5 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipTitleItem10 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip6 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem11 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem6 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem5 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem12 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim superToolTip7 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim toolTipTitleItem13 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim toolTipItem7 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Dim toolTipSeparatorItem6 As DevExpress.Utils.ToolTipSeparatorItem = New DevExpress.Utils.ToolTipSeparatorItem()
        Dim toolTipTitleItem14 As DevExpress.Utils.ToolTipTitleItem = New DevExpress.Utils.ToolTipTitleItem()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CfdiRibbonForm))
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.clmTipo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmMensaje = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmCodigo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmArchivo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmFecha = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmNombre = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmIdentificador = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmTotal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmTotal2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit2 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView3 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn23 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn24 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn25 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn26 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn38 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn115 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmFechaListados = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmNumeroComprobante = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmEstablecimiento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmTotal1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn28 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmCliente = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn30 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmImpresion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmValidado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.clmCodigoError = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmEstado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmLinea = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmRazonSocial = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmTipoRegistro = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmEstablecimientoSRI = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmDescuento = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmDetalle = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmValidaciones = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmProcesado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmAutorizado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmCuenta = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmTipoComprobante = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.clmNumComprobante = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.LayoutView1 = New DevExpress.XtraGrid.Views.Layout.LayoutView()
        Me.LayoutViewColumn1 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField1 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn2 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField2 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn3 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField3 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn10 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField10 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn4 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField4 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn5 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField5 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn6 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField6 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn7 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField7 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn8 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField8 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn9 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField9 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewCard1 = New DevExpress.XtraGrid.Views.Layout.LayoutViewCard()
        Me.AdvBandedGridView1 = New DevExpress.XtraGrid.Views.BandedGrid.AdvBandedGridView()
        Me.GridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.BandedGridColumn9 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn10 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn11 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn12 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn13 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn14 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn15 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn16 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn17 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridView1 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridBand1 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.BandedGridColumn1 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn2 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn3 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn4 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn5 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn6 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn7 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn8 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn18 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn1_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn2_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn3_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn4_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn5_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn6_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8_ = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImageList4 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.RepositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.ImageList1 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.rpgComprobantes = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnDescargarXML = New DevExpress.XtraBars.BarButtonItem()
        Me.btnGenerarListado = New DevExpress.XtraBars.BarButtonItem()
        Me.btnSubirXML = New DevExpress.XtraBars.BarButtonItem()
        Me.btnRunValidator = New DevExpress.XtraBars.BarButtonItem()
        Me.btnDescargarXML1 = New DevExpress.XtraBars.BarButtonItem()
        Me.btnCopy1 = New DevExpress.XtraBars.BarButtonItem()
        Me.btnGenerarBase = New DevExpress.XtraBars.BarButtonItem()
        Me.btnGuardarRespuestas = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnSucursales = New DevExpress.XtraBars.BarButtonItem()
        Me.btnBuscar = New DevExpress.XtraBars.BarButtonItem()
        Me.btnAutorizar1 = New DevExpress.XtraBars.BarButtonItem()
        Me.btnBorrar = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup7 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnOpciones = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup6 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnPrint = New DevExpress.XtraBars.BarSubItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnGenerar = New DevExpress.XtraBars.BarButtonItem()
        Me.btnEnviar = New DevExpress.XtraBars.BarButtonItem()
        Me.btnHerramientas = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup4 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnTipoComprobantes = New DevExpress.XtraBars.BarButtonItem()
        Me.btnUsuarios = New DevExpress.XtraBars.BarButtonItem()
        Me.btnCargarXMLsProveedores = New DevExpress.XtraBars.BarButtonItem()
        Me.btnPersonas = New DevExpress.XtraBars.BarButtonItem()
        Me.btnItems = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageList3 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.ComboBox = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl4 = New DevExpress.XtraEditors.LabelControl()
        Me.nudPeriodo = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.SimpleButton2 = New DevExpress.XtraEditors.SimpleButton()
        Me.btnEliminar = New DevExpress.XtraBars.BarButtonItem()
        Me.xpcProgress1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.GridControl2 = New DevExpress.XtraGrid.GridControl()
        Me.GridView4 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ProgressPanel1 = New DevExpress.XtraWaitForm.ProgressPanel()
        Me.SplashScreenManager2 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewCard1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdvBandedGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BandedGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageList4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageList3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.ComboBox.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudPeriodo.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnDescargarXML, Me.btnGenerarListado, Me.btnSubirXML, Me.btnRunValidator, Me.btnGenerar, Me.btnEnviar, Me.btnAutorizar1, Me.btnBuscar, Me.btnHerramientas, Me.btnTipoComprobantes, Me.btnUsuarios, Me.btnOpciones, Me.btnPersonas, Me.btnDescargarXML1, Me.btnPrint, Me.btnCargarXMLsProveedores, Me.btnItems, Me.btnSucursales, Me.btnCopy1, Me.btnBorrar, Me.btnGenerarBase, Me.btnGuardarRespuestas})
        Me.RibbonControl.LargeImages = Me.ImageList3
        Me.RibbonControl.MaxItemId = 35
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.rpgComprobantes})
        Me.RibbonControl.Size = New System.Drawing.Size(1182, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ProgressPanel1)
        Me.ClientPanel.Controls.Add(Me.GridControl2)
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Controls.Add(Me.xpcProgress1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1182, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "Ok.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "Error.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "Warning.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Info.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "Modify.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "barra_carga.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(6, "procesando.gif")
        Me.GeneralSmallImageCollection.Images.SetKeyName(7, "Barra_Delimitadora.png")
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.clmTipo, Me.clmMensaje, Me.clmCodigo, Me.clmArchivo, Me.GridColumn1, Me.clmFecha, Me.clmNombre, Me.clmIdentificador, Me.clmTotal, Me.clmTotal2})
        Me.GridView1.CustomizationFormBounds = New System.Drawing.Rectangle(795, 278, 260, 232)
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        '
        'clmTipo
        '
        Me.clmTipo.Caption = "Tipo"
        Me.clmTipo.FieldName = "Tipo"
        Me.clmTipo.Name = "clmTipo"
        Me.clmTipo.OptionsColumn.AllowEdit = False
        Me.clmTipo.Visible = True
        Me.clmTipo.VisibleIndex = 0
        '
        'clmMensaje
        '
        Me.clmMensaje.Caption = "Archivo"
        Me.clmMensaje.FieldName = "Tipo"
        Me.clmMensaje.Name = "clmMensaje"
        Me.clmMensaje.OptionsColumn.AllowEdit = False
        '
        'clmCodigo
        '
        Me.clmCodigo.Caption = "Código"
        Me.clmCodigo.FieldName = "Codigo"
        Me.clmCodigo.Name = "clmCodigo"
        Me.clmCodigo.OptionsColumn.AllowEdit = False
        '
        'clmArchivo
        '
        Me.clmArchivo.Caption = "Archivo"
        Me.clmArchivo.FieldName = "Archivo"
        Me.clmArchivo.Name = "clmArchivo"
        Me.clmArchivo.OptionsColumn.AllowEdit = False
        Me.clmArchivo.Visible = True
        Me.clmArchivo.VisibleIndex = 1
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Mensaje"
        Me.GridColumn1.FieldName = "Mensaje"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 2
        '
        'clmFecha
        '
        Me.clmFecha.Caption = "Fecha"
        Me.clmFecha.FieldName = "FechaEmision"
        Me.clmFecha.Name = "clmFecha"
        Me.clmFecha.OptionsColumn.AllowEdit = False
        Me.clmFecha.Visible = True
        Me.clmFecha.VisibleIndex = 3
        '
        'clmNombre
        '
        Me.clmNombre.Caption = "Nombre"
        Me.clmNombre.FieldName = "Nombre_Cliente"
        Me.clmNombre.Name = "clmNombre"
        Me.clmNombre.OptionsColumn.AllowEdit = False
        Me.clmNombre.Visible = True
        Me.clmNombre.VisibleIndex = 4
        '
        'clmIdentificador
        '
        Me.clmIdentificador.Caption = "Identificador"
        Me.clmIdentificador.FieldName = "RUC_Cliente"
        Me.clmIdentificador.Name = "clmIdentificador"
        Me.clmIdentificador.OptionsColumn.AllowEdit = False
        '
        'clmTotal
        '
        Me.clmTotal.Caption = "Total Sin IVA"
        Me.clmTotal.FieldName = "TotalSinImpuestos"
        Me.clmTotal.Name = "clmTotal"
        Me.clmTotal.OptionsColumn.AllowEdit = False
        Me.clmTotal.Visible = True
        Me.clmTotal.VisibleIndex = 5
        '
        'clmTotal2
        '
        Me.clmTotal2.Caption = "P.V.P."
        Me.clmTotal2.DisplayFormat.FormatString = "{0:c}"
        Me.clmTotal2.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.clmTotal2.FieldName = "Total"
        Me.clmTotal2.Name = "clmTotal2"
        Me.clmTotal2.OptionsColumn.AllowEdit = False
        Me.clmTotal2.Visible = True
        Me.clmTotal2.VisibleIndex = 6
        '
        'RepositoryItemCheckEdit2
        '
        Me.RepositoryItemCheckEdit2.AutoHeight = False
        Me.RepositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit2.ImageOptions.ImageChecked = ImageResources.ok
        Me.RepositoryItemCheckEdit2.Name = "RepositoryItemCheckEdit2"
        '
        'GridControl1
        '
        Me.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill
        gridLevelNode1.LevelTemplate = Me.GridView1
        gridLevelNode1.RelationName = "Detail"
        Me.GridControl1.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {gridLevelNode1})
        Me.GridControl1.Location = New System.Drawing.Point(0, 39)
        Me.GridControl1.MainView = Me.GridView3
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemCheckEdit4})
        Me.GridControl1.Size = New System.Drawing.Size(1182, 379)
        Me.GridControl1.TabIndex = 1
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.AdvBandedGridView1, Me.BandedGridView1, Me.LayoutView1, Me.GridView3, Me.GridView2, Me.GridView1})
        '
        'GridView3
        '
        Me.GridView3.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn23, Me.GridColumn24, Me.GridColumn25, Me.GridColumn26, Me.GridColumn38, Me.GridColumn115, Me.clmFechaListados, Me.clmNumeroComprobante, Me.clmEstablecimiento, Me.clmTotal1, Me.GridColumn28, Me.clmCliente, Me.GridColumn30, Me.clmImpresion, Me.clmValidado, Me.clmCodigoError, Me.clmEstado, Me.clmLinea, Me.clmRazonSocial, Me.clmTipoRegistro, Me.clmEstablecimientoSRI, Me.clmDescuento, Me.clmDetalle, Me.clmValidaciones, Me.clmProcesado, Me.clmAutorizado, Me.clmCuenta, Me.clmTipoComprobante, Me.clmNumComprobante})
        Me.GridView3.GridControl = Me.GridControl1
        Me.GridView3.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Procesado", Me.clmProcesado, ""), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", Me.clmNumeroComprobante, "{0:c}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", Me.clmTotal1, "{0:c}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total_Retenciones", Me.GridColumn28, "{0:c}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Comision", Me.clmCliente, "{0:c}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "owner", Me.GridColumn30, "{0:c}")})
        Me.GridView3.Name = "GridView3"
        Me.GridView3.OptionsView.ShowFooter = True
        '
        'GridColumn23
        '
        Me.GridColumn23.Caption = "NUMERO"
        Me.GridColumn23.FieldName = "NUMERO"
        Me.GridColumn23.Name = "GridColumn23"
        Me.GridColumn23.Visible = True
        Me.GridColumn23.VisibleIndex = 0
        Me.GridColumn23.Width = 49
        '
        'GridColumn24
        '
        Me.GridColumn24.Caption = "Nombre"
        Me.GridColumn24.FieldName = "Nombre_Cliente"
        Me.GridColumn24.Name = "GridColumn24"
        Me.GridColumn24.OptionsColumn.AllowEdit = False
        Me.GridColumn24.OptionsColumn.ReadOnly = True
        Me.GridColumn24.Visible = True
        Me.GridColumn24.VisibleIndex = 1
        Me.GridColumn24.Width = 49
        '
        'GridColumn25
        '
        Me.GridColumn25.Caption = "Total Sin IVA"
        Me.GridColumn25.FieldName = "TotalSinImpuestos"
        Me.GridColumn25.Name = "GridColumn25"
        Me.GridColumn25.OptionsColumn.AllowEdit = False
        Me.GridColumn25.OptionsColumn.ReadOnly = True
        Me.GridColumn25.Visible = True
        Me.GridColumn25.VisibleIndex = 2
        Me.GridColumn25.Width = 49
        '
        'GridColumn26
        '
        Me.GridColumn26.Caption = "Cociente"
        Me.GridColumn26.FieldName = "TotalSinImpuestos"
        Me.GridColumn26.Name = "GridColumn26"
        Me.GridColumn26.OptionsColumn.AllowEdit = False
        Me.GridColumn26.OptionsColumn.ReadOnly = True
        Me.GridColumn26.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumn26.Visible = True
        Me.GridColumn26.VisibleIndex = 3
        Me.GridColumn26.Width = 49
        '
        'GridColumn38
        '
        Me.GridColumn38.Caption = "Monto No Objeto Iva"
        Me.GridColumn38.FieldName = "Monto_No_Objeto_Iva"
        Me.GridColumn38.Name = "GridColumn38"
        Me.GridColumn38.OptionsColumn.AllowEdit = False
        Me.GridColumn38.OptionsColumn.ReadOnly = True
        Me.GridColumn38.Visible = True
        Me.GridColumn38.VisibleIndex = 4
        Me.GridColumn38.Width = 49
        '
        'GridColumn115
        '
        Me.GridColumn115.Caption = "Monto Exento Iva"
        Me.GridColumn115.FieldName = "Monto_Exento_Iva"
        Me.GridColumn115.Name = "GridColumn115"
        Me.GridColumn115.OptionsColumn.AllowEdit = False
        Me.GridColumn115.OptionsColumn.ReadOnly = True
        Me.GridColumn115.Visible = True
        Me.GridColumn115.VisibleIndex = 5
        Me.GridColumn115.Width = 49
        '
        'clmFechaListados
        '
        Me.clmFechaListados.Caption = "Adicional"
        Me.clmFechaListados.FieldName = "Adicional"
        Me.clmFechaListados.Name = "clmFechaListados"
        Me.clmFechaListados.OptionsColumn.AllowEdit = False
        Me.clmFechaListados.OptionsColumn.ReadOnly = True
        Me.clmFechaListados.Visible = True
        Me.clmFechaListados.VisibleIndex = 6
        Me.clmFechaListados.Width = 63
        '
        'clmNumeroComprobante
        '
        Me.clmNumeroComprobante.Caption = "Total"
        Me.clmNumeroComprobante.DisplayFormat.FormatString = "{0:c}"
        Me.clmNumeroComprobante.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.clmNumeroComprobante.FieldName = "Total"
        Me.clmNumeroComprobante.Name = "clmNumeroComprobante"
        Me.clmNumeroComprobante.OptionsColumn.AllowEdit = False
        Me.clmNumeroComprobante.OptionsColumn.ReadOnly = True
        Me.clmNumeroComprobante.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:c}")})
        Me.clmNumeroComprobante.Visible = True
        Me.clmNumeroComprobante.VisibleIndex = 7
        Me.clmNumeroComprobante.Width = 49
        '
        'clmEstablecimiento
        '
        Me.clmEstablecimiento.Caption = "ISD"
        Me.clmEstablecimiento.DisplayFormat.FormatString = "{0:c}"
        Me.clmEstablecimiento.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.clmEstablecimiento.FieldName = "ISD"
        Me.clmEstablecimiento.Name = "clmEstablecimiento"
        Me.clmEstablecimiento.OptionsColumn.AllowEdit = False
        Me.clmEstablecimiento.OptionsColumn.ReadOnly = True
        Me.clmEstablecimiento.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ISD", "{0:c}")})
        Me.clmEstablecimiento.Visible = True
        Me.clmEstablecimiento.VisibleIndex = 8
        Me.clmEstablecimiento.Width = 49
        '
        'clmTotal1
        '
        Me.clmTotal1.Caption = "I.V.A."
        Me.clmTotal1.DisplayFormat.FormatString = "{0:c}"
        Me.clmTotal1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.clmTotal1.FieldName = "Iva"
        Me.clmTotal1.Name = "clmTotal1"
        Me.clmTotal1.OptionsColumn.AllowEdit = False
        Me.clmTotal1.OptionsColumn.ReadOnly = True
        Me.clmTotal1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", "{0:c}")})
        Me.clmTotal1.Visible = True
        Me.clmTotal1.VisibleIndex = 9
        Me.clmTotal1.Width = 49
        '
        'GridColumn28
        '
        Me.GridColumn28.Caption = "Retenciones"
        Me.GridColumn28.DisplayFormat.FormatString = "{0:c}"
        Me.GridColumn28.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn28.FieldName = "Total_Retenciones"
        Me.GridColumn28.Name = "GridColumn28"
        Me.GridColumn28.OptionsColumn.AllowEdit = False
        Me.GridColumn28.OptionsColumn.ReadOnly = True
        Me.GridColumn28.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total_Retenciones", "{0:c}")})
        Me.GridColumn28.Width = 59
        '
        'clmCliente
        '
        Me.clmCliente.Caption = "Comision"
        Me.clmCliente.DisplayFormat.FormatString = "{0:c}"
        Me.clmCliente.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.clmCliente.FieldName = "Comision"
        Me.clmCliente.Name = "clmCliente"
        Me.clmCliente.OptionsColumn.AllowEdit = False
        Me.clmCliente.OptionsColumn.ReadOnly = True
        Me.clmCliente.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Comision", "{0:c}")})
        Me.clmCliente.Width = 59
        '
        'GridColumn30
        '
        Me.GridColumn30.Caption = "owner"
        Me.GridColumn30.DisplayFormat.FormatString = "{0:c}"
        Me.GridColumn30.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn30.FieldName = "owner"
        Me.GridColumn30.Name = "GridColumn30"
        Me.GridColumn30.OptionsColumn.AllowEdit = False
        Me.GridColumn30.OptionsColumn.ReadOnly = True
        Me.GridColumn30.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "owner", "{0:c}")})
        Me.GridColumn30.Visible = True
        Me.GridColumn30.VisibleIndex = 10
        Me.GridColumn30.Width = 49
        '
        'clmImpresion
        '
        Me.clmImpresion.AppearanceHeader.Options.UseTextOptions = True
        Me.clmImpresion.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.clmImpresion.Caption = "Impresión"
        Me.clmImpresion.FieldName = "Impresion"
        Me.clmImpresion.Name = "clmImpresion"
        Me.clmImpresion.OptionsColumn.AllowEdit = False
        Me.clmImpresion.OptionsColumn.ReadOnly = True
        Me.clmImpresion.Visible = True
        Me.clmImpresion.VisibleIndex = 11
        Me.clmImpresion.Width = 42
        '
        'clmValidado
        '
        Me.clmValidado.Caption = "Validado"
        Me.clmValidado.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.clmValidado.FieldName = "Validado"
        Me.clmValidado.Name = "clmValidado"
        Me.clmValidado.OptionsColumn.AllowEdit = False
        Me.clmValidado.OptionsColumn.ReadOnly = True
        Me.clmValidado.Visible = True
        Me.clmValidado.VisibleIndex = 15
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style16
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageChecked = ImageResources.ok_16
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        Me.RepositoryItemCheckEdit3.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Grayed
        '
        'clmCodigoError
        '
        Me.clmCodigoError.Caption = "Código"
        Me.clmCodigoError.FieldName = "CodigoError"
        Me.clmCodigoError.Name = "clmCodigoError"
        Me.clmCodigoError.Width = 30
        '
        'clmEstado
        '
        Me.clmEstado.Caption = "Estado_SRI"
        Me.clmEstado.FieldName = "Estado_SRI"
        Me.clmEstado.Name = "clmEstado"
        Me.clmEstado.Width = 50
        '
        'clmLinea
        '
        Me.clmLinea.Caption = "Línea"
        Me.clmLinea.FieldName = "Linea"
        Me.clmLinea.Name = "clmLinea"
        Me.clmLinea.OptionsColumn.AllowEdit = False
        Me.clmLinea.OptionsColumn.AllowShowHide = False
        Me.clmLinea.OptionsColumn.AllowSize = False
        Me.clmLinea.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.clmLinea.OptionsColumn.ReadOnly = True
        Me.clmLinea.Width = 30
        '
        'clmRazonSocial
        '
        Me.clmRazonSocial.Caption = "Razón_Social"
        Me.clmRazonSocial.FieldName = "Razon_Social"
        Me.clmRazonSocial.Name = "clmRazonSocial"
        Me.clmRazonSocial.OptionsColumn.AllowEdit = False
        Me.clmRazonSocial.OptionsColumn.ReadOnly = True
        Me.clmRazonSocial.ToolTip = "Razón social del emisor"
        Me.clmRazonSocial.Width = 59
        '
        'clmTipoRegistro
        '
        Me.clmTipoRegistro.Caption = "Tipo"
        Me.clmTipoRegistro.FieldName = "Tipo"
        Me.clmTipoRegistro.Name = "clmTipoRegistro"
        Me.clmTipoRegistro.OptionsColumn.AllowEdit = False
        Me.clmTipoRegistro.OptionsColumn.ReadOnly = True
        '
        'clmEstablecimientoSRI
        '
        Me.clmEstablecimientoSRI.Caption = "Establecimiento"
        Me.clmEstablecimientoSRI.FieldName = "Establecimiento"
        Me.clmEstablecimientoSRI.Name = "clmEstablecimientoSRI"
        Me.clmEstablecimientoSRI.OptionsColumn.AllowEdit = False
        Me.clmEstablecimientoSRI.OptionsColumn.ReadOnly = True
        Me.clmEstablecimientoSRI.Width = 50
        '
        'clmDescuento
        '
        Me.clmDescuento.Caption = "Descuento"
        Me.clmDescuento.DisplayFormat.FormatString = "{0:c}"
        Me.clmDescuento.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.clmDescuento.FieldName = "Descuento"
        Me.clmDescuento.Name = "clmDescuento"
        Me.clmDescuento.OptionsColumn.AllowEdit = False
        Me.clmDescuento.OptionsColumn.ReadOnly = True
        Me.clmDescuento.Width = 40
        '
        'clmDetalle
        '
        Me.clmDetalle.Caption = "Detalle"
        Me.clmDetalle.FieldName = "Detalle"
        Me.clmDetalle.Name = "clmDetalle"
        Me.clmDetalle.OptionsColumn.AllowEdit = False
        Me.clmDetalle.OptionsColumn.ReadOnly = True
        Me.clmDetalle.Width = 50
        '
        'clmValidaciones
        '
        Me.clmValidaciones.AppearanceHeader.Options.UseTextOptions = True
        Me.clmValidaciones.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.clmValidaciones.Caption = "Validaciones Procesadas"
        Me.clmValidaciones.FieldName = "Validaciones"
        Me.clmValidaciones.Name = "clmValidaciones"
        Me.clmValidaciones.OptionsColumn.AllowEdit = False
        Me.clmValidaciones.OptionsColumn.ReadOnly = True
        Me.clmValidaciones.UnboundType = DevExpress.Data.UnboundColumnType.[Integer]
        Me.clmValidaciones.Visible = True
        Me.clmValidaciones.VisibleIndex = 13
        Me.clmValidaciones.Width = 50
        '
        'clmProcesado
        '
        Me.clmProcesado.AppearanceHeader.Options.UseTextOptions = True
        Me.clmProcesado.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.clmProcesado.Caption = "Procesado"
        Me.clmProcesado.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.clmProcesado.FieldName = "Procesado"
        Me.clmProcesado.Name = "clmProcesado"
        Me.clmProcesado.OptionsColumn.AllowEdit = False
        Me.clmProcesado.OptionsColumn.ReadOnly = True
        Me.clmProcesado.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum)})
        Me.clmProcesado.Visible = True
        Me.clmProcesado.VisibleIndex = 12
        Me.clmProcesado.Width = 52
        '
        'clmAutorizado
        '
        Me.clmAutorizado.Caption = "Autorizado"
        Me.clmAutorizado.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.clmAutorizado.FieldName = "Autorizado"
        Me.clmAutorizado.Name = "clmAutorizado"
        Me.clmAutorizado.OptionsColumn.AllowEdit = False
        Me.clmAutorizado.OptionsColumn.ReadOnly = True
        Me.clmAutorizado.Visible = True
        Me.clmAutorizado.VisibleIndex = 14
        '
        'clmCuenta
        '
        Me.clmCuenta.Caption = "Accounts"
        Me.clmCuenta.FieldName = "Cuenta_Contable"
        Me.clmCuenta.Name = "clmCuenta"
        Me.clmCuenta.OptionsColumn.AllowEdit = False
        '
        'clmTipoComprobante
        '
        Me.clmTipoComprobante.Caption = "Tipo_Comprobante"
        Me.clmTipoComprobante.FieldName = "TipoComprobante"
        Me.clmTipoComprobante.Name = "clmTipoComprobante"
        Me.clmTipoComprobante.OptionsColumn.ReadOnly = True
        Me.clmTipoComprobante.Visible = True
        Me.clmTipoComprobante.VisibleIndex = 17
        '
        'clmNumComprobante
        '
        Me.clmNumComprobante.Caption = "Comprobante"
        Me.clmNumComprobante.FieldName = "Num_Comprobante"
        Me.clmNumComprobante.Name = "clmNumComprobante"
        Me.clmNumComprobante.OptionsColumn.AllowEdit = False
        Me.clmNumComprobante.Visible = True
        Me.clmNumComprobante.VisibleIndex = 16
        '
        'RepositoryItemCheckEdit4
        '
        Me.RepositoryItemCheckEdit4.AutoHeight = False
        Me.RepositoryItemCheckEdit4.Name = "RepositoryItemCheckEdit4"
        '
        'LayoutView1
        '
        Me.LayoutView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.LayoutViewColumn() {Me.LayoutViewColumn1, Me.LayoutViewColumn2, Me.LayoutViewColumn3, Me.LayoutViewColumn10, Me.LayoutViewColumn4, Me.LayoutViewColumn5, Me.LayoutViewColumn6, Me.LayoutViewColumn7, Me.LayoutViewColumn8, Me.LayoutViewColumn9})
        Me.LayoutView1.GridControl = Me.GridControl1
        Me.LayoutView1.Name = "LayoutView1"
        Me.LayoutView1.TemplateCard = Me.LayoutViewCard1
        '
        'LayoutViewColumn1
        '
        Me.LayoutViewColumn1.Caption = "Tipo"
        Me.LayoutViewColumn1.FieldName = "Tipo"
        Me.LayoutViewColumn1.LayoutViewField = Me.LayoutViewField1
        Me.LayoutViewColumn1.Name = "LayoutViewColumn1"
        Me.LayoutViewColumn1.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField1
        '
        Me.LayoutViewField1.EditorPreferredWidth = 141
        Me.LayoutViewField1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutViewField1.Name = "LayoutViewField_LayoutViewColumn1"
        Me.LayoutViewField1.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField1.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn2
        '
        Me.LayoutViewColumn2.Caption = "Archivo"
        Me.LayoutViewColumn2.FieldName = "Tipo"
        Me.LayoutViewColumn2.LayoutViewField = Me.LayoutViewField2
        Me.LayoutViewColumn2.Name = "LayoutViewColumn2"
        Me.LayoutViewColumn2.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField2
        '
        Me.LayoutViewField2.EditorPreferredWidth = 141
        Me.LayoutViewField2.Location = New System.Drawing.Point(0, 24)
        Me.LayoutViewField2.Name = "LayoutViewField_LayoutViewColumn2"
        Me.LayoutViewField2.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField2.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn3
        '
        Me.LayoutViewColumn3.Caption = "Código"
        Me.LayoutViewColumn3.FieldName = "Codigo"
        Me.LayoutViewColumn3.LayoutViewField = Me.LayoutViewField3
        Me.LayoutViewColumn3.Name = "LayoutViewColumn3"
        Me.LayoutViewColumn3.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField3
        '
        Me.LayoutViewField3.EditorPreferredWidth = 141
        Me.LayoutViewField3.Location = New System.Drawing.Point(0, 48)
        Me.LayoutViewField3.Name = "LayoutViewField_LayoutViewColumn3"
        Me.LayoutViewField3.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField3.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn10
        '
        Me.LayoutViewColumn10.Caption = "Mensaje"
        Me.LayoutViewColumn10.FieldName = "Mensaje"
        Me.LayoutViewColumn10.LayoutViewField = Me.LayoutViewField10
        Me.LayoutViewColumn10.Name = "LayoutViewColumn10"
        Me.LayoutViewColumn10.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField10
        '
        Me.LayoutViewField10.EditorPreferredWidth = 10
        Me.LayoutViewField10.Location = New System.Drawing.Point(0, 216)
        Me.LayoutViewField10.Name = "LayoutViewField_LayoutViewColumn10"
        Me.LayoutViewField10.Size = New System.Drawing.Size(228, 20)
        Me.LayoutViewField10.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn4
        '
        Me.LayoutViewColumn4.Caption = "Número"
        Me.LayoutViewColumn4.FieldName = "Archivo"
        Me.LayoutViewColumn4.LayoutViewField = Me.LayoutViewField4
        Me.LayoutViewColumn4.Name = "LayoutViewColumn4"
        Me.LayoutViewColumn4.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField4
        '
        Me.LayoutViewField4.EditorPreferredWidth = 141
        Me.LayoutViewField4.Location = New System.Drawing.Point(0, 72)
        Me.LayoutViewField4.Name = "LayoutViewField_LayoutViewColumn4"
        Me.LayoutViewField4.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField4.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn5
        '
        Me.LayoutViewColumn5.Caption = "Fecha"
        Me.LayoutViewColumn5.FieldName = "FechaEmision"
        Me.LayoutViewColumn5.LayoutViewField = Me.LayoutViewField5
        Me.LayoutViewColumn5.Name = "LayoutViewColumn5"
        Me.LayoutViewColumn5.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField5
        '
        Me.LayoutViewField5.EditorPreferredWidth = 141
        Me.LayoutViewField5.Location = New System.Drawing.Point(0, 96)
        Me.LayoutViewField5.Name = "LayoutViewField_LayoutViewColumn5"
        Me.LayoutViewField5.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField5.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn6
        '
        Me.LayoutViewColumn6.Caption = "Nombre"
        Me.LayoutViewColumn6.FieldName = "Nombre_Cliente"
        Me.LayoutViewColumn6.LayoutViewField = Me.LayoutViewField6
        Me.LayoutViewColumn6.Name = "LayoutViewColumn6"
        Me.LayoutViewColumn6.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField6
        '
        Me.LayoutViewField6.EditorPreferredWidth = 141
        Me.LayoutViewField6.Location = New System.Drawing.Point(0, 120)
        Me.LayoutViewField6.Name = "LayoutViewField_LayoutViewColumn6"
        Me.LayoutViewField6.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField6.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn7
        '
        Me.LayoutViewColumn7.Caption = "Identificador"
        Me.LayoutViewColumn7.FieldName = "RUC_Cliente"
        Me.LayoutViewColumn7.LayoutViewField = Me.LayoutViewField7
        Me.LayoutViewColumn7.Name = "LayoutViewColumn7"
        Me.LayoutViewColumn7.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField7
        '
        Me.LayoutViewField7.EditorPreferredWidth = 141
        Me.LayoutViewField7.Location = New System.Drawing.Point(0, 144)
        Me.LayoutViewField7.Name = "LayoutViewField_LayoutViewColumn7"
        Me.LayoutViewField7.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField7.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn8
        '
        Me.LayoutViewColumn8.Caption = "Total Sin IVA"
        Me.LayoutViewColumn8.FieldName = "TotalSinImpuestos"
        Me.LayoutViewColumn8.LayoutViewField = Me.LayoutViewField8
        Me.LayoutViewColumn8.Name = "LayoutViewColumn8"
        Me.LayoutViewColumn8.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField8
        '
        Me.LayoutViewField8.EditorPreferredWidth = 141
        Me.LayoutViewField8.Location = New System.Drawing.Point(0, 168)
        Me.LayoutViewField8.Name = "LayoutViewField_LayoutViewColumn8"
        Me.LayoutViewField8.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField8.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewColumn9
        '
        Me.LayoutViewColumn9.Caption = "P.V.P."
        Me.LayoutViewColumn9.FieldName = "Total"
        Me.LayoutViewColumn9.LayoutViewField = Me.LayoutViewField9
        Me.LayoutViewColumn9.Name = "LayoutViewColumn9"
        Me.LayoutViewColumn9.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField9
        '
        Me.LayoutViewField9.EditorPreferredWidth = 141
        Me.LayoutViewField9.Location = New System.Drawing.Point(0, 192)
        Me.LayoutViewField9.Name = "LayoutViewField_LayoutViewColumn9"
        Me.LayoutViewField9.Size = New System.Drawing.Size(228, 24)
        Me.LayoutViewField9.TextSize = New System.Drawing.Size(80, 13)
        '
        'LayoutViewCard1
        '
        Me.LayoutViewCard1.HeaderButtonsLocation = DevExpress.Utils.GroupElementLocation.AfterText
        Me.LayoutViewCard1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutViewField1, Me.LayoutViewField2, Me.LayoutViewField3, Me.LayoutViewField4, Me.LayoutViewField5, Me.LayoutViewField6, Me.LayoutViewField7, Me.LayoutViewField8, Me.LayoutViewField9, Me.LayoutViewField10})
        Me.LayoutViewCard1.Name = "LayoutViewCard1"
        '
        'AdvBandedGridView1
        '
        Me.AdvBandedGridView1.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand2})
        Me.AdvBandedGridView1.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.BandedGridColumn9, Me.BandedGridColumn10, Me.BandedGridColumn11, Me.BandedGridColumn12, Me.BandedGridColumn13, Me.BandedGridColumn14, Me.BandedGridColumn15, Me.BandedGridColumn16, Me.BandedGridColumn17})
        Me.AdvBandedGridView1.GridControl = Me.GridControl1
        Me.AdvBandedGridView1.Name = "AdvBandedGridView1"
        '
        'GridBand2
        '
        Me.GridBand2.Caption = "GridBand2"
        Me.GridBand2.Columns.Add(Me.BandedGridColumn9)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn10)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn11)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn12)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn13)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn14)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn15)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn16)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn17)
        Me.GridBand2.Name = "GridBand2"
        Me.GridBand2.VisibleIndex = 0
        Me.GridBand2.Width = 675
        '
        'BandedGridColumn9
        '
        Me.BandedGridColumn9.Caption = "Tipo"
        Me.BandedGridColumn9.FieldName = "Tipo"
        Me.BandedGridColumn9.Name = "BandedGridColumn9"
        Me.BandedGridColumn9.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn9.Visible = True
        '
        'BandedGridColumn10
        '
        Me.BandedGridColumn10.Caption = "Archivo"
        Me.BandedGridColumn10.FieldName = "Tipo"
        Me.BandedGridColumn10.Name = "BandedGridColumn10"
        Me.BandedGridColumn10.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn10.Visible = True
        '
        'BandedGridColumn11
        '
        Me.BandedGridColumn11.Caption = "Código"
        Me.BandedGridColumn11.FieldName = "Codigo"
        Me.BandedGridColumn11.Name = "BandedGridColumn11"
        Me.BandedGridColumn11.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn11.Visible = True
        '
        'BandedGridColumn12
        '
        Me.BandedGridColumn12.Caption = "Número_Comprobante"
        Me.BandedGridColumn12.FieldName = "Archivo"
        Me.BandedGridColumn12.Name = "BandedGridColumn12"
        Me.BandedGridColumn12.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn12.Visible = True
        '
        'BandedGridColumn13
        '
        Me.BandedGridColumn13.Caption = "Fecha"
        Me.BandedGridColumn13.FieldName = "FechaEmision"
        Me.BandedGridColumn13.Name = "BandedGridColumn13"
        Me.BandedGridColumn13.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn13.Visible = True
        '
        'BandedGridColumn14
        '
        Me.BandedGridColumn14.Caption = "Nombre"
        Me.BandedGridColumn14.FieldName = "Nombre_Cliente"
        Me.BandedGridColumn14.Name = "BandedGridColumn14"
        Me.BandedGridColumn14.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn14.Visible = True
        '
        'BandedGridColumn15
        '
        Me.BandedGridColumn15.Caption = "Identificador"
        Me.BandedGridColumn15.FieldName = "RUC_Cliente"
        Me.BandedGridColumn15.Name = "BandedGridColumn15"
        Me.BandedGridColumn15.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn15.Visible = True
        '
        'BandedGridColumn16
        '
        Me.BandedGridColumn16.Caption = "Total Sin IVA"
        Me.BandedGridColumn16.FieldName = "TotalSinImpuestos"
        Me.BandedGridColumn16.Name = "BandedGridColumn16"
        Me.BandedGridColumn16.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn16.Visible = True
        '
        'BandedGridColumn17
        '
        Me.BandedGridColumn17.Caption = "P.V.P."
        Me.BandedGridColumn17.FieldName = "Total"
        Me.BandedGridColumn17.Name = "BandedGridColumn17"
        Me.BandedGridColumn17.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn17.Visible = True
        '
        'BandedGridView1
        '
        Me.BandedGridView1.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand1})
        Me.BandedGridView1.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.BandedGridColumn1, Me.BandedGridColumn2, Me.BandedGridColumn3, Me.BandedGridColumn4, Me.BandedGridColumn5, Me.BandedGridColumn6, Me.BandedGridColumn7, Me.BandedGridColumn8, Me.BandedGridColumn18})
        Me.BandedGridView1.GridControl = Me.GridControl1
        Me.BandedGridView1.Name = "BandedGridView1"
        '
        'GridBand1
        '
        Me.GridBand1.Caption = "GridBand2"
        Me.GridBand1.Columns.Add(Me.BandedGridColumn1)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn2)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn3)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn4)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn5)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn6)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn7)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn8)
        Me.GridBand1.Columns.Add(Me.BandedGridColumn18)
        Me.GridBand1.Name = "GridBand1"
        Me.GridBand1.VisibleIndex = 0
        Me.GridBand1.Width = 675
        '
        'BandedGridColumn1
        '
        Me.BandedGridColumn1.Caption = "Tipo"
        Me.BandedGridColumn1.FieldName = "Tipo"
        Me.BandedGridColumn1.Name = "BandedGridColumn1"
        Me.BandedGridColumn1.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn1.Visible = True
        '
        'BandedGridColumn2
        '
        Me.BandedGridColumn2.Caption = "Archivo"
        Me.BandedGridColumn2.FieldName = "Tipo"
        Me.BandedGridColumn2.Name = "BandedGridColumn2"
        Me.BandedGridColumn2.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn2.Visible = True
        '
        'BandedGridColumn3
        '
        Me.BandedGridColumn3.Caption = "Código"
        Me.BandedGridColumn3.FieldName = "Codigo"
        Me.BandedGridColumn3.Name = "BandedGridColumn3"
        Me.BandedGridColumn3.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn3.Visible = True
        '
        'BandedGridColumn4
        '
        Me.BandedGridColumn4.Caption = "Número_Comprobante"
        Me.BandedGridColumn4.FieldName = "Archivo"
        Me.BandedGridColumn4.Name = "BandedGridColumn4"
        Me.BandedGridColumn4.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn4.Visible = True
        '
        'BandedGridColumn5
        '
        Me.BandedGridColumn5.Caption = "Fecha"
        Me.BandedGridColumn5.FieldName = "FechaEmision"
        Me.BandedGridColumn5.Name = "BandedGridColumn5"
        Me.BandedGridColumn5.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn5.Visible = True
        '
        'BandedGridColumn6
        '
        Me.BandedGridColumn6.Caption = "Nombre"
        Me.BandedGridColumn6.FieldName = "Nombre_Cliente"
        Me.BandedGridColumn6.Name = "BandedGridColumn6"
        Me.BandedGridColumn6.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn6.Visible = True
        '
        'BandedGridColumn7
        '
        Me.BandedGridColumn7.Caption = "Identificador"
        Me.BandedGridColumn7.FieldName = "RUC_Cliente"
        Me.BandedGridColumn7.Name = "BandedGridColumn7"
        Me.BandedGridColumn7.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn7.Visible = True
        '
        'BandedGridColumn8
        '
        Me.BandedGridColumn8.Caption = "Total Sin IVA"
        Me.BandedGridColumn8.FieldName = "TotalSinImpuestos"
        Me.BandedGridColumn8.Name = "BandedGridColumn8"
        Me.BandedGridColumn8.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn8.Visible = True
        '
        'BandedGridColumn18
        '
        Me.BandedGridColumn18.Caption = "P.V.P."
        Me.BandedGridColumn18.FieldName = "Total"
        Me.BandedGridColumn18.Name = "BandedGridColumn18"
        Me.BandedGridColumn18.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn18.Visible = True
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn1_, Me.GridColumn2_, Me.GridColumn3_, Me.GridColumn4_, Me.GridColumn5_, Me.GridColumn6_, Me.GridColumn7_, Me.GridColumn8_, Me.GridColumn9})
        Me.GridView2.GridControl = Me.GridControl1
        Me.GridView2.Name = "GridView2"
        '
        'GridColumn1_
        '
        Me.GridColumn1_.Caption = "Tipo"
        Me.GridColumn1_.FieldName = "Tipo"
        Me.GridColumn1_.Name = "GridColumn1_"
        Me.GridColumn1_.OptionsColumn.AllowEdit = False
        Me.GridColumn1_.Visible = True
        Me.GridColumn1_.VisibleIndex = 0
        '
        'GridColumn2_
        '
        Me.GridColumn2_.Caption = "Archivo"
        Me.GridColumn2_.FieldName = "Tipo"
        Me.GridColumn2_.Name = "GridColumn2_"
        Me.GridColumn2_.OptionsColumn.AllowEdit = False
        Me.GridColumn2_.Visible = True
        Me.GridColumn2_.VisibleIndex = 1
        '
        'GridColumn3_
        '
        Me.GridColumn3_.Caption = "Código"
        Me.GridColumn3_.FieldName = "Codigo"
        Me.GridColumn3_.Name = "GridColumn3_"
        Me.GridColumn3_.OptionsColumn.AllowEdit = False
        Me.GridColumn3_.Visible = True
        Me.GridColumn3_.VisibleIndex = 2
        '
        'GridColumn4_
        '
        Me.GridColumn4_.Caption = "Número_Comprobante"
        Me.GridColumn4_.FieldName = "Archivo"
        Me.GridColumn4_.Name = "GridColumn4_"
        Me.GridColumn4_.OptionsColumn.AllowEdit = False
        Me.GridColumn4_.Visible = True
        Me.GridColumn4_.VisibleIndex = 3
        '
        'GridColumn5_
        '
        Me.GridColumn5_.Caption = "Fecha"
        Me.GridColumn5_.FieldName = "FechaEmision"
        Me.GridColumn5_.Name = "GridColumn5_"
        Me.GridColumn5_.OptionsColumn.AllowEdit = False
        Me.GridColumn5_.Visible = True
        Me.GridColumn5_.VisibleIndex = 4
        '
        'GridColumn6_
        '
        Me.GridColumn6_.Caption = "Nombre"
        Me.GridColumn6_.FieldName = "Nombre_Cliente"
        Me.GridColumn6_.Name = "GridColumn6_"
        Me.GridColumn6_.OptionsColumn.AllowEdit = False
        Me.GridColumn6_.Visible = True
        Me.GridColumn6_.VisibleIndex = 5
        '
        'GridColumn7_
        '
        Me.GridColumn7_.Caption = "Identificador"
        Me.GridColumn7_.FieldName = "RUC_Cliente"
        Me.GridColumn7_.Name = "GridColumn7_"
        Me.GridColumn7_.OptionsColumn.AllowEdit = False
        Me.GridColumn7_.Visible = True
        Me.GridColumn7_.VisibleIndex = 6
        '
        'GridColumn8_
        '
        Me.GridColumn8_.Caption = "Total Sin IVA"
        Me.GridColumn8_.FieldName = "TotalSinImpuestos"
        Me.GridColumn8_.Name = "GridColumn8_"
        Me.GridColumn8_.OptionsColumn.AllowEdit = False
        Me.GridColumn8_.Visible = True
        Me.GridColumn8_.VisibleIndex = 7
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "P.V.P."
        Me.GridColumn9.FieldName = "Total"
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.OptionsColumn.AllowEdit = False
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 8
        '
        'ImageList4
        '
        Me.ImageList4.ImageStream = CType(resources.GetObject("ImageList4.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageList4.Images.SetKeyName(0, "")
        Me.ImageList4.Images.SetKeyName(1, "")
        '
        'RepositoryItemPictureEdit1
        '
        Me.RepositoryItemPictureEdit1.Name = "RepositoryItemPictureEdit1"
        Me.RepositoryItemPictureEdit1.NullText = "Ninguno"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "Modify.ico")
        Me.ImageList1.Images.SetKeyName(3, "barra_carga.png")
        Me.ImageList1.Images.SetKeyName(4, "procesando.gif")
        '
        'rpgComprobantes
        '
        Me.rpgComprobantes.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup2, Me.RibbonPageGroup1, Me.RibbonPageGroup7, Me.RibbonPageGroup6, Me.RibbonPageGroup3, Me.RibbonPageGroup4})
        Me.rpgComprobantes.Name = "rpgComprobantes"
        Me.rpgComprobantes.Text = "PÁGINA PRINCIPAL"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnDescargarXML)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnGenerarListado)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnSubirXML)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnRunValidator)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnDescargarXML1)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnCopy1)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnGenerarBase)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.btnGuardarRespuestas)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Facturas Iniciales"
        '
        'btnDescargarXML
        '
        Me.btnDescargarXML.Caption = "Descargar XML"
        Me.btnDescargarXML.Id = 7
        Me.btnDescargarXML.ImageOptions.LargeImageIndex = 16
        Me.btnDescargarXML.Name = "btnDescargarXML"
        toolTipTitleItem1.Text = "Descargar XML"
        toolTipItem1.LeftIndent = 6
        toolTipItem1.Text = "Descargar todos los comprobantes electrónicos XML en un archivo xlsx."
        toolTipTitleItem2.LeftIndent = 6
        toolTipTitleItem2.Text = "Presione F1 para obtener más ayuda."
        superToolTip1.Items.Add(toolTipTitleItem1)
        superToolTip1.Items.Add(toolTipItem1)
        superToolTip1.Items.Add(toolTipSeparatorItem1)
        superToolTip1.Items.Add(toolTipTitleItem2)
        Me.btnDescargarXML.SuperTip = superToolTip1
        '
        'btnGenerarListado
        '
        Me.btnGenerarListado.Caption = "Generar Listado"
        Me.btnGenerarListado.Id = 8
        Me.btnGenerarListado.ImageOptions.LargeImageIndex = 17
        Me.btnGenerarListado.Name = "btnGenerarListado"
        toolTipTitleItem3.Text = "Generar Listado"
        toolTipItem2.LeftIndent = 6
        toolTipItem2.Text = "Extrae la información para cada línea de la base de datos de comprobantes electró" &
    "nicos."
        toolTipTitleItem4.LeftIndent = 6
        toolTipTitleItem4.Text = "Presione F1 para obtener más ayuda."
        superToolTip2.Items.Add(toolTipTitleItem3)
        superToolTip2.Items.Add(toolTipItem2)
        superToolTip2.Items.Add(toolTipSeparatorItem2)
        superToolTip2.Items.Add(toolTipTitleItem4)
        Me.btnGenerarListado.SuperTip = superToolTip2
        '
        'btnSubirXML
        '
        Me.btnSubirXML.Caption = "Cargar XMLs"
        Me.btnSubirXML.Id = 9
        Me.btnSubirXML.ImageOptions.LargeImageIndex = 18
        Me.btnSubirXML.Name = "btnSubirXML"
        toolTipTitleItem5.Text = "Subir XML"
        toolTipItem3.LeftIndent = 6
        toolTipItem3.Text = "Haga un respaldo de su información y cargue en nuestra base completa todos los co" &
    "mprobantes electrónicos XML en un archivo xlsx."
        toolTipTitleItem6.LeftIndent = 6
        toolTipTitleItem6.Text = "Presione F1 para obtener más ayuda."
        superToolTip3.Items.Add(toolTipTitleItem5)
        superToolTip3.Items.Add(toolTipItem3)
        superToolTip3.Items.Add(toolTipSeparatorItem3)
        superToolTip3.Items.Add(toolTipTitleItem6)
        Me.btnSubirXML.SuperTip = superToolTip3
        '
        'btnRunValidator
        '
        Me.btnRunValidator.Caption = "Ejecutar Validaciones"
        Me.btnRunValidator.Id = 10
        Me.btnRunValidator.ImageOptions.LargeImageIndex = 15
        Me.btnRunValidator.Name = "btnRunValidator"
        toolTipTitleItem7.Text = "Ejecutar Validaciones"
        toolTipItem4.LeftIndent = 6
        toolTipItem4.Text = "Ejecute las reglas de validación del SRI sobre la base cargada"
        toolTipTitleItem8.LeftIndent = 6
        toolTipTitleItem8.Text = "Presione F1 para obtener más ayuda."
        superToolTip4.Items.Add(toolTipTitleItem7)
        superToolTip4.Items.Add(toolTipItem4)
        superToolTip4.Items.Add(toolTipSeparatorItem4)
        superToolTip4.Items.Add(toolTipTitleItem8)
        Me.btnRunValidator.SuperTip = superToolTip4
        '
        'btnDescargarXML1
        '
        Me.btnDescargarXML1.Caption = "Eliminar XMLs"
        Me.btnDescargarXML1.Id = 22
        Me.btnDescargarXML1.ImageOptions.LargeImageIndex = 29
        Me.btnDescargarXML1.Name = "btnDescargarXML1"
        '
        'btnCopy1
        '
        Me.btnCopy1.Caption = "Reset Xpath"
        Me.btnCopy1.Id = 31
        Me.btnCopy1.ImageOptions.LargeImageIndex = 35
        Me.btnCopy1.Name = "btnCopy1"
        '
        'btnGenerarBase
        '
        Me.btnGenerarBase.Caption = "Auto Base"
        Me.btnGenerarBase.Enabled = False
        Me.btnGenerarBase.Id = 33
        Me.btnGenerarBase.ImageOptions.LargeImageIndex = 19
        Me.btnGenerarBase.Name = "btnGenerarBase"
        '
        'btnGuardarRespuestas
        '
        Me.btnGuardarRespuestas.Caption = "Descargar Respuestas"
        Me.btnGuardarRespuestas.Id = 34
        Me.btnGuardarRespuestas.ImageOptions.LargeImageIndex = 18
        Me.btnGuardarRespuestas.Name = "btnGuardarRespuestas"
        toolTipTitleItem9.Text = "Descargar Respuestas"
        toolTipItem5.LeftIndent = 6
        toolTipItem5.Text = "Descargue las respuestas obtenidas del SRI en un solo archivo Excel"
        toolTipTitleItem10.LeftIndent = 6
        toolTipTitleItem10.Text = "Presione F1 para obtener más ayuda."
        superToolTip5.Items.Add(toolTipTitleItem9)
        superToolTip5.Items.Add(toolTipItem5)
        superToolTip5.Items.Add(toolTipTitleItem10)
        Me.btnGuardarRespuestas.SuperTip = superToolTip5
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnSucursales)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnBuscar)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnAutorizar1)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnBorrar)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Notas de Crédito"
        '
        'btnSucursales
        '
        Me.btnSucursales.Caption = "Sucursales del Cliente"
        Me.btnSucursales.Id = 29
        Me.btnSucursales.ImageOptions.LargeImageIndex = 10
        Me.btnSucursales.Name = "btnSucursales"
        '
        'btnBuscar
        '
        Me.btnBuscar.Caption = "Buscar"
        Me.btnBuscar.Id = 16
        Me.btnBuscar.ImageOptions.LargeImageIndex = 21
        Me.btnBuscar.Name = "btnBuscar"
        '
        'btnAutorizar1
        '
        Me.btnAutorizar1.Caption = "Reporte"
        Me.btnAutorizar1.Id = 13
        Me.btnAutorizar1.ImageOptions.LargeImageIndex = 20
        Me.btnAutorizar1.Name = "btnAutorizar1"
        '
        'btnBorrar
        '
        Me.btnBorrar.Caption = "Borrar"
        Me.btnBorrar.Id = 32
        Me.btnBorrar.Name = "btnBorrar"
        '
        'RibbonPageGroup7
        '
        Me.RibbonPageGroup7.ItemLinks.Add(Me.btnOpciones)
        Me.RibbonPageGroup7.Name = "RibbonPageGroup7"
        Me.RibbonPageGroup7.Text = "Procesado"
        Me.RibbonPageGroup7.Visible = False
        '
        'btnOpciones
        '
        Me.btnOpciones.Caption = "Opciones"
        Me.btnOpciones.Id = 20
        Me.btnOpciones.ImageOptions.LargeImageIndex = 27
        Me.btnOpciones.Name = "btnOpciones"
        '
        'RibbonPageGroup6
        '
        Me.RibbonPageGroup6.ItemLinks.Add(Me.btnPrint)
        Me.RibbonPageGroup6.Name = "RibbonPageGroup6"
        Me.RibbonPageGroup6.Text = "Impresión"
        Me.RibbonPageGroup6.Visible = False
        '
        'btnPrint
        '
        Me.btnPrint.Caption = "Validaciones Procesadas"
        Me.btnPrint.Description = "Obtener el listado de validaciones de su sistema para complementar los correspon" &
    "dientes a la base de reglas SRI."
        Me.btnPrint.Hint = "Obtener respuestas del SRI Validador SRI"
        Me.btnPrint.Id = 24
        Me.btnPrint.ImageOptions.LargeImageIndex = 31
        Me.btnPrint.Name = "btnPrint"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.btnGenerar)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.btnEnviar)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.btnHerramientas)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Salida"
        '
        'btnGenerar
        '
        Me.btnGenerar.Caption = "Validar XMLs"
        Me.btnGenerar.Id = 11
        Me.btnGenerar.ImageOptions.LargeImageIndex = 24
        Me.btnGenerar.Name = "btnGenerar"
        toolTipTitleItem11.Text = "Generar Facturas"
        toolTipItem6.LeftIndent = 6
        toolTipItem6.Text = "Asiste para ingresar datos nuevos al sistema."
        toolTipTitleItem12.LeftIndent = 6
        toolTipTitleItem12.Text = "Presione F1 para obtener más ayuda."
        superToolTip6.Items.Add(toolTipTitleItem11)
        superToolTip6.Items.Add(toolTipItem6)
        superToolTip6.Items.Add(toolTipSeparatorItem5)
        superToolTip6.Items.Add(toolTipTitleItem12)
        Me.btnGenerar.SuperTip = superToolTip6
        '
        'btnEnviar
        '
        Me.btnEnviar.Caption = "Autorizar"
        Me.btnEnviar.Id = 12
        Me.btnEnviar.ImageOptions.LargeImageIndex = 23
        Me.btnEnviar.Name = "btnEnviar"
        toolTipTitleItem13.Text = "Autorizar Facturas"
        toolTipItem7.LeftIndent = 6
        toolTipItem7.Text = "Este comando envía la Factura a la SRI"
        toolTipTitleItem14.LeftIndent = 6
        toolTipTitleItem14.Text = "Presione F1 para obtener más ayuda."
        superToolTip7.Items.Add(toolTipTitleItem13)
        superToolTip7.Items.Add(toolTipItem7)
        superToolTip7.Items.Add(toolTipSeparatorItem6)
        superToolTip7.Items.Add(toolTipTitleItem14)
        Me.btnEnviar.SuperTip = superToolTip7
        '
        'btnHerramientas
        '
        Me.btnHerramientas.Caption = "&Buscar"
        Me.btnHerramientas.Id = 17
        Me.btnHerramientas.ImageOptions.LargeImageIndex = 22
        Me.btnHerramientas.Name = "btnHerramientas"
        '
        'RibbonPageGroup4
        '
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnTipoComprobantes)
        Me.RibbonPageGroup4.ItemLinks.Add(Me.btnUsuarios)
        Me.RibbonPageGroup4.Name = "RibbonPageGroup4"
        Me.RibbonPageGroup4.Text = "Catálogos"
        '
        'btnTipoComprobantes
        '
        Me.btnTipoComprobantes.Caption = "Tipos de Comprobantes"
        Me.btnTipoComprobantes.Id = 18
        Me.btnTipoComprobantes.ImageOptions.LargeImageIndex = 26
        Me.btnTipoComprobantes.Name = "btnTipoComprobantes"
        '
        'btnUsuarios
        '
        Me.btnUsuarios.Caption = "BarButtonItem1"
        Me.btnUsuarios.Id = 19
        Me.btnUsuarios.ImageOptions.LargeImageIndex = 25
        Me.btnUsuarios.Name = "btnUsuarios"
        '
        'btnCargarXMLsProveedores
        '
        Me.btnCargarXMLsProveedores.Caption = "Personas"
        Me.btnCargarXMLsProveedores.Description = "Creación de personas."
        Me.btnCargarXMLsProveedores.Id = 25
        Me.btnCargarXMLsProveedores.ImageOptions.ImageIndex = 6
        Me.btnCargarXMLsProveedores.ImageOptions.LargeImageIndex = 32
        Me.btnCargarXMLsProveedores.Name = "btnCargarXMLsProveedores"
        '
        'btnPersonas
        '
        Me.btnPersonas.Caption = "Accounts"
        Me.btnPersonas.Description = "Modulo de Accounts"
        Me.btnPersonas.Id = 21
        Me.btnPersonas.ImageOptions.ImageIndex = 5
        Me.btnPersonas.ImageOptions.LargeImageIndex = 33
        Me.btnPersonas.Name = "btnPersonas"
        '
        'btnItems
        '
        Me.btnItems.Caption = "C-Detail"
        Me.btnItems.Description = "Listado de Items Contables"
        Me.btnItems.Id = 28
        Me.btnItems.ImageOptions.ImageIndex = 7
        Me.btnItems.ImageOptions.LargeImageIndex = 34
        Me.btnItems.Name = "btnItems"
        '
        'ImageList3
        '
        Me.ImageList3.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageList3.ImageStream = CType(resources.GetObject("ImageList3.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageList3.Images.SetKeyName(0, "New_.PNG")
        Me.ImageList3.Images.SetKeyName(1, "Preview.png")
        Me.ImageList3.Images.SetKeyName(2, "WordCount.png")
        Me.ImageList3.Images.SetKeyName(3, "search.png")
        Me.ImageList3.Images.SetKeyName(4, "user.png")
        Me.ImageList3.Images.SetKeyName(5, "volume.png")
        Me.ImageList3.Images.SetKeyName(6, "explanation_mark.png")
        Me.ImageList3.Images.SetKeyName(7, "play.png")
        Me.ImageList3.Images.SetKeyName(8, "Save.png")
        Me.ImageList3.Images.SetKeyName(9, "ok.jpg")
        Me.ImageList3.Images.SetKeyName(10, "Delete.png")
        Me.ImageList3.Images.SetKeyName(11, "edit.png")
        Me.ImageList3.Images.SetKeyName(12, "Edit_48.png")
        Me.ImageList3.Images.SetKeyName(13, "Edit_20.png")
        Me.ImageList3.Images.SetKeyName(14, "task.png")
        Me.ImageList3.Images.SetKeyName(15, "validar.png")
        Me.ImageList3.Images.SetKeyName(16, "descargar.png")
        Me.ImageList3.Images.SetKeyName(17, "listado.png")
        Me.ImageList3.Images.SetKeyName(18, "subir.png")
        Me.ImageList3.Images.SetKeyName(19, "base.png")
        Me.ImageList3.Images.SetKeyName(20, "reporte.png")
        Me.ImageList3.Images.SetKeyName(21, "buscar.png")
        Me.ImageList3.Images.SetKeyName(22, "")
        Me.ImageList3.Images.SetKeyName(23, "autorizar.png")
        Me.ImageList3.Images.SetKeyName(24, "play.png")
        Me.ImageList3.Images.SetKeyName(25, "usuarios.png")
        Me.ImageList3.Images.SetKeyName(26, "tipos.png")
        Me.ImageList3.Images.SetKeyName(27, "opciones.png")
        Me.ImageList3.Images.SetKeyName(28, "imagen28.png")
        Me.ImageList3.Images.SetKeyName(29, "eliminar.png")
        Me.ImageList3.Images.SetKeyName(30, "imagen30.png")
        Me.ImageList3.Images.SetKeyName(31, "Modify.ico")
        Me.ImageList3.Images.SetKeyName(32, "procesando.gif")
        Me.ImageList3.Images.SetKeyName(33, "barra_carga.png")
        Me.ImageList3.Images.SetKeyName(34, "Barra_Delimitadora.png")
        Me.ImageList3.Images.SetKeyName(35, "reset.png")
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.ComboBox)
        Me.PanelControl1.Controls.Add(Me.LabelControl4)
        Me.PanelControl1.Controls.Add(Me.nudPeriodo)
        Me.PanelControl1.Controls.Add(Me.LabelControl3)
        Me.PanelControl1.Controls.Add(Me.SimpleButton2)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(1182, 39)
        Me.PanelControl1.TabIndex = 0
        '
        'ComboBox
        '
        Me.ComboBox.Location = New System.Drawing.Point(137, 7)
        Me.ComboBox.Name = "ComboBox"
        Me.ComboBox.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBox.Properties.Items.AddRange(New Object() {"Enero", "Febrero", "Marzo", "Abril", "Mayo", "Junio", "Julio", "Agosto", "Septiembre", "Octubre", "Noviembre", "Diciembre"})
        Me.ComboBox.Size = New System.Drawing.Size(100, 20)
        Me.ComboBox.TabIndex = 11
        '
        'LabelControl4
        '
        Me.LabelControl4.Location = New System.Drawing.Point(108, 10)
        Me.LabelControl4.Name = "LabelControl4"
        Me.LabelControl4.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl4.TabIndex = 10
        Me.LabelControl4.Text = "Mes:"
        '
        'nudPeriodo
        '
        Me.nudPeriodo.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nudPeriodo.Location = New System.Drawing.Point(41, 7)
        Me.nudPeriodo.Name = "nudPeriodo"
        Me.nudPeriodo.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.nudPeriodo.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.nudPeriodo.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.nudPeriodo.Properties.IsFloatValue = False
        Me.nudPeriodo.Properties.Mask.EditMask = "####"
        Me.nudPeriodo.Properties.MaxLength = 4
        Me.nudPeriodo.Properties.MaxValue = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.nudPeriodo.Properties.MinValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.nudPeriodo.Size = New System.Drawing.Size(61, 20)
        Me.nudPeriodo.TabIndex = 9
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(12, 10)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl3.TabIndex = 8
        Me.LabelControl3.Text = "Año:"
        '
        'SimpleButton2
        '
        Me.SimpleButton2.Location = New System.Drawing.Point(243, 6)
        Me.SimpleButton2.Name = "SimpleButton2"
        Me.SimpleButton2.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButton2.TabIndex = 7
        Me.SimpleButton2.Text = "&Buscar"
        '
        'btnEliminar
        '
        Me.btnEliminar.Caption = "Eliminar"
        Me.btnEliminar.Id = 30
        Me.btnEliminar.ImageOptions.ImageIndex = 1
        Me.btnEliminar.Name = "btnEliminar"
        '
        'xpcProgress1
        '
        Me.xpcProgress1.Location = New System.Drawing.Point(315, 133)
        Me.xpcProgress1.MaxValue = 100
        Me.xpcProgress1.MinValue = 0
        Me.xpcProgress1.Name = "xpcProgress1"
        Me.xpcProgress1.ShowPorcentage = False
        Me.xpcProgress1.Size = New System.Drawing.Size(150, 150)
        Me.xpcProgress1.Step = 0
        Me.xpcProgress1.TabIndex = 7
        Me.xpcProgress1.Value = 0
        '
        'GridControl2
        '
        Me.GridControl2.Location = New System.Drawing.Point(0, 404)
        Me.GridControl2.MainView = Me.GridView4
        Me.GridControl2.MenuManager = Me.RibbonControl
        Me.GridControl2.Name = "GridControl2"
        Me.GridControl2.Size = New System.Drawing.Size(12, 10)
        Me.GridControl2.TabIndex = 8
        Me.GridControl2.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView4})
        Me.GridControl2.Visible = False
        '
        'GridView4
        '
        Me.GridView4.GridControl = Me.GridControl2
        Me.GridView4.Name = "GridView4"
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
        Me.ProgressPanel1.Caption = "Procesando, espere por favor."
        Me.ProgressPanel1.Description = "Cargando bases de datos..."
        Me.ProgressPanel1.Location = New System.Drawing.Point(471, 180)
        Me.ProgressPanel1.Name = "ProgressPanel1"
        Me.ProgressPanel1.Size = New System.Drawing.Size(312, 67)
        Me.ProgressPanel1.TabIndex = 9
        Me.ProgressPanel1.Text = "ProgressPanel1"
        Me.ProgressPanel1.UseWaitCursor = True
        Me.ProgressPanel1.Visible = False
        '
        'SplashScreenManager2
        '
        Me.SplashScreenManager2.ClosingDelay = 500
        '
        'frmValida
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1182, 579)
        Me.DescripcionFormulario = "Validador de Comprobantes Electrónicos SRI"
        Me.FechaCreacionFormulario = New Date(2019, 5, 14, 0, 0, 0, 0)
        Me.FechaModificacionFormulario = New Date(2019, 5, 15, 17, 54, 16, 0)
        Me.KeyPreview = True
        Me.Name = "frmValida"
        Me.ProgramadorAutor = "Pedro Ramírez"
        Me.ProgramadorUltimaModificación = "Pedro Ramírez"
        Me.Text = "Sé Veraz"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewCard1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdvBandedGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BandedGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageList4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageList3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.ComboBox.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudPeriodo.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
