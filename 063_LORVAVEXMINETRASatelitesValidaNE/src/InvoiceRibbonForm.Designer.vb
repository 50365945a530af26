Partial Public NotInheritable Class InvoiceRibbonForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InvoiceRibbonForm))
        Me.GridView3 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn21 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn22 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn23 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn24 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn25 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn26 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn27 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn28 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn29 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemCheckEdit3 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridControlPrincipal = New DevExpress.XtraGrid.GridControl()
        Me.GridViewPrincipal = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn6 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn7 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn8 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn9 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn10 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn11 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn12 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn13 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn14 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn15 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnUltimoFolInt = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolioDisponibles = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn17 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnExpirado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.repositoryItemCheckEdit4 = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
        Me.GridColumnKey = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnPAC = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEstacion = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnNuevoLote = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnCompania = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnFolios = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSolicitado = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn19 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnSistema = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnEnvioCorreo = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumnVencPArcialCveAnulada = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn18 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutView1 = New DevExpress.XtraGrid.Views.Layout.LayoutView()
        Me.LayoutViewColumn1 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField1 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn2 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField2 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
        Me.LayoutViewColumn3 = New DevExpress.XtraGrid.Columns.LayoutViewColumn()
        Me.LayoutViewField3 = New DevExpress.XtraGrid.Views.Layout.LayoutViewField()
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
        Me.GridBand4 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.BandedGridColumn1 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn2 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn3 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn4 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn5 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn6 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn7 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn8 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn9 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridView1 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridView()
        Me.GridBand2 = New DevExpress.XtraGrid.Views.BandedGrid.GridBand()
        Me.BandedGridColumn10 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn11 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn12 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn13 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn14 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn15 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn16 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn17 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.BandedGridColumn18 = New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.GridColumn127 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn128 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn129 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn130 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn131 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn132 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn133 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn134 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GridColumn135 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.ImageCollection2 = New DevExpress.Utils.ImageCollection(Me._components)
        Me.RepositoryItemPictureEdit1 = New DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit()
        Me.ImageCollectionPrincipal = New DevExpress.Utils.ImageCollection(Me._components)
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroupConfiguración = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RefreshItem = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemAgregar = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemEditar = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemActivo = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemRuta = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItemFoliosEmitidos = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem_AppCreador = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItemConstanciaRetenciones = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemRetimbrar = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemRetimbrarProvisionales = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemCancelacionMasiva = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroupAcusesRecibo = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItemAcuseRecibo = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroupComplementoPago = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.BarSubItemComplementoPago = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonItem_GeneracionComplementoPago = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemRetimbraComplPago = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem_RecepcionPago = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroupDetalle = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItemSeries = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemAgregarSeries = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonItemUsuariosActivos = New DevExpress.XtraBars.BarButtonItem()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.barButtonItemBloquearUsuario = New DevExpress.XtraBars.BarButtonItem()
        Me.barButtonUsuariosEnviarCorreos = New DevExpress.XtraBars.BarButtonItem()
        Me.ImageCollectionLarge = New DevExpress.Utils.ImageCollection(Me._components)
        Me.PanelControl4 = New DevExpress.XtraEditors.PanelControl()
        Me.ComboBoxEditEjercicio = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.LabelControl3 = New DevExpress.XtraEditors.LabelControl()
        Me.SpinEditAnio = New DevExpress.XtraEditors.SpinEdit()
        Me.LabelControl6 = New DevExpress.XtraEditors.LabelControl()
        Me.SimpleButtonBuscar = New DevExpress.XtraEditors.SimpleButton()
        Me.barButtonItemVerDetalle = New DevExpress.XtraBars.BarButtonItem()
        Me.SplashScreenManager1 = New DevExpress.XtraSplashScreen.SplashScreenManager(Me, GetType(LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.WaitForm1), True, True)
        Me.CachedRpt_Fctrk_CFDsListado1 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.XtraProgressControl1 = New LORVAVEX.MINETRA.WinForms.XtraProgressControl()
        Me.CachedRpt_Fctrk_CFDsListado2 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView4 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.CachedRpt_Fctrk_CFDsListado3 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.CachedRpt_Fctrk_CFDsListado4 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.CachedRpt_Fctrk_CFDsListado5 = New LORVAVEX.MINETRA.Satelites.Facturak.CachedRpt_Fctrk_CFDsListado()
        Me.ProgressPanelFacturas = New DevExpress.XtraWaitForm.ProgressPanel()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControlPrincipal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridViewPrincipal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.repositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewField9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutViewCard1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdvBandedGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollection2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollectionPrincipal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageCollectionLarge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl4.SuspendLayout()
        CType(Me.ComboBoxEditEjercicio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SpinEditAnio.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RefreshItem, Me.barButtonItemAgregar, Me.barButtonItemEditar, Me.BarButtonItemActivo, Me.barButtonItemSeries, Me.barButtonItemAgregarSeries, Me.barButtonItemRetimbrarProvisionales, Me.barButtonItemRetimbrar, Me.barButtonItemUsuariosActivos, Me.barButtonItemBloquearUsuario, Me.barButtonUsuariosEnviarCorreos, Me.barButtonItemAcuseRecibo, Me.barButtonItemRetimbraComplPago, Me.barButtonItemRuta, Me.BarSubItemComplementoPago, Me.BarButtonItem_GeneracionComplementoPago, Me.BarButtonItem_RecepcionPago, Me.barButtonItemConstanciaRetenciones, Me.BarButtonItemFoliosEmitidos, Me.barButtonItemCancelacionMasiva, Me.BarButtonItem_AppCreador})
        Me.RibbonControl.LargeImages = Me.ImageCollectionLarge
        Me.RibbonControl.MaxItemId = 34
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(1182, 130)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.GridControlPrincipal)
        Me.ClientPanel.Controls.Add(Me.GridControl1)
        Me.ClientPanel.Controls.Add(Me.PanelControl4)
        Me.ClientPanel.Controls.Add(Me.XtraProgressControl1)
        Me.ClientPanel.Controls.Add(Me.ProgressPanelFacturas)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 130)
        Me.ClientPanel.Size = New System.Drawing.Size(1182, 418)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "cfdi_32x32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "eConta.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "eDoctos_icon.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "eFacturas.ico")
        Me.GeneralSmallImageCollection.Images.SetKeyName(4, "kilometros_24x24.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(5, "Historico_24x24.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(6, "Copy_24x24.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(7, "PLUS_24x24.png")
        '
        'GridView3
        '
        Me.GridView3.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn21, Me.GridColumn22, Me.GridColumn23, Me.GridColumn24, Me.GridColumn25, Me.GridColumn26, Me.GridColumn27, Me.GridColumn28, Me.GridColumn29})
        Me.GridView3.GridControl = Me.GridControlPrincipal
        Me.GridView3.Name = "GridView3"
        '
        'GridColumn21
        '
        Me.GridColumn21.Caption = "Compañía"
        Me.GridColumn21.FieldName = "empresa_id"
        Me.GridColumn21.Name = "GridColumn21"
        Me.GridColumn21.OptionsColumn.AllowEdit = False
        Me.GridColumn21.Visible = True
        Me.GridColumn21.VisibleIndex = 0
        '
        'GridColumn22
        '
        Me.GridColumn22.Caption = "Razon Social"
        Me.GridColumn22.FieldName = "Compañía"
        Me.GridColumn22.Name = "GridColumn22"
        Me.GridColumn22.OptionsColumn.AllowEdit = False
        '
        'GridColumn23
        '
        Me.GridColumn23.Caption = "Activar Publicar CFDI"
        Me.GridColumn23.FieldName = "ActivarAddendaBimboME"
        Me.GridColumn23.Name = "GridColumn23"
        Me.GridColumn23.OptionsColumn.AllowEdit = False
        '
        'GridColumn24
        '
        Me.GridColumn24.Caption = "RFC"
        Me.GridColumn24.FieldName = "RFC"
        Me.GridColumn24.Name = "GridColumn24"
        Me.GridColumn24.OptionsColumn.AllowEdit = False
        Me.GridColumn24.Visible = True
        Me.GridColumn24.VisibleIndex = 1
        '
        'GridColumn25
        '
        Me.GridColumn25.Caption = "Ultima access AppCreador"
        Me.GridColumn25.FieldName = "UltimoLogin"
        Me.GridColumn25.Name = "GridColumn25"
        Me.GridColumn25.OptionsColumn.AllowEdit = False
        Me.GridColumn25.Visible = True
        Me.GridColumn25.VisibleIndex = 2
        '
        'GridColumn26
        '
        Me.GridColumn26.Caption = "AppCreador"
        Me.GridColumn26.FieldName = "TipoAcceso"
        Me.GridColumn26.Name = "GridColumn26"
        Me.GridColumn26.OptionsColumn.AllowEdit = False
        Me.GridColumn26.Visible = True
        Me.GridColumn26.VisibleIndex = 3
        '
        'GridColumn27
        '
        Me.GridColumn27.Caption = "Activo"
        Me.GridColumn27.FieldName = "esta_activo"
        Me.GridColumn27.Name = "GridColumn27"
        Me.GridColumn27.OptionsColumn.AllowEdit = False
        '
        'GridColumn28
        '
        Me.GridColumn28.Caption = "Omit Simultaneos"
        Me.GridColumn28.FieldName = "OmitirMultitimbres"
        Me.GridColumn28.Name = "GridColumn28"
        Me.GridColumn28.OptionsColumn.AllowEdit = False
        Me.GridColumn28.Visible = True
        Me.GridColumn28.VisibleIndex = 4
        '
        'GridColumn29
        '
        Me.GridColumn29.Caption = "Usa Llave Precodificada"
        Me.GridColumn29.ColumnEdit = Me.RepositoryItemCheckEdit3
        Me.GridColumn29.FieldName = "UsaLlavePreCodificada"
        Me.GridColumn29.Name = "GridColumn29"
        Me.GridColumn29.OptionsColumn.AllowEdit = False
        Me.GridColumn29.Visible = True
        Me.GridColumn29.VisibleIndex = 5
        '
        'RepositoryItemCheckEdit3
        '
        Me.RepositoryItemCheckEdit3.AutoHeight = False
        Me.RepositoryItemCheckEdit3.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.RepositoryItemCheckEdit3.ImageOptions.ImageChecked = Global.ImageResources._2
        Me.RepositoryItemCheckEdit3.Name = "RepositoryItemCheckEdit3"
        '
        'GridControlPrincipal
        '
        Me.GridControlPrincipal.Dock = System.Windows.Forms.DockStyle.Fill
        GridLevelNode1.LevelTemplate = Me.GridView3
        GridLevelNode1.RelationName = "ByCompania"
        Me.GridControlPrincipal.LevelTree.Nodes.AddRange(New DevExpress.XtraGrid.GridLevelNode() {GridLevelNode1})
        Me.GridControlPrincipal.Location = New System.Drawing.Point(0, 39)
        Me.GridControlPrincipal.MainView = Me.GridViewPrincipal
        Me.GridControlPrincipal.MenuManager = Me.RibbonControl
        Me.GridControlPrincipal.Name = "GridControlPrincipal"
        Me.GridControlPrincipal.Size = New System.Drawing.Size(1182, 379)
        Me.GridControlPrincipal.TabIndex = 1
        Me.GridControlPrincipal.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridViewPrincipal, Me.AdvBandedGridView1, Me.GridView1, Me.LayoutView1, Me.GridView2, Me.GridView3})
        '
        'GridViewPrincipal
        '
        Me.GridViewPrincipal.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn6, Me.GridColumn7, Me.GridColumn8, Me.GridColumn9, Me.GridColumn10, Me.GridColumn11, Me.GridColumn12, Me.GridColumn13, Me.GridColumn14, Me.GridColumn15, Me.GridColumnUltimoFolInt, Me.GridColumnFolioDisponibles, Me.GridColumn1, Me.GridColumn17, Me.GridColumnExpirado, Me.GridColumnKey, Me.GridColumnPAC, Me.GridColumnEstacion, Me.GridColumnNuevoLote, Me.GridColumnCompania, Me.GridColumnFolios, Me.GridColumnSolicitado, Me.GridColumn19, Me.GridColumnSistema, Me.GridColumnEnvioCorreo, Me.GridColumnVencPArcialCveAnulada, Me.GridColumn18})
        Me.GridViewPrincipal.GridControl = Me.GridControlPrincipal
        Me.GridViewPrincipal.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "envio_automatico", Me.GridColumnEnvioCorreo, ""), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Recibidos POST", Me.GridColumn13, "{0:n0}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Sitio", Me.GridColumn15, "{0:n0}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Ultimo_Folio", Me.GridColumnUltimoFolInt, "{0:n0}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Folios_Disponibles", Me.GridColumnFolioDisponibles, "{0:n0}"), New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Serial", Me.GridColumn1, "{0:n0}")})
        Me.GridViewPrincipal.Name = "GridViewPrincipal"
        Me.GridViewPrincipal.OptionsView.ShowFooter = True
        '
        'GridColumn6
        '
        Me.GridColumn6.Caption = "idTabla"
        Me.GridColumn6.FieldName = "idTabla"
        Me.GridColumn6.Name = "GridColumn6"
        Me.GridColumn6.Visible = True
        Me.GridColumn6.VisibleIndex = 0
        Me.GridColumn6.Width = 49
        '
        'GridColumn7
        '
        Me.GridColumn7.Caption = "AppCreador"
        Me.GridColumn7.FieldName = "TipoAcceso"
        Me.GridColumn7.Name = "GridColumn7"
        Me.GridColumn7.OptionsColumn.AllowEdit = False
        Me.GridColumn7.OptionsColumn.ReadOnly = True
        Me.GridColumn7.Visible = True
        Me.GridColumn7.VisibleIndex = 1
        Me.GridColumn7.Width = 49
        '
        'GridColumn8
        '
        Me.GridColumn8.Caption = "Omit Simultaneos"
        Me.GridColumn8.FieldName = "OmitirMultitimbres"
        Me.GridColumn8.Name = "GridColumn8"
        Me.GridColumn8.OptionsColumn.AllowEdit = False
        Me.GridColumn8.OptionsColumn.ReadOnly = True
        Me.GridColumn8.Visible = True
        Me.GridColumn8.VisibleIndex = 2
        Me.GridColumn8.Width = 49
        '
        'GridColumn9
        '
        Me.GridColumn9.Caption = "Razon Social"
        Me.GridColumn9.FieldName = "Compañia"
        Me.GridColumn9.Name = "GridColumn9"
        Me.GridColumn9.OptionsColumn.AllowEdit = False
        Me.GridColumn9.OptionsColumn.ReadOnly = True
        Me.GridColumn9.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)})
        Me.GridColumn9.Visible = True
        Me.GridColumn9.VisibleIndex = 3
        Me.GridColumn9.Width = 49
        '
        'GridColumn10
        '
        Me.GridColumn10.Caption = "Proveedor"
        Me.GridColumn10.FieldName = "Proveedor"
        Me.GridColumn10.Name = "GridColumn10"
        Me.GridColumn10.OptionsColumn.AllowEdit = False
        Me.GridColumn10.OptionsColumn.ReadOnly = True
        Me.GridColumn10.Visible = True
        Me.GridColumn10.VisibleIndex = 4
        Me.GridColumn10.Width = 49
        '
        'GridColumn11
        '
        Me.GridColumn11.Caption = "Transmitidos"
        Me.GridColumn11.FieldName = "TipoProceso"
        Me.GridColumn11.Name = "GridColumn11"
        Me.GridColumn11.OptionsColumn.AllowEdit = False
        Me.GridColumn11.OptionsColumn.ReadOnly = True
        Me.GridColumn11.Visible = True
        Me.GridColumn11.VisibleIndex = 5
        Me.GridColumn11.Width = 49
        '
        'GridColumn12
        '
        Me.GridColumn12.Caption = "Tipo Integracion"
        Me.GridColumn12.FieldName = "TipoIntegracion"
        Me.GridColumn12.Name = "GridColumn12"
        Me.GridColumn12.OptionsColumn.AllowEdit = False
        Me.GridColumn12.OptionsColumn.ReadOnly = True
        Me.GridColumn12.Visible = True
        Me.GridColumn12.VisibleIndex = 6
        Me.GridColumn12.Width = 63
        '
        'GridColumn13
        '
        Me.GridColumn13.Caption = "Recibidos POST"
        Me.GridColumn13.DisplayFormat.FormatString = "{0:n0}"
        Me.GridColumn13.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn13.FieldName = "Recibidos POST"
        Me.GridColumn13.Name = "GridColumn13"
        Me.GridColumn13.OptionsColumn.AllowEdit = False
        Me.GridColumn13.OptionsColumn.ReadOnly = True
        Me.GridColumn13.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Recibidos POST", "{0:n0}")})
        Me.GridColumn13.Visible = True
        Me.GridColumn13.VisibleIndex = 7
        Me.GridColumn13.Width = 49
        '
        'GridColumn14
        '
        Me.GridColumn14.Caption = "Recibidos"
        Me.GridColumn14.DisplayFormat.FormatString = "{0:n0}"
        Me.GridColumn14.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn14.FieldName = "Recibidos"
        Me.GridColumn14.Name = "GridColumn14"
        Me.GridColumn14.OptionsColumn.AllowEdit = False
        Me.GridColumn14.OptionsColumn.ReadOnly = True
        Me.GridColumn14.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Recibidos", "{0:n0}")})
        Me.GridColumn14.Visible = True
        Me.GridColumn14.VisibleIndex = 8
        Me.GridColumn14.Width = 49
        '
        'GridColumn15
        '
        Me.GridColumn15.Caption = "Sitio"
        Me.GridColumn15.DisplayFormat.FormatString = "{0:n0}"
        Me.GridColumn15.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn15.FieldName = "Sitio"
        Me.GridColumn15.Name = "GridColumn15"
        Me.GridColumn15.OptionsColumn.AllowEdit = False
        Me.GridColumn15.OptionsColumn.ReadOnly = True
        Me.GridColumn15.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Sitio", "{0:n0}")})
        Me.GridColumn15.Visible = True
        Me.GridColumn15.VisibleIndex = 9
        Me.GridColumn15.Width = 49
        '
        'GridColumnUltimoFolInt
        '
        Me.GridColumnUltimoFolInt.Caption = "int Folio"
        Me.GridColumnUltimoFolInt.DisplayFormat.FormatString = "{0:n0}"
        Me.GridColumnUltimoFolInt.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnUltimoFolInt.FieldName = "Ultimo_Folio"
        Me.GridColumnUltimoFolInt.Name = "GridColumnUltimoFolInt"
        Me.GridColumnUltimoFolInt.OptionsColumn.AllowEdit = False
        Me.GridColumnUltimoFolInt.OptionsColumn.ReadOnly = True
        Me.GridColumnUltimoFolInt.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Ultimo_Folio", "{0:n0}")})
        Me.GridColumnUltimoFolInt.Width = 59
        '
        'GridColumnFolioDisponibles
        '
        Me.GridColumnFolioDisponibles.Caption = "Disponibles"
        Me.GridColumnFolioDisponibles.DisplayFormat.FormatString = "{0:n0}"
        Me.GridColumnFolioDisponibles.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnFolioDisponibles.FieldName = "Folios_Disponibles"
        Me.GridColumnFolioDisponibles.Name = "GridColumnFolioDisponibles"
        Me.GridColumnFolioDisponibles.OptionsColumn.AllowEdit = False
        Me.GridColumnFolioDisponibles.OptionsColumn.ReadOnly = True
        Me.GridColumnFolioDisponibles.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Folios_Disponibles", "{0:n0}")})
        Me.GridColumnFolioDisponibles.Width = 59
        '
        'GridColumn1
        '
        Me.GridColumn1.Caption = "Serial"
        Me.GridColumn1.DisplayFormat.FormatString = "{0:n0}"
        Me.GridColumn1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumn1.FieldName = "Serial"
        Me.GridColumn1.Name = "GridColumn1"
        Me.GridColumn1.OptionsColumn.AllowEdit = False
        Me.GridColumn1.OptionsColumn.ReadOnly = True
        Me.GridColumn1.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Serial", "{0:n0}")})
        Me.GridColumn1.Visible = True
        Me.GridColumn1.VisibleIndex = 10
        Me.GridColumn1.Width = 49
        '
        'GridColumn17
        '
        Me.GridColumn17.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumn17.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumn17.Caption = "Complemento de Pago"
        Me.GridColumn17.FieldName = "Sustitucion"
        Me.GridColumn17.Name = "GridColumn17"
        Me.GridColumn17.OptionsColumn.AllowEdit = False
        Me.GridColumn17.OptionsColumn.ReadOnly = True
        Me.GridColumn17.Visible = True
        Me.GridColumn17.VisibleIndex = 11
        Me.GridColumn17.Width = 42
        '
        'GridColumnExpirado
        '
        Me.GridColumnExpirado.Caption = "Expirado"
        Me.GridColumnExpirado.ColumnEdit = Me.repositoryItemCheckEdit4
        Me.GridColumnExpirado.FieldName = "Expirado"
        Me.GridColumnExpirado.Name = "GridColumnExpirado"
        Me.GridColumnExpirado.OptionsColumn.AllowEdit = False
        Me.GridColumnExpirado.OptionsColumn.ReadOnly = True
        Me.GridColumnExpirado.Visible = True
        Me.GridColumnExpirado.VisibleIndex = 15
        '
        'repositoryItemCheckEdit4
        '
        Me.repositoryItemCheckEdit4.AutoHeight = False
        Me.repositoryItemCheckEdit4.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined
        Me.repositoryItemCheckEdit4.ImageOptions.ImageChecked = Global.ImageResources.tache
        Me.repositoryItemCheckEdit4.Name = "repositoryItemCheckEdit4"
        Me.repositoryItemCheckEdit4.NullStyle = DevExpress.XtraEditors.Controls.StyleIndeterminate.Unchecked
        '
        'GridColumnKey
        '
        Me.GridColumnKey.Caption = "Activar Publicar CFDI"
        Me.GridColumnKey.FieldName = "Key"
        Me.GridColumnKey.Name = "GridColumnKey"
        Me.GridColumnKey.Width = 30
        '
        'GridColumnPAC
        '
        Me.GridColumnPAC.Caption = "PAC"
        Me.GridColumnPAC.FieldName = "pac_nombre"
        Me.GridColumnPAC.Name = "GridColumnPAC"
        Me.GridColumnPAC.Width = 50
        '
        'GridColumnEstacion
        '
        Me.GridColumnEstacion.Caption = "Estación"
        Me.GridColumnEstacion.FieldName = "Estacion"
        Me.GridColumnEstacion.Name = "GridColumnEstacion"
        Me.GridColumnEstacion.OptionsColumn.AllowEdit = False
        Me.GridColumnEstacion.OptionsColumn.AllowShowHide = False
        Me.GridColumnEstacion.OptionsColumn.AllowSize = False
        Me.GridColumnEstacion.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridColumnEstacion.OptionsColumn.ReadOnly = True
        Me.GridColumnEstacion.Width = 30
        '
        'GridColumnNuevoLote
        '
        Me.GridColumnNuevoLote.Caption = "Nuevo"
        Me.GridColumnNuevoLote.FieldName = "Nuevo_Lote"
        Me.GridColumnNuevoLote.Name = "GridColumnNuevoLote"
        Me.GridColumnNuevoLote.OptionsColumn.AllowEdit = False
        Me.GridColumnNuevoLote.OptionsColumn.ReadOnly = True
        Me.GridColumnNuevoLote.ToolTip = "Nuevo Folio"
        Me.GridColumnNuevoLote.Width = 59
        '
        'GridColumnCompania
        '
        Me.GridColumnCompania.Caption = "Compañía"
        Me.GridColumnCompania.FieldName = "Compañía"
        Me.GridColumnCompania.Name = "GridColumnCompania"
        Me.GridColumnCompania.OptionsColumn.AllowEdit = False
        Me.GridColumnCompania.OptionsColumn.ReadOnly = True
        '
        'GridColumnFolios
        '
        Me.GridColumnFolios.Caption = "Folios"
        Me.GridColumnFolios.FieldName = "Folios"
        Me.GridColumnFolios.Name = "GridColumnFolios"
        Me.GridColumnFolios.OptionsColumn.AllowEdit = False
        Me.GridColumnFolios.OptionsColumn.ReadOnly = True
        Me.GridColumnFolios.Width = 50
        '
        'GridColumnSolicitado
        '
        Me.GridColumnSolicitado.Caption = "Solicitado"
        Me.GridColumnSolicitado.DisplayFormat.FormatString = "{0:n0}"
        Me.GridColumnSolicitado.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.GridColumnSolicitado.FieldName = "Solicitado"
        Me.GridColumnSolicitado.Name = "GridColumnSolicitado"
        Me.GridColumnSolicitado.OptionsColumn.AllowEdit = False
        Me.GridColumnSolicitado.OptionsColumn.ReadOnly = True
        Me.GridColumnSolicitado.Width = 40
        '
        'GridColumn19
        '
        Me.GridColumn19.Caption = "Programado"
        Me.GridColumn19.FieldName = "Programado"
        Me.GridColumn19.Name = "GridColumn19"
        Me.GridColumn19.OptionsColumn.AllowEdit = False
        Me.GridColumn19.OptionsColumn.ReadOnly = True
        Me.GridColumn19.Width = 50
        '
        'GridColumnSistema
        '
        Me.GridColumnSistema.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumnSistema.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumnSistema.Caption = "Sistema"
        Me.GridColumnSistema.FieldName = "Ultimos_Recibidos"
        Me.GridColumnSistema.Name = "GridColumnSistema"
        Me.GridColumnSistema.OptionsColumn.AllowEdit = False
        Me.GridColumnSistema.OptionsColumn.ReadOnly = True
        Me.GridColumnSistema.UnboundType = DevExpress.Data.UnboundColumnType.[Integer]
        Me.GridColumnSistema.Visible = True
        Me.GridColumnSistema.VisibleIndex = 13
        Me.GridColumnSistema.Width = 50
        '
        'GridColumnEnvioCorreo
        '
        Me.GridColumnEnvioCorreo.AppearanceHeader.Options.UseTextOptions = True
        Me.GridColumnEnvioCorreo.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.GridColumnEnvioCorreo.Caption = "Acuses de Recibo"
        Me.GridColumnEnvioCorreo.ColumnEdit = Me.repositoryItemCheckEdit4
        Me.GridColumnEnvioCorreo.FieldName = "envio_automatico"
        Me.GridColumnEnvioCorreo.Name = "GridColumnEnvioCorreo"
        Me.GridColumnEnvioCorreo.OptionsColumn.AllowEdit = False
        Me.GridColumnEnvioCorreo.OptionsColumn.ReadOnly = True
        Me.GridColumnEnvioCorreo.Summary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum)})
        Me.GridColumnEnvioCorreo.Visible = True
        Me.GridColumnEnvioCorreo.VisibleIndex = 12
        Me.GridColumnEnvioCorreo.Width = 52
        '
        'GridColumnVencPArcialCveAnulada
        '
        Me.GridColumnVencPArcialCveAnulada.Caption = "Cve anulada"
        Me.GridColumnVencPArcialCveAnulada.ColumnEdit = Me.repositoryItemCheckEdit4
        Me.GridColumnVencPArcialCveAnulada.FieldName = "Vencimiento Parcial de Cve Anulada"
        Me.GridColumnVencPArcialCveAnulada.Name = "GridColumnVencPArcialCveAnulada"
        Me.GridColumnVencPArcialCveAnulada.OptionsColumn.AllowEdit = False
        Me.GridColumnVencPArcialCveAnulada.OptionsColumn.ReadOnly = True
        Me.GridColumnVencPArcialCveAnulada.Visible = True
        Me.GridColumnVencPArcialCveAnulada.VisibleIndex = 14
        '
        'GridColumn18
        '
        Me.GridColumn18.Caption = "Inventario"
        Me.GridColumn18.FieldName = "Inventario"
        Me.GridColumn18.Name = "GridColumn18"
        Me.GridColumn18.OptionsColumn.AllowEdit = False
        Me.GridColumn18.OptionsColumn.ReadOnly = True
        Me.GridColumn18.Visible = True
        Me.GridColumn18.VisibleIndex = 16
        '
        'LayoutView1
        '
        Me.LayoutView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.LayoutViewColumn() {Me.LayoutViewColumn1, Me.LayoutViewColumn2, Me.LayoutViewColumn3, Me.LayoutViewColumn4, Me.LayoutViewColumn5, Me.LayoutViewColumn6, Me.LayoutViewColumn7, Me.LayoutViewColumn8, Me.LayoutViewColumn9})
        Me.LayoutView1.GridControl = Me.GridControlPrincipal
        Me.LayoutView1.Name = "LayoutView1"
        Me.LayoutView1.TemplateCard = Me.LayoutViewCard1
        '
        'LayoutViewColumn1
        '
        Me.LayoutViewColumn1.Caption = "Compañía"
        Me.LayoutViewColumn1.FieldName = "empresa_id"
        Me.LayoutViewColumn1.LayoutViewField = Me.LayoutViewField1
        Me.LayoutViewColumn1.Name = "LayoutViewColumn1"
        Me.LayoutViewColumn1.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField1
        '
        Me.LayoutViewField1.EditorPreferredWidth = 141
        Me.LayoutViewField1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutViewField1.Name = "LayoutViewField1"
        Me.LayoutViewField1.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField1.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn2
        '
        Me.LayoutViewColumn2.Caption = "Razon Social"
        Me.LayoutViewColumn2.FieldName = "Compañía"
        Me.LayoutViewColumn2.LayoutViewField = Me.LayoutViewField2
        Me.LayoutViewColumn2.Name = "LayoutViewColumn2"
        Me.LayoutViewColumn2.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField2
        '
        Me.LayoutViewField2.EditorPreferredWidth = 141
        Me.LayoutViewField2.Location = New System.Drawing.Point(0, 20)
        Me.LayoutViewField2.Name = "LayoutViewField2"
        Me.LayoutViewField2.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField2.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn3
        '
        Me.LayoutViewColumn3.Caption = "Activar Publicar CFDI"
        Me.LayoutViewColumn3.FieldName = "ActivarAddendaBimboME"
        Me.LayoutViewColumn3.LayoutViewField = Me.LayoutViewField3
        Me.LayoutViewColumn3.Name = "LayoutViewColumn3"
        Me.LayoutViewColumn3.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField3
        '
        Me.LayoutViewField3.EditorPreferredWidth = 141
        Me.LayoutViewField3.Location = New System.Drawing.Point(0, 40)
        Me.LayoutViewField3.Name = "LayoutViewField3"
        Me.LayoutViewField3.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField3.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn4
        '
        Me.LayoutViewColumn4.Caption = "RFC"
        Me.LayoutViewColumn4.FieldName = "RFC"
        Me.LayoutViewColumn4.LayoutViewField = Me.LayoutViewField4
        Me.LayoutViewColumn4.Name = "LayoutViewColumn4"
        Me.LayoutViewColumn4.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField4
        '
        Me.LayoutViewField4.EditorPreferredWidth = 141
        Me.LayoutViewField4.Location = New System.Drawing.Point(0, 60)
        Me.LayoutViewField4.Name = "LayoutViewField4"
        Me.LayoutViewField4.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField4.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn5
        '
        Me.LayoutViewColumn5.Caption = "Ultima access AppCreador"
        Me.LayoutViewColumn5.FieldName = "UltimoLogin"
        Me.LayoutViewColumn5.LayoutViewField = Me.LayoutViewField5
        Me.LayoutViewColumn5.Name = "LayoutViewColumn5"
        Me.LayoutViewColumn5.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField5
        '
        Me.LayoutViewField5.EditorPreferredWidth = 141
        Me.LayoutViewField5.Location = New System.Drawing.Point(0, 80)
        Me.LayoutViewField5.Name = "LayoutViewField5"
        Me.LayoutViewField5.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField5.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn6
        '
        Me.LayoutViewColumn6.Caption = "AppCreador"
        Me.LayoutViewColumn6.FieldName = "TipoAcceso"
        Me.LayoutViewColumn6.LayoutViewField = Me.LayoutViewField6
        Me.LayoutViewColumn6.Name = "LayoutViewColumn6"
        Me.LayoutViewColumn6.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField6
        '
        Me.LayoutViewField6.EditorPreferredWidth = 141
        Me.LayoutViewField6.Location = New System.Drawing.Point(0, 100)
        Me.LayoutViewField6.Name = "LayoutViewField6"
        Me.LayoutViewField6.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField6.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn7
        '
        Me.LayoutViewColumn7.Caption = "Activo"
        Me.LayoutViewColumn7.FieldName = "esta_activo"
        Me.LayoutViewColumn7.LayoutViewField = Me.LayoutViewField7
        Me.LayoutViewColumn7.Name = "LayoutViewColumn7"
        Me.LayoutViewColumn7.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField7
        '
        Me.LayoutViewField7.EditorPreferredWidth = 141
        Me.LayoutViewField7.Location = New System.Drawing.Point(0, 120)
        Me.LayoutViewField7.Name = "LayoutViewField7"
        Me.LayoutViewField7.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField7.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn8
        '
        Me.LayoutViewColumn8.Caption = "Omit Simultaneos"
        Me.LayoutViewColumn8.FieldName = "OmitirMultitimbres"
        Me.LayoutViewColumn8.LayoutViewField = Me.LayoutViewField8
        Me.LayoutViewColumn8.Name = "LayoutViewColumn8"
        Me.LayoutViewColumn8.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField8
        '
        Me.LayoutViewField8.EditorPreferredWidth = 141
        Me.LayoutViewField8.Location = New System.Drawing.Point(0, 140)
        Me.LayoutViewField8.Name = "LayoutViewField8"
        Me.LayoutViewField8.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField8.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewColumn9
        '
        Me.LayoutViewColumn9.Caption = "Usa Llave Precodificada"
        Me.LayoutViewColumn9.FieldName = "UsaLlavePreCodificada"
        Me.LayoutViewColumn9.LayoutViewField = Me.LayoutViewField9
        Me.LayoutViewColumn9.Name = "LayoutViewColumn9"
        Me.LayoutViewColumn9.OptionsColumn.AllowEdit = False
        '
        'LayoutViewField9
        '
        Me.LayoutViewField9.EditorPreferredWidth = 141
        Me.LayoutViewField9.Location = New System.Drawing.Point(0, 160)
        Me.LayoutViewField9.Name = "LayoutViewField9"
        Me.LayoutViewField9.Size = New System.Drawing.Size(203, 20)
        Me.LayoutViewField9.TextSize = New System.Drawing.Size(54, 13)
        '
        'LayoutViewCard1
        '
        Me.LayoutViewCard1.HeaderButtonsLocation = DevExpress.Utils.GroupElementLocation.AfterText
        Me.LayoutViewCard1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutViewField1, Me.LayoutViewField2, Me.LayoutViewField3, Me.LayoutViewField4, Me.LayoutViewField5, Me.LayoutViewField6, Me.LayoutViewField7, Me.LayoutViewField8, Me.LayoutViewField9})
        Me.LayoutViewCard1.Name = "LayoutViewCard1"
        '
        'AdvBandedGridView1
        '
        Me.AdvBandedGridView1.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand4})
        Me.AdvBandedGridView1.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.BandedGridColumn1, Me.BandedGridColumn2, Me.BandedGridColumn3, Me.BandedGridColumn4, Me.BandedGridColumn5, Me.BandedGridColumn6, Me.BandedGridColumn7, Me.BandedGridColumn8, Me.BandedGridColumn9})
        Me.AdvBandedGridView1.GridControl = Me.GridControlPrincipal
        Me.AdvBandedGridView1.Name = "AdvBandedGridView1"
        '
        'GridBand4
        '
        Me.GridBand4.Caption = "Consulta Historico"
        Me.GridBand4.Columns.Add(Me.BandedGridColumn1)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn2)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn3)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn4)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn5)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn6)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn7)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn8)
        Me.GridBand4.Columns.Add(Me.BandedGridColumn9)
        Me.GridBand4.Name = "Consulta Historico"
        Me.GridBand4.VisibleIndex = 0
        Me.GridBand4.Width = 675
        '
        'BandedGridColumn1
        '
        Me.BandedGridColumn1.Caption = "Compañía"
        Me.BandedGridColumn1.FieldName = "empresa_id"
        Me.BandedGridColumn1.Name = "BandedGridColumn1"
        Me.BandedGridColumn1.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn1.Visible = True
        '
        'BandedGridColumn2
        '
        Me.BandedGridColumn2.Caption = "Razon Social"
        Me.BandedGridColumn2.FieldName = "Compañía"
        Me.BandedGridColumn2.Name = "BandedGridColumn2"
        Me.BandedGridColumn2.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn2.Visible = True
        '
        'BandedGridColumn3
        '
        Me.BandedGridColumn3.Caption = "Activar Publicar CFDI"
        Me.BandedGridColumn3.FieldName = "ActivarAddendaBimboME"
        Me.BandedGridColumn3.Name = "BandedGridColumn3"
        Me.BandedGridColumn3.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn3.Visible = True
        '
        'BandedGridColumn4
        '
        Me.BandedGridColumn4.Caption = "RFC"
        Me.BandedGridColumn4.FieldName = "RFC"
        Me.BandedGridColumn4.Name = "BandedGridColumn4"
        Me.BandedGridColumn4.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn4.Visible = True
        '
        'BandedGridColumn5
        '
        Me.BandedGridColumn5.Caption = "Ultima access AppCreador"
        Me.BandedGridColumn5.FieldName = "UltimoLogin"
        Me.BandedGridColumn5.Name = "BandedGridColumn5"
        Me.BandedGridColumn5.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn5.Visible = True
        '
        'BandedGridColumn6
        '
        Me.BandedGridColumn6.Caption = "AppCreador"
        Me.BandedGridColumn6.FieldName = "TipoAcceso"
        Me.BandedGridColumn6.Name = "BandedGridColumn6"
        Me.BandedGridColumn6.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn6.Visible = True
        '
        'BandedGridColumn7
        '
        Me.BandedGridColumn7.Caption = "Activo"
        Me.BandedGridColumn7.FieldName = "esta_activo"
        Me.BandedGridColumn7.Name = "BandedGridColumn7"
        Me.BandedGridColumn7.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn7.Visible = True
        '
        'BandedGridColumn8
        '
        Me.BandedGridColumn8.Caption = "Omit Simultaneos"
        Me.BandedGridColumn8.FieldName = "OmitirMultitimbres"
        Me.BandedGridColumn8.Name = "BandedGridColumn8"
        Me.BandedGridColumn8.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn8.Visible = True
        '
        'BandedGridColumn9
        '
        Me.BandedGridColumn9.Caption = "Usa Llave Precodificada"
        Me.BandedGridColumn9.FieldName = "UsaLlavePreCodificada"
        Me.BandedGridColumn9.Name = "BandedGridColumn9"
        Me.BandedGridColumn9.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn9.Visible = True
        '
        'GridView1
        '
        Me.GridView1.Bands.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.GridBand() {Me.GridBand2})
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn() {Me.BandedGridColumn10, Me.BandedGridColumn11, Me.BandedGridColumn12, Me.BandedGridColumn13, Me.BandedGridColumn14, Me.BandedGridColumn15, Me.BandedGridColumn16, Me.BandedGridColumn17, Me.BandedGridColumn18})
        Me.GridView1.GridControl = Me.GridControlPrincipal
        Me.GridView1.Name = "GridView1"
        '
        'GridBand2
        '
        Me.GridBand2.Caption = "Consulta Historico"
        Me.GridBand2.Columns.Add(Me.BandedGridColumn10)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn11)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn12)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn13)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn14)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn15)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn16)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn17)
        Me.GridBand2.Columns.Add(Me.BandedGridColumn18)
        Me.GridBand2.Name = "GridBand2"
        Me.GridBand2.VisibleIndex = 0
        Me.GridBand2.Width = 675
        '
        'BandedGridColumn10
        '
        Me.BandedGridColumn10.Caption = "Compañía"
        Me.BandedGridColumn10.FieldName = "empresa_id"
        Me.BandedGridColumn10.Name = "BandedGridColumn10"
        Me.BandedGridColumn10.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn10.Visible = True
        '
        'BandedGridColumn11
        '
        Me.BandedGridColumn11.Caption = "Razon Social"
        Me.BandedGridColumn11.FieldName = "Compañía"
        Me.BandedGridColumn11.Name = "BandedGridColumn11"
        Me.BandedGridColumn11.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn11.Visible = True
        '
        'BandedGridColumn12
        '
        Me.BandedGridColumn12.Caption = "Activar Publicar CFDI"
        Me.BandedGridColumn12.FieldName = "ActivarAddendaBimboME"
        Me.BandedGridColumn12.Name = "BandedGridColumn12"
        Me.BandedGridColumn12.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn12.Visible = True
        '
        'BandedGridColumn13
        '
        Me.BandedGridColumn13.Caption = "RFC"
        Me.BandedGridColumn13.FieldName = "RFC"
        Me.BandedGridColumn13.Name = "BandedGridColumn13"
        Me.BandedGridColumn13.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn13.Visible = True
        '
        'BandedGridColumn14
        '
        Me.BandedGridColumn14.Caption = "Ultima access AppCreador"
        Me.BandedGridColumn14.FieldName = "UltimoLogin"
        Me.BandedGridColumn14.Name = "BandedGridColumn14"
        Me.BandedGridColumn14.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn14.Visible = True
        '
        'BandedGridColumn15
        '
        Me.BandedGridColumn15.Caption = "AppCreador"
        Me.BandedGridColumn15.FieldName = "TipoAcceso"
        Me.BandedGridColumn15.Name = "BandedGridColumn15"
        Me.BandedGridColumn15.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn15.Visible = True
        '
        'BandedGridColumn16
        '
        Me.BandedGridColumn16.Caption = "Activo"
        Me.BandedGridColumn16.FieldName = "esta_activo"
        Me.BandedGridColumn16.Name = "BandedGridColumn16"
        Me.BandedGridColumn16.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn16.Visible = True
        '
        'BandedGridColumn17
        '
        Me.BandedGridColumn17.Caption = "Omit Simultaneos"
        Me.BandedGridColumn17.FieldName = "OmitirMultitimbres"
        Me.BandedGridColumn17.Name = "BandedGridColumn17"
        Me.BandedGridColumn17.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn17.Visible = True
        '
        'BandedGridColumn18
        '
        Me.BandedGridColumn18.Caption = "Usa Llave Precodificada"
        Me.BandedGridColumn18.FieldName = "UsaLlavePreCodificada"
        Me.BandedGridColumn18.Name = "BandedGridColumn18"
        Me.BandedGridColumn18.OptionsColumn.AllowEdit = False
        Me.BandedGridColumn18.Visible = True
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.GridColumn127, Me.GridColumn128, Me.GridColumn129, Me.GridColumn130, Me.GridColumn131, Me.GridColumn132, Me.GridColumn133, Me.GridColumn134, Me.GridColumn135})
        Me.GridView2.GridControl = Me.GridControlPrincipal
        Me.GridView2.Name = "GridView2"
        '
        'GridColumn127
        '
        Me.GridColumn127.Caption = "Compañía"
        Me.GridColumn127.FieldName = "empresa_id"
        Me.GridColumn127.Name = "GridColumn127"
        Me.GridColumn127.OptionsColumn.AllowEdit = False
        Me.GridColumn127.Visible = True
        Me.GridColumn127.VisibleIndex = 0
        '
        'GridColumn128
        '
        Me.GridColumn128.Caption = "Razon Social"
        Me.GridColumn128.FieldName = "Compañía"
        Me.GridColumn128.Name = "GridColumn128"
        Me.GridColumn128.OptionsColumn.AllowEdit = False
        Me.GridColumn128.Visible = True
        Me.GridColumn128.VisibleIndex = 1
        '
        'GridColumn129
        '
        Me.GridColumn129.Caption = "Activar Publicar CFDI"
        Me.GridColumn129.FieldName = "ActivarAddendaBimboME"
        Me.GridColumn129.Name = "GridColumn129"
        Me.GridColumn129.OptionsColumn.AllowEdit = False
        Me.GridColumn129.Visible = True
        Me.GridColumn129.VisibleIndex = 2
        '
        'GridColumn130
        '
        Me.GridColumn130.Caption = "RFC"
        Me.GridColumn130.FieldName = "RFC"
        Me.GridColumn130.Name = "GridColumn130"
        Me.GridColumn130.OptionsColumn.AllowEdit = False
        Me.GridColumn130.Visible = True
        Me.GridColumn130.VisibleIndex = 3
        '
        'GridColumn131
        '
        Me.GridColumn131.Caption = "Ultima access AppCreador"
        Me.GridColumn131.FieldName = "UltimoLogin"
        Me.GridColumn131.Name = "GridColumn131"
        Me.GridColumn131.OptionsColumn.AllowEdit = False
        Me.GridColumn131.Visible = True
        Me.GridColumn131.VisibleIndex = 4
        '
        'GridColumn132
        '
        Me.GridColumn132.Caption = "AppCreador"
        Me.GridColumn132.FieldName = "TipoAcceso"
        Me.GridColumn132.Name = "GridColumn132"
        Me.GridColumn132.OptionsColumn.AllowEdit = False
        Me.GridColumn132.Visible = True
        Me.GridColumn132.VisibleIndex = 5
        '
        'GridColumn133
        '
        Me.GridColumn133.Caption = "Activo"
        Me.GridColumn133.FieldName = "esta_activo"
        Me.GridColumn133.Name = "GridColumn133"
        Me.GridColumn133.OptionsColumn.AllowEdit = False
        Me.GridColumn133.Visible = True
        Me.GridColumn133.VisibleIndex = 6
        '
        'GridColumn134
        '
        Me.GridColumn134.Caption = "Omit Simultaneos"
        Me.GridColumn134.FieldName = "OmitirMultitimbres"
        Me.GridColumn134.Name = "GridColumn134"
        Me.GridColumn134.OptionsColumn.AllowEdit = False
        Me.GridColumn134.Visible = True
        Me.GridColumn134.VisibleIndex = 7
        '
        'GridColumn135
        '
        Me.GridColumn135.Caption = "Usa Llave Precodificada"
        Me.GridColumn135.FieldName = "UsaLlavePreCodificada"
        Me.GridColumn135.Name = "GridColumn135"
        Me.GridColumn135.OptionsColumn.AllowEdit = False
        Me.GridColumn135.Visible = True
        Me.GridColumn135.VisibleIndex = 8
        '
        'ImageCollection2
        '
        Me.ImageCollection2.ImageStream = CType(resources.GetObject("ImageCollection2.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollection2.Images.SetKeyName(0, "Cloud_Docs.png")
        Me.ImageCollection2.Images.SetKeyName(1, "pell.png")
        '
        'RepositoryItemPictureEdit1
        '
        Me.RepositoryItemPictureEdit1.Name = "RepositoryItemPictureEdit1"
        Me.RepositoryItemPictureEdit1.NullText = "Sin imagen"
        '
        'ImageCollectionPrincipal
        '
        Me.ImageCollectionPrincipal.ImageStream = CType(resources.GetObject("ImageCollectionPrincipal.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollectionPrincipal.Images.SetKeyName(0, "Copy_900270-PPF9985_Document.ico")
        Me.ImageCollectionPrincipal.Images.SetKeyName(1, "UIEdit_484100.ico")
        Me.ImageCollectionPrincipal.Images.SetKeyName(2, "kilometros_24x24.png")
        Me.ImageCollectionPrincipal.Images.SetKeyName(3, "Historico_24x24.png")
        Me.ImageCollectionPrincipal.Images.SetKeyName(4, "Copy_24x24.png")
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroupConfiguración, Me.RibbonPageGroup3, Me.RibbonPageGroupAcusesRecibo, Me.RibbonPageGroupComplementoPago, Me.RibbonPageGroupDetalle, Me.RibbonPageGroup2})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Herramientas"
        '
        'RibbonPageGroupConfiguración
        '
        Me.RibbonPageGroupConfiguración.ItemLinks.Add(Me.RefreshItem)
        Me.RibbonPageGroupConfiguración.ItemLinks.Add(Me.barButtonItemAgregar)
        Me.RibbonPageGroupConfiguración.ItemLinks.Add(Me.barButtonItemEditar)
        Me.RibbonPageGroupConfiguración.ItemLinks.Add(Me.BarButtonItemActivo)
        Me.RibbonPageGroupConfiguración.ItemLinks.Add(Me.barButtonItemRuta)
        Me.RibbonPageGroupConfiguración.ItemLinks.Add(Me.BarButtonItemFoliosEmitidos)
        Me.RibbonPageGroupConfiguración.ItemLinks.Add(Me.BarButtonItem_AppCreador)
        Me.RibbonPageGroupConfiguración.Name = "RibbonPageGroupConfiguración"
        Me.RibbonPageGroupConfiguración.Text = "Configuración"
        '
        'RefreshItem
        '
        Me.RefreshItem.Caption = "Listado"
        Me.RefreshItem.Id = 7
        Me.RefreshItem.ImageOptions.LargeImageIndex = 16
        Me.RefreshItem.Name = "RefreshItem"
        ToolTipTitleItem1.Text = "Listado"
        ToolTipItem1.LeftIndent = 6
        ToolTipItem1.Text = "FRef#Actualizacion"
        ToolTipTitleItem2.LeftIndent = 6
        ToolTipTitleItem2.Text = "Presione F1 para más información"
        SuperToolTip1.Items.Add(ToolTipTitleItem1)
        SuperToolTip1.Items.Add(ToolTipItem1)
        SuperToolTip1.Items.Add(ToolTipSeparatorItem1)
        SuperToolTip1.Items.Add(ToolTipTitleItem2)
        Me.RefreshItem.SuperTip = SuperToolTip1
        '
        'barButtonItemAgregar
        '
        Me.barButtonItemAgregar.Caption = "Agregar"
        Me.barButtonItemAgregar.Id = 8
        Me.barButtonItemAgregar.ImageOptions.LargeImageIndex = 17
        Me.barButtonItemAgregar.Name = "barButtonItemAgregar"
        ToolTipTitleItem3.Text = "Agregar"
        ToolTipItem2.LeftIndent = 6
        ToolTipItem2.Text = "AgregarEsquema"
        ToolTipTitleItem4.LeftIndent = 6
        ToolTipTitleItem4.Text = "Presione F1 para más información"
        SuperToolTip2.Items.Add(ToolTipTitleItem3)
        SuperToolTip2.Items.Add(ToolTipItem2)
        SuperToolTip2.Items.Add(ToolTipSeparatorItem2)
        SuperToolTip2.Items.Add(ToolTipTitleItem4)
        Me.barButtonItemAgregar.SuperTip = SuperToolTip2
        '
        'barButtonItemEditar
        '
        Me.barButtonItemEditar.Caption = "Editar"
        Me.barButtonItemEditar.Id = 9
        Me.barButtonItemEditar.ImageOptions.LargeImageIndex = 18
        Me.barButtonItemEditar.Name = "barButtonItemEditar"
        ToolTipTitleItem5.Text = "Editar"
        ToolTipItem3.LeftIndent = 6
        ToolTipItem3.Text = "EditarEsquema"
        ToolTipTitleItem6.LeftIndent = 6
        ToolTipTitleItem6.Text = "Presione F1 para más información"
        SuperToolTip3.Items.Add(ToolTipTitleItem5)
        SuperToolTip3.Items.Add(ToolTipItem3)
        SuperToolTip3.Items.Add(ToolTipSeparatorItem3)
        SuperToolTip3.Items.Add(ToolTipTitleItem6)
        Me.barButtonItemEditar.SuperTip = SuperToolTip3
        '
        'BarButtonItemActivo
        '
        Me.BarButtonItemActivo.Caption = "Activo/Inactivo"
        Me.BarButtonItemActivo.Id = 10
        Me.BarButtonItemActivo.ImageOptions.LargeImageIndex = 15
        Me.BarButtonItemActivo.Name = "BarButtonItemActivo"
        ToolTipTitleItem7.Text = "Activo/Inactivo"
        ToolTipItem4.LeftIndent = 6
        ToolTipItem4.Text = "ActivarInactivarCerificados"
        ToolTipTitleItem8.LeftIndent = 6
        ToolTipTitleItem8.Text = "Presione F1 para más información"
        SuperToolTip4.Items.Add(ToolTipTitleItem7)
        SuperToolTip4.Items.Add(ToolTipItem4)
        SuperToolTip4.Items.Add(ToolTipSeparatorItem4)
        SuperToolTip4.Items.Add(ToolTipTitleItem8)
        Me.BarButtonItemActivo.SuperTip = SuperToolTip4
        '
        'barButtonItemRuta
        '
        Me.barButtonItemRuta.Caption = "Ruta"
        Me.barButtonItemRuta.Id = 22
        Me.barButtonItemRuta.ImageOptions.LargeImageIndex = 29
        Me.barButtonItemRuta.Name = "barButtonItemRuta"
        '
        'BarButtonItemFoliosEmitidos
        '
        Me.BarButtonItemFoliosEmitidos.Caption = "Folios Emitidos"
        Me.BarButtonItemFoliosEmitidos.Id = 31
        Me.BarButtonItemFoliosEmitidos.ImageOptions.LargeImageIndex = 35
        Me.BarButtonItemFoliosEmitidos.Name = "BarButtonItemFoliosEmitidos"
        '
        'BarButtonItem_AppCreador
        '
        Me.BarButtonItem_AppCreador.Caption = "AppCreador"
        Me.BarButtonItem_AppCreador.Enabled = False
        Me.BarButtonItem_AppCreador.Id = 33
        Me.BarButtonItem_AppCreador.ImageOptions.LargeImageIndex = 19
        Me.BarButtonItem_AppCreador.Name = "BarButtonItem_AppCreador"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItemConstanciaRetenciones)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItemRetimbrar)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItemRetimbrarProvisionales)
        Me.RibbonPageGroup3.ItemLinks.Add(Me.barButtonItemCancelacionMasiva)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Facturas"
        '
        'barButtonItemConstanciaRetenciones
        '
        Me.barButtonItemConstanciaRetenciones.Caption = "Constancia de Retenciones"
        Me.barButtonItemConstanciaRetenciones.Id = 29
        Me.barButtonItemConstanciaRetenciones.ImageOptions.LargeImageIndex = 10
        Me.barButtonItemConstanciaRetenciones.Name = "barButtonItemConstanciaRetenciones"
        '
        'barButtonItemRetimbrar
        '
        Me.barButtonItemRetimbrar.Caption = "Resolver Por Cancelar"
        Me.barButtonItemRetimbrar.Id = 16
        Me.barButtonItemRetimbrar.ImageOptions.LargeImageIndex = 21
        Me.barButtonItemRetimbrar.Name = "barButtonItemRetimbrar"
        '
        'barButtonItemRetimbrarProvisionales
        '
        Me.barButtonItemRetimbrarProvisionales.Caption = "Resolver Por timbrar"
        Me.barButtonItemRetimbrarProvisionales.Id = 13
        Me.barButtonItemRetimbrarProvisionales.ImageOptions.LargeImageIndex = 20
        Me.barButtonItemRetimbrarProvisionales.Name = "barButtonItemRetimbrarProvisionales"
        '
        'barButtonItemCancelacionMasiva
        '
        Me.barButtonItemCancelacionMasiva.Caption = "Cancelación Masiva"
        Me.barButtonItemCancelacionMasiva.Id = 32
        Me.barButtonItemCancelacionMasiva.Name = "barButtonItemCancelacionMasiva"
        '
        'RibbonPageGroupAcusesRecibo
        '
        Me.RibbonPageGroupAcusesRecibo.ItemLinks.Add(Me.barButtonItemAcuseRecibo)
        Me.RibbonPageGroupAcusesRecibo.Name = "RibbonPageGroupAcusesRecibo"
        Me.RibbonPageGroupAcusesRecibo.Text = "Acuses de Recibo"
        Me.RibbonPageGroupAcusesRecibo.Visible = False
        '
        'barButtonItemAcuseRecibo
        '
        Me.barButtonItemAcuseRecibo.Caption = "Acuse de Recibo"
        Me.barButtonItemAcuseRecibo.Id = 20
        Me.barButtonItemAcuseRecibo.ImageOptions.LargeImageIndex = 27
        Me.barButtonItemAcuseRecibo.Name = "barButtonItemAcuseRecibo"
        '
        'RibbonPageGroupComplementoPago
        '
        Me.RibbonPageGroupComplementoPago.ItemLinks.Add(Me.BarSubItemComplementoPago)
        Me.RibbonPageGroupComplementoPago.Name = "RibbonPageGroupComplementoPago"
        Me.RibbonPageGroupComplementoPago.Text = "Complemento de Pago"
        Me.RibbonPageGroupComplementoPago.Visible = False
        '
        'BarSubItemComplementoPago
        '
        Me.BarSubItemComplementoPago.Caption = "Sistema"
        Me.BarSubItemComplementoPago.Description = "Complementos de pago"
        Me.BarSubItemComplementoPago.Hint = "Opciones de complementos de pago"
        Me.BarSubItemComplementoPago.Id = 24
        Me.BarSubItemComplementoPago.ImageOptions.LargeImageIndex = 31
        Me.BarSubItemComplementoPago.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem_GeneracionComplementoPago), New DevExpress.XtraBars.LinkPersistInfo(Me.barButtonItemRetimbraComplPago), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem_RecepcionPago)})
        Me.BarSubItemComplementoPago.Name = "BarSubItemComplementoPago"
        '
        'BarButtonItem_GeneracionComplementoPago
        '
        Me.BarButtonItem_GeneracionComplementoPago.Caption = "Generación de Complementos de Pago"
        Me.BarButtonItem_GeneracionComplementoPago.Description = "Genera los complementos de pago"
        Me.BarButtonItem_GeneracionComplementoPago.Id = 25
        Me.BarButtonItem_GeneracionComplementoPago.ImageOptions.ImageIndex = 6
        Me.BarButtonItem_GeneracionComplementoPago.ImageOptions.LargeImageIndex = 32
        Me.BarButtonItem_GeneracionComplementoPago.Name = "BarButtonItem_GeneracionComplementoPago"
        '
        'barButtonItemRetimbraComplPago
        '
        Me.barButtonItemRetimbraComplPago.Caption = "Retimbrar Complementos de Pago"
        Me.barButtonItemRetimbraComplPago.Description = "Retimbra los complementos de pago"
        Me.barButtonItemRetimbraComplPago.Id = 21
        Me.barButtonItemRetimbraComplPago.ImageOptions.ImageIndex = 5
        Me.barButtonItemRetimbraComplPago.ImageOptions.LargeImageIndex = 33
        Me.barButtonItemRetimbraComplPago.Name = "barButtonItemRetimbraComplPago"
        '
        'BarButtonItem_RecepcionPago
        '
        Me.BarButtonItem_RecepcionPago.Caption = "Comprobante de Retenciones e Información de pago"
        Me.BarButtonItem_RecepcionPago.Description = "Genera el comprobante de retenciones e información de pago"
        Me.BarButtonItem_RecepcionPago.Id = 28
        Me.BarButtonItem_RecepcionPago.ImageOptions.ImageIndex = 7
        Me.BarButtonItem_RecepcionPago.ImageOptions.LargeImageIndex = 34
        Me.BarButtonItem_RecepcionPago.Name = "BarButtonItem_RecepcionPago"
        '
        'RibbonPageGroupDetalle
        '
        Me.RibbonPageGroupDetalle.ItemLinks.Add(Me.barButtonItemSeries)
        Me.RibbonPageGroupDetalle.ItemLinks.Add(Me.barButtonItemAgregarSeries)
        Me.RibbonPageGroupDetalle.ItemLinks.Add(Me.barButtonItemUsuariosActivos)
        Me.RibbonPageGroupDetalle.Name = "RibbonPageGroupDetalle"
        Me.RibbonPageGroupDetalle.Text = "Detalle"
        '
        'barButtonItemSeries
        '
        Me.barButtonItemSeries.Caption = "Series"
        Me.barButtonItemSeries.Id = 11
        Me.barButtonItemSeries.ImageOptions.LargeImageIndex = 24
        Me.barButtonItemSeries.Name = "barButtonItemSeries"
        ToolTipTitleItem9.Text = "Series"
        ToolTipItem5.LeftIndent = 6
        ToolTipItem5.Text = "SeriesUsuario"
        ToolTipTitleItem10.LeftIndent = 6
        ToolTipTitleItem10.Text = "Presione F1 para más información"
        SuperToolTip5.Items.Add(ToolTipTitleItem9)
        SuperToolTip5.Items.Add(ToolTipItem5)
        SuperToolTip5.Items.Add(ToolTipSeparatorItem5)
        SuperToolTip5.Items.Add(ToolTipTitleItem10)
        Me.barButtonItemSeries.SuperTip = SuperToolTip5
        '
        'barButtonItemAgregarSeries
        '
        Me.barButtonItemAgregarSeries.Caption = "Agregar Series"
        Me.barButtonItemAgregarSeries.Id = 12
        Me.barButtonItemAgregarSeries.ImageOptions.LargeImageIndex = 23
        Me.barButtonItemAgregarSeries.Name = "barButtonItemAgregarSeries"
        ToolTipTitleItem11.Text = "Agregar Series"
        ToolTipItem6.LeftIndent = 6
        ToolTipItem6.Text = "Auxiliar"
        ToolTipTitleItem12.LeftIndent = 6
        ToolTipTitleItem12.Text = "Presione F1 para más información"
        SuperToolTip6.Items.Add(ToolTipTitleItem11)
        SuperToolTip6.Items.Add(ToolTipItem6)
        SuperToolTip6.Items.Add(ToolTipSeparatorItem6)
        SuperToolTip6.Items.Add(ToolTipTitleItem12)
        Me.barButtonItemAgregarSeries.SuperTip = SuperToolTip6
        '
        'barButtonItemUsuariosActivos
        '
        Me.barButtonItemUsuariosActivos.Caption = "Buscar"
        Me.barButtonItemUsuariosActivos.Id = 17
        Me.barButtonItemUsuariosActivos.ImageOptions.LargeImageIndex = 22
        Me.barButtonItemUsuariosActivos.Name = "barButtonItemUsuariosActivos"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonItemBloquearUsuario)
        Me.RibbonPageGroup2.ItemLinks.Add(Me.barButtonUsuariosEnviarCorreos)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "Publicación por sitio de CFDI y estados de Cuenta"
        '
        'barButtonItemBloquearUsuario
        '
        Me.barButtonItemBloquearUsuario.Caption = "Bloquear Servicios"
        Me.barButtonItemBloquearUsuario.Id = 18
        Me.barButtonItemBloquearUsuario.ImageOptions.LargeImageIndex = 26
        Me.barButtonItemBloquearUsuario.Name = "barButtonItemBloquearUsuario"
        '
        'barButtonUsuariosEnviarCorreos
        '
        Me.barButtonUsuariosEnviarCorreos.Caption = "Enviar Correos"
        Me.barButtonUsuariosEnviarCorreos.Id = 19
        Me.barButtonUsuariosEnviarCorreos.ImageOptions.LargeImageIndex = 25
        Me.barButtonUsuariosEnviarCorreos.Name = "barButtonUsuariosEnviarCorreos"
        '
        'ImageCollectionLarge
        '
        Me.ImageCollectionLarge.ImageSize = New System.Drawing.Size(32, 32)
        Me.ImageCollectionLarge.ImageStream = CType(resources.GetObject("ImageCollectionLarge.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.ImageCollectionLarge.Images.SetKeyName(0, "Imagen00.png")
        Me.ImageCollectionLarge.Images.SetKeyName(1, "Imagen01.png")
        Me.ImageCollectionLarge.Images.SetKeyName(2, "Imagen02.png")
        Me.ImageCollectionLarge.Images.SetKeyName(3, "Imagen03.png")
        Me.ImageCollectionLarge.Images.SetKeyName(4, "Imagen04.png")
        Me.ImageCollectionLarge.Images.SetKeyName(5, "Imagen05.png")
        Me.ImageCollectionLarge.Images.SetKeyName(6, "Imagen06.png")
        Me.ImageCollectionLarge.Images.SetKeyName(7, "Imagen07.png")
        Me.ImageCollectionLarge.Images.SetKeyName(8, "Imagen08.png")
        Me.ImageCollectionLarge.Images.SetKeyName(9, "Imagen09.png")
        Me.ImageCollectionLarge.Images.SetKeyName(10, "Imagen10.png")
        Me.ImageCollectionLarge.Images.SetKeyName(11, "Imagen11.png")
        Me.ImageCollectionLarge.Images.SetKeyName(12, "Imagen12.png")
        Me.ImageCollectionLarge.Images.SetKeyName(13, "Imagen13.png")
        Me.ImageCollectionLarge.Images.SetKeyName(14, "Imagen14.png")
        Me.ImageCollectionLarge.Images.SetKeyName(15, "Imagen15.png")
        Me.ImageCollectionLarge.Images.SetKeyName(16, "Imagen16.png")
        Me.ImageCollectionLarge.Images.SetKeyName(17, "Imagen17.png")
        Me.ImageCollectionLarge.Images.SetKeyName(18, "Imagen18.png")
        Me.ImageCollectionLarge.Images.SetKeyName(19, "Imagen19.png")
        Me.ImageCollectionLarge.Images.SetKeyName(20, "Imagen20.png")
        Me.ImageCollectionLarge.Images.SetKeyName(21, "Imagen21.png")
        Me.ImageCollectionLarge.Images.SetKeyName(22, "Copy_900270-PPF9985_Document.ico")
        Me.ImageCollectionLarge.Images.SetKeyName(23, "Imagen23.png")
        Me.ImageCollectionLarge.Images.SetKeyName(24, "Imagen07.png")
        Me.ImageCollectionLarge.Images.SetKeyName(25, "Imagen25.png")
        Me.ImageCollectionLarge.Images.SetKeyName(26, "Imagen26.png")
        Me.ImageCollectionLarge.Images.SetKeyName(27, "Imagen27.png")
        Me.ImageCollectionLarge.Images.SetKeyName(28, "Imagen28.png")
        Me.ImageCollectionLarge.Images.SetKeyName(29, "Imagen29.png")
        Me.ImageCollectionLarge.Images.SetKeyName(30, "Imagen30.png")
        Me.ImageCollectionLarge.Images.SetKeyName(31, "kilometros_24x24.png")
        Me.ImageCollectionLarge.Images.SetKeyName(32, "Copy_24x24.png")
        Me.ImageCollectionLarge.Images.SetKeyName(33, "Historico_24x24.png")
        Me.ImageCollectionLarge.Images.SetKeyName(34, "PLUS_24x24.png")
        Me.ImageCollectionLarge.Images.SetKeyName(35, "Imagen35.png")
        '
        'PanelControl4
        '
        Me.PanelControl4.Controls.Add(Me.ComboBoxEditEjercicio)
        Me.PanelControl4.Controls.Add(Me.LabelControl3)
        Me.PanelControl4.Controls.Add(Me.SpinEditAnio)
        Me.PanelControl4.Controls.Add(Me.LabelControl6)
        Me.PanelControl4.Controls.Add(Me.SimpleButtonBuscar)
        Me.PanelControl4.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl4.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl4.Name = "PanelControl4"
        Me.PanelControl4.Size = New System.Drawing.Size(1182, 39)
        Me.PanelControl4.TabIndex = 0
        '
        'ComboBoxEditEjercicio
        '
        Me.ComboBoxEditEjercicio.Location = New System.Drawing.Point(137, 7)
        Me.ComboBoxEditEjercicio.Name = "ComboBoxEditEjercicio"
        Me.ComboBoxEditEjercicio.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.ComboBoxEditEjercicio.Properties.Items.AddRange(New Object() {"Inventario", "Programado", "text", "Eliminar", "Numerica", "Ordenar", "Opción 7", "Opción 8", "Opción 9", "Opción 10", "Opción 11", "Opción 12"})
        Me.ComboBoxEditEjercicio.Size = New System.Drawing.Size(100, 20)
        Me.ComboBoxEditEjercicio.TabIndex = 11
        '
        'LabelControl3
        '
        Me.LabelControl3.Location = New System.Drawing.Point(108, 10)
        Me.LabelControl3.Name = "LabelControl3"
        Me.LabelControl3.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl3.TabIndex = 10
        Me.LabelControl3.Text = "Filtrar"
        '
        'SpinEditAnio
        '
        Me.SpinEditAnio.EditValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.SpinEditAnio.Location = New System.Drawing.Point(41, 7)
        Me.SpinEditAnio.Name = "SpinEditAnio"
        Me.SpinEditAnio.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton()})
        Me.SpinEditAnio.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SpinEditAnio.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric
        Me.SpinEditAnio.Properties.IsFloatValue = False
        Me.SpinEditAnio.Properties.Mask.EditMask = "\d\d\d\d"
        Me.SpinEditAnio.Properties.MaxLength = 4
        Me.SpinEditAnio.Properties.MaxValue = New Decimal(New Integer() {2100, 0, 0, 0})
        Me.SpinEditAnio.Properties.MinValue = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.SpinEditAnio.Size = New System.Drawing.Size(61, 20)
        Me.SpinEditAnio.TabIndex = 9
        '
        'LabelControl6
        '
        Me.LabelControl6.Location = New System.Drawing.Point(12, 10)
        Me.LabelControl6.Name = "LabelControl6"
        Me.LabelControl6.Size = New System.Drawing.Size(23, 13)
        Me.LabelControl6.TabIndex = 8
        Me.LabelControl6.Text = "Tipo:"
        '
        'SimpleButtonBuscar
        '
        Me.SimpleButtonBuscar.Location = New System.Drawing.Point(243, 6)
        Me.SimpleButtonBuscar.Name = "SimpleButtonBuscar"
        Me.SimpleButtonBuscar.Size = New System.Drawing.Size(75, 23)
        Me.SimpleButtonBuscar.TabIndex = 7
        Me.SimpleButtonBuscar.Text = "Buscar"
        '
        'barButtonItemVerDetalle
        '
        Me.barButtonItemVerDetalle.Caption = "Detalle"
        Me.barButtonItemVerDetalle.Id = 30
        Me.barButtonItemVerDetalle.ImageOptions.ImageIndex = 1
        Me.barButtonItemVerDetalle.Name = "barButtonItemVerDetalle"
        '
        'XtraProgressControl1
        '
        Me.XtraProgressControl1.Location = New System.Drawing.Point(315, 133)
        Me.XtraProgressControl1.MaxValue = 100
        Me.XtraProgressControl1.MinValue = 0
        Me.XtraProgressControl1.Name = "XtraProgressControl1"
        Me.XtraProgressControl1.ShowPorcentage = False
        Me.XtraProgressControl1.Size = New System.Drawing.Size(150, 150)
        Me.XtraProgressControl1.[Step] = 0
        Me.XtraProgressControl1.TabIndex = 7
        Me.XtraProgressControl1.Value = 0
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(0, 404)
        Me.GridControl1.MainView = Me.GridView4
        Me.GridControl1.MenuManager = Me.RibbonControl
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(12, 10)
        Me.GridControl1.TabIndex = 8
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView4})
        Me.GridControl1.Visible = False
        '
        'GridView4
        '
        Me.GridView4.GridControl = Me.GridControl1
        Me.GridView4.Name = "GridView4"
        '
        'ProgressPanelFacturas
        '
        Me.ProgressPanelFacturas.Appearance.BackColor = System.Drawing.Color.Transparent
        Me.ProgressPanelFacturas.Appearance.Options.UseBackColor = True
        Me.ProgressPanelFacturas.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.ProgressPanelFacturas.AppearanceCaption.Options.UseFont = True
        Me.ProgressPanelFacturas.AppearanceDescription.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ProgressPanelFacturas.AppearanceDescription.Options.UseFont = True
        Me.ProgressPanelFacturas.BarAnimationElementThickness = 2
        Me.ProgressPanelFacturas.Caption = "Loading"
        Me.ProgressPanelFacturas.Description = "Please wait"
        Me.ProgressPanelFacturas.Location = New System.Drawing.Point(471, 180)
        Me.ProgressPanelFacturas.Name = "ProgressPanelFacturas"
        Me.ProgressPanelFacturas.Size = New System.Drawing.Size(312, 67)
        Me.ProgressPanelFacturas.TabIndex = 9
        Me.ProgressPanelFacturas.Text = "ProgressPanelFacturas"
        Me.ProgressPanelFacturas.UseWaitCursor = True
        Me.ProgressPanelFacturas.Visible = False
        '
        'InvoiceRibbonForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(1182, 579)
        Me.Name = "ValidaNET"
        Me.Text = "Verifica Nodos"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemCheckEdit3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControlPrincipal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridViewPrincipal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.repositoryItemCheckEdit4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewField9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutViewCard1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdvBandedGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollection2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemPictureEdit1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollectionPrincipal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageCollectionLarge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl4.ResumeLayout(False)
        Me.PanelControl4.PerformLayout()
        CType(Me.ComboBoxEditEjercicio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SpinEditAnio.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
