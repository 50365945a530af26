namespace AuditaNET.Forms.Paper
{
  public partial class xANP100017 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
  {
    #region Windows Form Designer generated code

    /// <summary> 
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
      DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
      DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
      DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
      DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
      DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
      DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
      DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
      DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
      DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100017));
      this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
      this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.ExportarBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.barButtonItemExportar2 = new DevExpress.XtraBars.BarButtonItem();
      this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
      this.barButtonItemPreview = new DevExpress.XtraBars.BarButtonItem();
      this.NotificarBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.barButtonItemResumen = new DevExpress.XtraBars.BarButtonItem();
      this.NotificaionribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
      this.NotificacionesbarSubItem = new DevExpress.XtraBars.BarSubItem();
      this.MarcarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.DesmarcarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.PlantillasbarSubItem = new DevExpress.XtraBars.BarSubItem();
      this.Plantilla01barButtonIte = new DevExpress.XtraBars.BarButtonItem();
      this.Plantilla02barButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.Plantilla03barButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.Plantilla04barButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.Plantlla05barButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.Plantilla06barButtonItem = new DevExpress.XtraBars.BarButtonItem();
      this.barListItem1 = new DevExpress.XtraBars.BarListItem();
      this.barListItem2 = new DevExpress.XtraBars.BarListItem();
      this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
      this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(global::LORVAVEX.MINETRA.WinForms.WaitForm1), true, true);
      this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
      this.gridControl1 = new DevExpress.XtraGrid.GridControl();
      this.ReporteComparativogridView = new DevExpress.XtraGrid.Views.Grid.GridView();
      this.gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CompanyCode = new DevExpress.XtraGrid.Columns.GridColumn();
      this.ProfitCenter = new DevExpress.XtraGrid.Columns.GridColumn();
      this.NumeroProveedor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.RFCProveedor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Nombre = new DevExpress.XtraGrid.Columns.GridColumn();
      this.DoctoRegistro = new DevExpress.XtraGrid.Columns.GridColumn();
      this.FechaRegistro = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Monto = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Moneda = new DevExpress.XtraGrid.Columns.GridColumn();
      this.MontoML = new DevExpress.XtraGrid.Columns.GridColumn();
      this.UUID = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Factura = new DevExpress.XtraGrid.Columns.GridColumn();
      this.FechaPago = new DevExpress.XtraGrid.Columns.GridColumn();
      this.DoctodePago39 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.MontoPagoFactura = new DevExpress.XtraGrid.Columns.GridColumn();
      this.MontoMN = new DevExpress.XtraGrid.Columns.GridColumn();
      this.TipodeCambio = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATFolioFactura = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATUUIDCompl = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATEmitido = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATFechaEmisor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATRFCEmisor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATNombreEmisor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATRFCReceptor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATMoneda = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATMonto = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATMontoFactura = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Dif_Factura = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Dif_Pago = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Dif_SAT = new DevExpress.XtraGrid.Columns.GridColumn();
      this.TipoCambioSAT = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATUUIDFactura = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SATReferencia = new DevExpress.XtraGrid.Columns.GridColumn();
      this.NodosPago = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CCNivelEscalacion = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CCCompanyCode = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CCPlanta = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CCNombreContacto = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CCTel1 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CCCorreo = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVNumeroVendor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVPais = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVNombreProveedor = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVNombreProveedor2 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVCiudad = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVCodigoPostal = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVStreet = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVTaxNumber1 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVTaxNumber2 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVTelefono1 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVVATRegNo = new DevExpress.XtraGrid.Columns.GridColumn();
      this.PVCorreo = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Vencimiento = new DevExpress.XtraGrid.Columns.GridColumn();
      this.gridColumnCantidad = new DevExpress.XtraGrid.Columns.GridColumn();
      this.MetodoDePagoSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.CategoriagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.ErroresgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
      this.SAP = new DevExpress.XtraGrid.Columns.GridColumn();
      this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.SAT = new DevExpress.XtraGrid.Columns.GridColumn();
      this.StatusP = new DevExpress.XtraGrid.Columns.GridColumn();
      this.ValidarMonto = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Notificar = new DevExpress.XtraGrid.Columns.GridColumn();
      this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.Plantilla1 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Plantilla1repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.Plantilla2 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Plantilla2repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.Plantilla3 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Plantilla3repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.Plantilla4 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Plantilla4repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.Plantilla5 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Plantilla5repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.Plantilla6 = new DevExpress.XtraGrid.Columns.GridColumn();
      this.Plantilla6repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
      this.ListaCorreos = new DevExpress.XtraGrid.Columns.GridColumn();
      this.NivelEscalacionrepositoryItemComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
      this.EscalaEnviorepositoryItemComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
      this.repositoryItemComboBox3 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
      this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
      ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
      this.ClientPanel.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.ReporteComparativogridView)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla1repositoryItemCheckEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla2repositoryItemCheckEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla3repositoryItemCheckEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla4repositoryItemCheckEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla5repositoryItemCheckEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla6repositoryItemCheckEdit)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.NivelEscalacionrepositoryItemComboBox)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.EscalaEnviorepositoryItemComboBox)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox3)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
      this.panelControl1.SuspendLayout();
      this.SuspendLayout();
      // 
      // RibbonControl
      // 
      this.RibbonControl.ExpandCollapseItem.Id = 0;
      this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ExportarBarButtonItem,
            this.NotificarBarButtonItem,
            this.NotificacionesbarSubItem,
            this.barButtonItem1,
            this.barListItem1,
            this.barListItem2,
            this.PlantillasbarSubItem,
            this.Plantilla01barButtonIte,
            this.Plantilla02barButtonItem,
            this.Plantilla03barButtonItem,
            this.Plantilla04barButtonItem,
            this.Plantlla05barButtonItem,
            this.Plantilla06barButtonItem,
            this.MarcarbarButtonItem,
            this.DesmarcarbarButtonItem,
            this.barButtonItemResumen,
            this.barButtonItemPreview,
            this.barButtonItemExportar2,
            this.barButtonItem2});
      this.RibbonControl.LargeImages = this.LargeImageCollection;
      this.RibbonControl.MaxItemId = 38;
      this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
      this.RibbonControl.Size = new System.Drawing.Size(1360, 130);
      this.RibbonControl.Toolbar.ShowCustomizeItem = false;
      // 
      // ClientPanel
      // 
      this.ClientPanel.Controls.Add(this.panelControl1);
      this.ClientPanel.Location = new System.Drawing.Point(0, 130);
      this.ClientPanel.RightToLeft = System.Windows.Forms.RightToLeft.Yes;
      this.ClientPanel.Size = new System.Drawing.Size(1360, 596);
      // 
      // GeneralSmallImageCollection
      // 
      this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
      this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
      this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
      this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
      this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
      this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
      this.GeneralSmallImageCollection.Images.SetKeyName(5, "activar.png");
      // 
      // ribbonPage1
      // 
      this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.NotificaionribbonPageGroup});
      this.ribbonPage1.Name = "ribbonPage1";
      this.ribbonPage1.Text = "Opciones";
      // 
      // ribbonPageGroup1
      // 
      this.ribbonPageGroup1.ItemLinks.Add(this.ExportarBarButtonItem);
      this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItemExportar2);
      this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem2);
      this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItemPreview);
      this.ribbonPageGroup1.ItemLinks.Add(this.NotificarBarButtonItem);
      this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItemResumen);
      this.ribbonPageGroup1.Name = "ribbonPageGroup1";
      this.ribbonPageGroup1.Text = "Herramientas";
      // 
      // ExportarBarButtonItem
      // 
      this.ExportarBarButtonItem.Caption = "Exportar";
      this.ExportarBarButtonItem.Id = 9;
      this.ExportarBarButtonItem.ImageOptions.LargeImageIndex = 1;
      this.ExportarBarButtonItem.Name = "ExportarBarButtonItem";
      this.ExportarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      this.ExportarBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarBarButtonItem_ItemClick);
      // 
      // barButtonItemExportar2
      // 
      this.barButtonItemExportar2.Caption = "Exportar a Excel 2";
      this.barButtonItemExportar2.Id = 36;
      this.barButtonItemExportar2.ImageOptions.LargeImageIndex = 1;
      this.barButtonItemExportar2.Name = "barButtonItemExportar2";
      this.barButtonItemExportar2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      toolTipTitleItem5.Text = "Exportar a Excel 2";
      toolTipItem5.LeftIndent = 6;
      toolTipItem5.Text = "Envia los resultados del reporte a un archivo de sencillo sin colores y fondos.";
      toolTipTitleItem6.LeftIndent = 6;
      toolTipTitleItem6.Text = "RalleNia";
      superToolTip3.Items.Add(toolTipTitleItem5);
      superToolTip3.Items.Add(toolTipItem5);
      superToolTip3.Items.Add(toolTipSeparatorItem3);
      superToolTip3.Items.Add(toolTipTitleItem6);
      this.barButtonItemExportar2.SuperTip = superToolTip3;
      this.barButtonItemExportar2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemExportar2_ItemClick);
      // 
      // barButtonItem2
      // 
      this.barButtonItem2.Caption = "Exportar a CSV";
      this.barButtonItem2.Id = 37;
      this.barButtonItem2.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.csv2;
      this.barButtonItem2.Name = "barButtonItem2";
      this.barButtonItem2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem2_ItemClick);
      // 
      // barButtonItemPreview
      // 
      this.barButtonItemPreview.Caption = "Vista Previa";
      this.barButtonItemPreview.Id = 35;
      this.barButtonItemPreview.ImageOptions.LargeImageIndex = 4;
      this.barButtonItemPreview.Name = "barButtonItemPreview";
      this.barButtonItemPreview.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      this.barButtonItemPreview.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemPreview_ItemClick);
      // 
      // NotificarBarButtonItem
      // 
      this.NotificarBarButtonItem.Caption = "Notificar";
      this.NotificarBarButtonItem.Id = 10;
      this.NotificarBarButtonItem.ImageOptions.LargeImageIndex = 3;
      this.NotificarBarButtonItem.Name = "NotificarBarButtonItem";
      this.NotificarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      this.NotificarBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.NotificarBarButtonItem_ItemClick);
      // 
      // barButtonItemResumen
      // 
      this.barButtonItemResumen.Caption = "Resumen";
      this.barButtonItemResumen.Id = 34;
      this.barButtonItemResumen.ImageOptions.LargeImageIndex = 0;
      this.barButtonItemResumen.Name = "barButtonItemResumen";
      this.barButtonItemResumen.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
      toolTipTitleItem7.Text = "Resumen";
      toolTipItem6.LeftIndent = 6;
      toolTipItem6.Text = "Genera un resumen general del reporte de complementos de pagos AP";
      toolTipTitleItem8.LeftIndent = 6;
      toolTipTitleItem8.Text = "RalleNia";
      superToolTip4.Items.Add(toolTipTitleItem7);
      superToolTip4.Items.Add(toolTipItem6);
      superToolTip4.Items.Add(toolTipSeparatorItem4);
      superToolTip4.Items.Add(toolTipTitleItem8);
      this.barButtonItemResumen.SuperTip = superToolTip4;
      this.barButtonItemResumen.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemResumen_ItemClick);
      // 
      // NotificaionribbonPageGroup
      // 
      this.NotificaionribbonPageGroup.ItemLinks.Add(this.NotificacionesbarSubItem);
      this.NotificaionribbonPageGroup.ItemLinks.Add(this.PlantillasbarSubItem);
      this.NotificaionribbonPageGroup.Name = "NotificaionribbonPageGroup";
      this.NotificaionribbonPageGroup.Text = "Opciones";
      // 
      // NotificacionesbarSubItem
      // 
      this.NotificacionesbarSubItem.Caption = "Notificaciones";
      this.NotificacionesbarSubItem.Id = 11;
      this.NotificacionesbarSubItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.MarcarbarButtonItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.DesmarcarbarButtonItem)});
      this.NotificacionesbarSubItem.Name = "NotificacionesbarSubItem";
      // 
      // MarcarbarButtonItem
      // 
      this.MarcarbarButtonItem.Caption = "Marcar";
      this.MarcarbarButtonItem.Id = 32;
      this.MarcarbarButtonItem.Name = "MarcarbarButtonItem";
      this.MarcarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.MarcarbarButtonItem_ItemClick_1);
      // 
      // DesmarcarbarButtonItem
      // 
      this.DesmarcarbarButtonItem.Caption = "Desmarcar";
      this.DesmarcarbarButtonItem.Id = 33;
      this.DesmarcarbarButtonItem.Name = "DesmarcarbarButtonItem";
      this.DesmarcarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DesmarcarbarButtonItem_ItemClick_1);
      // 
      // PlantillasbarSubItem
      // 
      this.PlantillasbarSubItem.Caption = "Plantillas";
      this.PlantillasbarSubItem.Id = 25;
      this.PlantillasbarSubItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.Plantilla01barButtonIte),
            new DevExpress.XtraBars.LinkPersistInfo(this.Plantilla02barButtonItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.Plantilla03barButtonItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.Plantilla04barButtonItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.Plantlla05barButtonItem),
            new DevExpress.XtraBars.LinkPersistInfo(this.Plantilla06barButtonItem)});
      this.PlantillasbarSubItem.Name = "PlantillasbarSubItem";
      // 
      // Plantilla01barButtonIte
      // 
      this.Plantilla01barButtonIte.Caption = "Plantilla 01";
      this.Plantilla01barButtonIte.Id = 26;
      this.Plantilla01barButtonIte.Name = "Plantilla01barButtonIte";
      this.Plantilla01barButtonIte.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Plantilla01barButtonIte_ItemClick);
      // 
      // Plantilla02barButtonItem
      // 
      this.Plantilla02barButtonItem.Caption = "Plantilla 02";
      this.Plantilla02barButtonItem.Id = 27;
      this.Plantilla02barButtonItem.Name = "Plantilla02barButtonItem";
      this.Plantilla02barButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Plantilla02barButtonItem_ItemClick);
      // 
      // Plantilla03barButtonItem
      // 
      this.Plantilla03barButtonItem.Caption = "Plantilla 03";
      this.Plantilla03barButtonItem.Id = 28;
      this.Plantilla03barButtonItem.Name = "Plantilla03barButtonItem";
      this.Plantilla03barButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Plantilla03barButtonItem_ItemClick);
      // 
      // Plantilla04barButtonItem
      // 
      this.Plantilla04barButtonItem.Caption = "Plantilla 04";
      this.Plantilla04barButtonItem.Id = 29;
      this.Plantilla04barButtonItem.Name = "Plantilla04barButtonItem";
      this.Plantilla04barButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Plantilla04barButtonItem_ItemClick);
      // 
      // Plantlla05barButtonItem
      // 
      this.Plantlla05barButtonItem.Caption = "Plantilla 05";
      this.Plantlla05barButtonItem.Id = 30;
      this.Plantlla05barButtonItem.Name = "Plantlla05barButtonItem";
      this.Plantlla05barButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Plantlla05barButtonItem_ItemClick);
      // 
      // Plantilla06barButtonItem
      // 
      this.Plantilla06barButtonItem.Caption = "Plantilla 06";
      this.Plantilla06barButtonItem.Id = 31;
      this.Plantilla06barButtonItem.Name = "Plantilla06barButtonItem";
      this.Plantilla06barButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Plantilla06barButtonItem_ItemClick_1);
      // 
      // barListItem1
      // 
      this.barListItem1.Caption = "Seleccionar";
      this.barListItem1.Id = 15;
      this.barListItem1.Name = "barListItem1";
      // 
      // barListItem2
      // 
      this.barListItem2.Caption = "Deseleccionar";
      this.barListItem2.Id = 16;
      this.barListItem2.Name = "barListItem2";
      // 
      // LargeImageCollection
      // 
      this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
      this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
      this.LargeImageCollection.Images.SetKeyName(0, "Reports-icon.png");
      this.LargeImageCollection.Images.SetKeyName(1, "excel.png");
      this.LargeImageCollection.Images.SetKeyName(2, "PDF.png");
      this.LargeImageCollection.Images.SetKeyName(3, "Notificar.png");
      this.LargeImageCollection.Images.SetKeyName(4, "preview_32x32.png");
      // 
      // barButtonItem1
      // 
      this.barButtonItem1.Caption = "Notificar";
      this.barButtonItem1.Id = 13;
      this.barButtonItem1.Name = "barButtonItem1";
      // 
      // gridControl1
      // 
      this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
      this.gridControl1.Location = new System.Drawing.Point(2, 2);
      this.gridControl1.MainView = this.ReporteComparativogridView;
      this.gridControl1.MenuManager = this.RibbonControl;
      this.gridControl1.Name = "gridControl1";
      this.gridControl1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2,
            this.NivelEscalacionrepositoryItemComboBox,
            this.EscalaEnviorepositoryItemComboBox,
            this.repositoryItemComboBox3,
            this.Plantilla1repositoryItemCheckEdit,
            this.Plantilla2repositoryItemCheckEdit,
            this.Plantilla3repositoryItemCheckEdit,
            this.Plantilla4repositoryItemCheckEdit,
            this.Plantilla5repositoryItemCheckEdit,
            this.Plantilla6repositoryItemCheckEdit});
      this.gridControl1.RightToLeft = System.Windows.Forms.RightToLeft.No;
      this.gridControl1.Size = new System.Drawing.Size(1356, 592);
      this.gridControl1.TabIndex = 6;
      this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ReporteComparativogridView});
      // 
      // ReporteComparativogridView
      // 
      this.ReporteComparativogridView.Appearance.GroupRow.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.ReporteComparativogridView.Appearance.GroupRow.ForeColor = System.Drawing.Color.Blue;
      this.ReporteComparativogridView.Appearance.GroupRow.Options.UseFont = true;
      this.ReporteComparativogridView.Appearance.GroupRow.Options.UseForeColor = true;
      this.ReporteComparativogridView.Appearance.HorzLine.BorderColor = System.Drawing.Color.Black;
      this.ReporteComparativogridView.Appearance.HorzLine.Options.UseBorderColor = true;
      this.ReporteComparativogridView.Appearance.Row.BorderColor = System.Drawing.Color.Black;
      this.ReporteComparativogridView.Appearance.Row.Options.UseBorderColor = true;
      this.ReporteComparativogridView.Appearance.VertLine.BorderColor = System.Drawing.Color.Black;
      this.ReporteComparativogridView.Appearance.VertLine.Options.UseBorderColor = true;
      this.ReporteComparativogridView.AppearancePrint.HeaderPanel.BorderColor = System.Drawing.Color.Black;
      this.ReporteComparativogridView.AppearancePrint.HeaderPanel.Options.UseBorderColor = true;
      this.ReporteComparativogridView.AppearancePrint.Lines.BorderColor = System.Drawing.Color.Black;
      this.ReporteComparativogridView.AppearancePrint.Lines.Options.UseBorderColor = true;
      this.ReporteComparativogridView.AppearancePrint.Row.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(64)))));
      this.ReporteComparativogridView.AppearancePrint.Row.Options.UseBorderColor = true;
      this.ReporteComparativogridView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
      this.ReporteComparativogridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumn1,
            this.CompanyCode,
            this.ProfitCenter,
            this.NumeroProveedor,
            this.RFCProveedor,
            this.Nombre,
            this.DoctoRegistro,
            this.FechaRegistro,
            this.Monto,
            this.Moneda,
            this.MontoML,
            this.UUID,
            this.Factura,
            this.FechaPago,
            this.DoctodePago39,
            this.MontoPagoFactura,
            this.MontoMN,
            this.TipodeCambio,
            this.SATFolioFactura,
            this.SATUUIDCompl,
            this.SATEmitido,
            this.SATFechaEmisor,
            this.SATRFCEmisor,
            this.SATNombreEmisor,
            this.SATRFCReceptor,
            this.SATMoneda,
            this.SATMonto,
            this.SATMontoFactura,
            this.Dif_Factura,
            this.Dif_Pago,
            this.Dif_SAT,
            this.TipoCambioSAT,
            this.SATUUIDFactura,
            this.SATReferencia,
            this.NodosPago,
            this.CCNivelEscalacion,
            this.CCCompanyCode,
            this.CCPlanta,
            this.CCNombreContacto,
            this.CCTel1,
            this.CCCorreo,
            this.PVNumeroVendor,
            this.PVPais,
            this.PVNombreProveedor,
            this.PVNombreProveedor2,
            this.PVCiudad,
            this.PVCodigoPostal,
            this.PVStreet,
            this.PVTaxNumber1,
            this.PVTaxNumber2,
            this.PVTelefono1,
            this.PVVATRegNo,
            this.PVCorreo,
            this.Vencimiento,
            this.gridColumnCantidad,
            this.MetodoDePagoSATgridColumn,
            this.CategoriagridColumn,
            this.ErroresgridColumn,
            this.SAP,
            this.SAT,
            this.StatusP,
            this.ValidarMonto,
            this.Notificar,
            this.Plantilla1,
            this.Plantilla2,
            this.Plantilla3,
            this.Plantilla4,
            this.Plantilla5,
            this.Plantilla6,
            this.ListaCorreos});
      this.ReporteComparativogridView.GridControl = this.gridControl1;
      this.ReporteComparativogridView.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "", null, "Total Pagos: {0}")});
      this.ReporteComparativogridView.Name = "ReporteComparativogridView";
      this.ReporteComparativogridView.OptionsFilter.AllowFilterIncrementalSearch = false;
      this.ReporteComparativogridView.OptionsFilter.MRUColumnFilterListCount = 0;
      this.ReporteComparativogridView.OptionsFilter.MRUFilterListCount = 0;
      this.ReporteComparativogridView.OptionsFilter.MRUFilterListPopupCount = 0;
      this.ReporteComparativogridView.OptionsPrint.ExpandAllDetails = true;
      this.ReporteComparativogridView.OptionsView.ColumnAutoWidth = false;
      this.ReporteComparativogridView.OptionsView.ShowFooter = true;
      this.ReporteComparativogridView.OptionsView.ShowGroupedColumns = true;
      this.ReporteComparativogridView.PaintStyleName = "Web";
      this.ReporteComparativogridView.RowCellStyle += new DevExpress.XtraGrid.Views.Grid.RowCellStyleEventHandler(this.ReporteComparativogridView_RowCellStyle);
      this.ReporteComparativogridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.ReporteComparativogridView_RowStyle);
      this.ReporteComparativogridView.PrintInitialize += new DevExpress.XtraGrid.Views.Base.PrintInitializeEventHandler(this.ReporteComparativogridView_PrintInitialize);
      // 
      // gridColumn1
      // 
      this.gridColumn1.Caption = "Id";
      this.gridColumn1.FieldName = "Id";
      this.gridColumn1.Name = "gridColumn1";
      this.gridColumn1.OptionsColumn.AllowEdit = false;
      // 
      // CompanyCode
      // 
      this.CompanyCode.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.CompanyCode.AppearanceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
      this.CompanyCode.AppearanceHeader.Options.UseBackColor = true;
      this.CompanyCode.Caption = "Compañía";
      this.CompanyCode.FieldName = "CompanyCode";
      this.CompanyCode.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left;
      this.CompanyCode.Name = "CompanyCode";
      this.CompanyCode.OptionsColumn.AllowEdit = false;
      this.CompanyCode.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)});
      this.CompanyCode.Visible = true;
      this.CompanyCode.VisibleIndex = 0;
      this.CompanyCode.Width = 100;
      // 
      // ProfitCenter
      // 
      this.ProfitCenter.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.ProfitCenter.AppearanceHeader.Options.UseBackColor = true;
      this.ProfitCenter.Caption = "Planta";
      this.ProfitCenter.FieldName = "ProfitCenter";
      this.ProfitCenter.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left;
      this.ProfitCenter.Name = "ProfitCenter";
      this.ProfitCenter.OptionsColumn.AllowEdit = false;
      this.ProfitCenter.Visible = true;
      this.ProfitCenter.VisibleIndex = 1;
      this.ProfitCenter.Width = 100;
      // 
      // NumeroProveedor
      // 
      this.NumeroProveedor.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.NumeroProveedor.AppearanceHeader.Options.UseBackColor = true;
      this.NumeroProveedor.Caption = "Numero Proveedor";
      this.NumeroProveedor.FieldName = "NumeroProveedor";
      this.NumeroProveedor.Fixed = DevExpress.XtraGrid.Columns.FixedStyle.Left;
      this.NumeroProveedor.Name = "NumeroProveedor";
      this.NumeroProveedor.OptionsColumn.AllowEdit = false;
      this.NumeroProveedor.Visible = true;
      this.NumeroProveedor.VisibleIndex = 2;
      this.NumeroProveedor.Width = 124;
      // 
      // RFCProveedor
      // 
      this.RFCProveedor.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.RFCProveedor.AppearanceHeader.Options.UseBackColor = true;
      this.RFCProveedor.Caption = "RFC Proveedor";
      this.RFCProveedor.FieldName = "RFCProveedor";
      this.RFCProveedor.Name = "RFCProveedor";
      this.RFCProveedor.OptionsColumn.AllowEdit = false;
      this.RFCProveedor.Visible = true;
      this.RFCProveedor.VisibleIndex = 3;
      this.RFCProveedor.Width = 100;
      // 
      // Nombre
      // 
      this.Nombre.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.Nombre.AppearanceHeader.Options.UseBackColor = true;
      this.Nombre.Caption = "Nombre de Proveedor";
      this.Nombre.FieldName = "Nombre";
      this.Nombre.Name = "Nombre";
      this.Nombre.OptionsColumn.AllowEdit = false;
      this.Nombre.Visible = true;
      this.Nombre.VisibleIndex = 4;
      this.Nombre.Width = 250;
      // 
      // DoctoRegistro
      // 
      this.DoctoRegistro.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.DoctoRegistro.AppearanceHeader.Options.UseBackColor = true;
      this.DoctoRegistro.Caption = "Docto de Registro";
      this.DoctoRegistro.FieldName = "DoctoRegistro";
      this.DoctoRegistro.Name = "DoctoRegistro";
      this.DoctoRegistro.OptionsColumn.AllowEdit = false;
      this.DoctoRegistro.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.True;
      this.DoctoRegistro.Visible = true;
      this.DoctoRegistro.VisibleIndex = 5;
      this.DoctoRegistro.Width = 119;
      // 
      // FechaRegistro
      // 
      this.FechaRegistro.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.FechaRegistro.AppearanceHeader.Options.UseBackColor = true;
      this.FechaRegistro.Caption = "Fecha Registro";
      this.FechaRegistro.FieldName = "FechaRegistro";
      this.FechaRegistro.Name = "FechaRegistro";
      this.FechaRegistro.OptionsColumn.AllowEdit = false;
      this.FechaRegistro.Visible = true;
      this.FechaRegistro.VisibleIndex = 6;
      this.FechaRegistro.Width = 100;
      this.Monto.AppearanceCell.Options.UseTextOptions = true;
      this.Monto.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near;
      this.Monto.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.Monto.AppearanceHeader.Options.UseBackColor = true;
      this.Monto.Caption = "Monto";
      this.Monto.DisplayFormat.FormatString = "#.00";
      this.Monto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.Monto.FieldName = "Monto";
      this.Monto.Name = "Monto";
      this.Monto.OptionsColumn.AllowEdit = false;
      this.Monto.Visible = true;
      this.Monto.VisibleIndex = 7;
      this.Monto.Width = 77;
      // 
      // Moneda
      // 
      this.Moneda.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.Moneda.AppearanceHeader.Options.UseBackColor = true;
      this.Moneda.Caption = "Moneda";
      this.Moneda.FieldName = "Moneda";
      this.Moneda.Name = "Moneda";
      this.Moneda.OptionsColumn.AllowEdit = false;
      this.Moneda.Visible = true;
      this.Moneda.VisibleIndex = 8;
      this.Moneda.Width = 63;
      // 
      // MontoML
      // 
      this.MontoML.AppearanceCell.Options.UseTextOptions = true;
      this.MontoML.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near;
      this.MontoML.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.MontoML.AppearanceHeader.Options.UseBackColor = true;
      this.MontoML.Caption = "Monto en MN";
      this.MontoML.DisplayFormat.FormatString = "#.00";
      this.MontoML.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.MontoML.FieldName = "MontoML";
      this.MontoML.Name = "MontoML";
      this.MontoML.OptionsColumn.AllowEdit = false;
      this.MontoML.Visible = true;
      this.MontoML.VisibleIndex = 9;
      this.MontoML.Width = 100;
      // 
      // UUID
      // 
      this.UUID.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.UUID.AppearanceHeader.Options.UseBackColor = true;
      this.UUID.Caption = "UUID";
      this.UUID.FieldName = "UUID";
      this.UUID.Name = "UUID";
      this.UUID.OptionsColumn.AllowEdit = false;
      this.UUID.Visible = true;
      this.UUID.VisibleIndex = 10;
      this.UUID.Width = 250;
      // 
      // Factura
      // 
      this.Factura.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.Factura.AppearanceHeader.Options.UseBackColor = true;
      this.Factura.Caption = "Factura";
      this.Factura.FieldName = "Factura";
      this.Factura.Name = "Factura";
      this.Factura.OptionsColumn.AllowEdit = false;
      this.Factura.Visible = true;
      this.Factura.VisibleIndex = 11;
      this.Factura.Width = 70;
      // 
      // FechaPago
      // 
      this.FechaPago.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.FechaPago.AppearanceHeader.Options.UseBackColor = true;
      this.FechaPago.Caption = "Fecha Pago";
      this.FechaPago.FieldName = "FechaPago";
      this.FechaPago.Name = "FechaPago";
      this.FechaPago.OptionsColumn.AllowEdit = false;
      this.FechaPago.Visible = true;
      this.FechaPago.VisibleIndex = 12;
      this.FechaPago.Width = 80;
      // 
      // DoctodePago39
      // 
      this.DoctodePago39.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.DoctodePago39.AppearanceHeader.Options.UseBackColor = true;
      this.DoctodePago39.Caption = "Docto de Pago(39)";
      this.DoctodePago39.FieldName = "DoctodePago39";
      this.DoctodePago39.Name = "DoctodePago39";
      this.DoctodePago39.OptionsColumn.AllowEdit = false;
      this.DoctodePago39.Visible = true;
      this.DoctodePago39.VisibleIndex = 13;
      this.DoctodePago39.Width = 140;
      // 
      // MontoPagoFactura
      // 
      this.MontoPagoFactura.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.MontoPagoFactura.AppearanceHeader.Options.UseBackColor = true;
      this.MontoPagoFactura.Caption = "Monto Pago";
      this.MontoPagoFactura.DisplayFormat.FormatString = "#.00";
      this.MontoPagoFactura.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.MontoPagoFactura.FieldName = "MontoPagoFactura";
      this.MontoPagoFactura.Name = "MontoPagoFactura";
      this.MontoPagoFactura.OptionsColumn.AllowEdit = false;
      this.MontoPagoFactura.Visible = true;
      this.MontoPagoFactura.VisibleIndex = 14;
      this.MontoPagoFactura.Width = 130;
      // 
      // MontoMN
      // 
      this.MontoMN.AppearanceCell.Options.UseTextOptions = true;
      this.MontoMN.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near;
      this.MontoMN.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.MontoMN.AppearanceHeader.Options.UseBackColor = true;
      this.MontoMN.Caption = "Monto MN";
      this.MontoMN.DisplayFormat.FormatString = "#.00";
      this.MontoMN.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.MontoMN.FieldName = "MontoMN";
      this.MontoMN.Name = "MontoMN";
      this.MontoMN.OptionsColumn.AllowEdit = false;
      this.MontoMN.OptionsColumn.FixedWidth = true;
      this.MontoMN.Visible = true;
      this.MontoMN.VisibleIndex = 15;
      this.MontoMN.Width = 100;
      // 
      // TipodeCambio
      // 
      this.TipodeCambio.AppearanceCell.Options.UseTextOptions = true;
      this.TipodeCambio.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near;
      this.TipodeCambio.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
      this.TipodeCambio.AppearanceHeader.Options.UseBackColor = true;
      this.TipodeCambio.Caption = "Tipo de Cambio";
      this.TipodeCambio.DisplayFormat.FormatString = "#.00";
      this.TipodeCambio.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.TipodeCambio.FieldName = "TipodeCambio";
      this.TipodeCambio.Name = "TipodeCambio";
      this.TipodeCambio.OptionsColumn.AllowEdit = false;
      this.TipodeCambio.Visible = true;
      this.TipodeCambio.VisibleIndex = 16;
      this.TipodeCambio.Width = 110;
      // 
      // SATFolioFactura
      // 
      this.SATFolioFactura.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATFolioFactura.AppearanceHeader.Options.UseBackColor = true;
      this.SATFolioFactura.Caption = "Factura";
      this.SATFolioFactura.FieldName = "SATFolioFactura";
      this.SATFolioFactura.Name = "SATFolioFactura";
      this.SATFolioFactura.OptionsColumn.AllowEdit = false;
      this.SATFolioFactura.Visible = true;
      this.SATFolioFactura.VisibleIndex = 17;
      this.SATFolioFactura.Width = 100;
      // 
      // SATUUIDCompl
      // 
      this.SATUUIDCompl.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATUUIDCompl.AppearanceHeader.Options.UseBackColor = true;
      this.SATUUIDCompl.Caption = "UUID/Compl";
      this.SATUUIDCompl.FieldName = "SATUUIDCompl";
      this.SATUUIDCompl.Name = "SATUUIDCompl";
      this.SATUUIDCompl.OptionsColumn.AllowEdit = false;
      this.SATUUIDCompl.Visible = true;
      this.SATUUIDCompl.VisibleIndex = 18;
      this.SATUUIDCompl.Width = 300;
      // 
      // SATEmitido
      // 
      this.SATEmitido.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATEmitido.AppearanceHeader.Options.UseBackColor = true;
      this.SATEmitido.Caption = "Emitido";
      this.SATEmitido.FieldName = "SATEmitido";
      this.SATEmitido.Name = "SATEmitido";
      this.SATEmitido.OptionsColumn.AllowEdit = false;
      this.SATEmitido.Visible = true;
      this.SATEmitido.VisibleIndex = 19;
      this.SATEmitido.Width = 100;
      // 
      // SATFechaEmisor
      // 
      this.SATFechaEmisor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATFechaEmisor.AppearanceHeader.Options.UseBackColor = true;
      this.SATFechaEmisor.Caption = "Fecha Emisor";
      this.SATFechaEmisor.FieldName = "SATFechaEmisor";
      this.SATFechaEmisor.Name = "SATFechaEmisor";
      this.SATFechaEmisor.OptionsColumn.AllowEdit = false;
      this.SATFechaEmisor.Visible = true;
      this.SATFechaEmisor.VisibleIndex = 20;
      this.SATFechaEmisor.Width = 100;
      // 
      // SATRFCEmisor
      // 
      this.SATRFCEmisor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATRFCEmisor.AppearanceHeader.Options.UseBackColor = true;
      this.SATRFCEmisor.Caption = "RFC Emisor";
      this.SATRFCEmisor.FieldName = "SATRFCEmisor";
      this.SATRFCEmisor.Name = "SATRFCEmisor";
      this.SATRFCEmisor.OptionsColumn.AllowEdit = false;
      this.SATRFCEmisor.Visible = true;
      this.SATRFCEmisor.VisibleIndex = 21;
      this.SATRFCEmisor.Width = 100;
      // 
      // SATNombreEmisor
      // 
      this.SATNombreEmisor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATNombreEmisor.AppearanceHeader.Options.UseBackColor = true;
      this.SATNombreEmisor.Caption = "Nombre Emisor";
      this.SATNombreEmisor.FieldName = "SATNombreEmisor";
      this.SATNombreEmisor.Name = "SATNombreEmisor";
      this.SATNombreEmisor.OptionsColumn.AllowEdit = false;
      this.SATNombreEmisor.Visible = true;
      this.SATNombreEmisor.VisibleIndex = 22;
      this.SATNombreEmisor.Width = 286;
      // 
      // SATRFCReceptor
      // 
      this.SATRFCReceptor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATRFCReceptor.AppearanceHeader.Options.UseBackColor = true;
      this.SATRFCReceptor.Caption = "RFC Receptor";
      this.SATRFCReceptor.FieldName = "SATRFCReceptor";
      this.SATRFCReceptor.Name = "SATRFCReceptor";
      this.SATRFCReceptor.OptionsColumn.AllowEdit = false;
      this.SATRFCReceptor.Visible = true;
      this.SATRFCReceptor.VisibleIndex = 23;
      this.SATRFCReceptor.Width = 100;
      // 
      // SATMoneda
      // 
      this.SATMoneda.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATMoneda.AppearanceHeader.Options.UseBackColor = true;
      this.SATMoneda.Caption = "Moneda";
      this.SATMoneda.FieldName = "SATMoneda";
      this.SATMoneda.Name = "SATMoneda";
      this.SATMoneda.OptionsColumn.AllowEdit = false;
      this.SATMoneda.Visible = true;
      this.SATMoneda.VisibleIndex = 24;
      this.SATMoneda.Width = 70;
      // 
      // SATMonto
      // 
      this.SATMonto.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATMonto.AppearanceHeader.Options.UseBackColor = true;
      this.SATMonto.Caption = "Monto";
      this.SATMonto.DisplayFormat.FormatString = "#.00";
      this.SATMonto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.SATMonto.FieldName = "SATMonto";
      this.SATMonto.Name = "SATMonto";
      this.SATMonto.OptionsColumn.AllowEdit = false;
      this.SATMonto.Visible = true;
      this.SATMonto.VisibleIndex = 25;
      this.SATMonto.Width = 100;
      // 
      // SATMontoFactura
      // 
      this.SATMontoFactura.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATMontoFactura.AppearanceHeader.Options.UseBackColor = true;
      this.SATMontoFactura.Caption = "SATMontoFactura";
      this.SATMontoFactura.DisplayFormat.FormatString = "#.00";
      this.SATMontoFactura.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.SATMontoFactura.FieldName = "SATMontoFactura";
      this.SATMontoFactura.Name = "SATMontoFactura";
      this.SATMontoFactura.OptionsColumn.AllowEdit = false;
      this.SATMontoFactura.OptionsColumn.ReadOnly = true;
      this.SATMontoFactura.Visible = true;
      this.SATMontoFactura.VisibleIndex = 26;
      this.SATMontoFactura.Width = 100;
      // 
      // Dif_Factura
      // 
      this.Dif_Factura.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.Dif_Factura.AppearanceHeader.Options.UseBackColor = true;
      this.Dif_Factura.Caption = "Dif_Factura";
      this.Dif_Factura.DisplayFormat.FormatString = "#.00";
      this.Dif_Factura.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
      this.Dif_Factura.FieldName = "Dif_Factura";
      this.Dif_Factura.Name = "Dif_Factura";
      this.Dif_Factura.OptionsColumn.AllowEdit = false;
      this.Dif_Factura.OptionsColumn.ReadOnly = true;
      this.Dif_Factura.Visible = true;
      this.Dif_Factura.VisibleIndex = 27;
      this.Dif_Factura.Width = 100;
      // 
      // Dif_Pago
      // 
      this.Dif_Pago.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.Dif_Pago.AppearanceHeader.Options.UseBackColor = true;
      this.Dif_Pago.Caption = "Dif_Complemento";
      this.Dif_Pago.FieldName = "Dif_Pago";
      this.Dif_Pago.Name = "Dif_Pago";
      this.Dif_Pago.OptionsColumn.AllowEdit = false;
      this.Dif_Pago.OptionsColumn.ReadOnly = true;
      this.Dif_Pago.Visible = true;
      this.Dif_Pago.VisibleIndex = 28;
      this.Dif_Pago.Width = 100;
      // 
      // Dif_SAT
      // 
      this.Dif_SAT.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.Dif_SAT.AppearanceHeader.Options.UseBackColor = true;
      this.Dif_SAT.Caption = "Dif_MontoSAT";
      this.Dif_SAT.FieldName = "Dif_SAT";
      this.Dif_SAT.Name = "Dif_SAT";
      this.Dif_SAT.OptionsColumn.AllowEdit = false;
      this.Dif_SAT.Visible = true;
      this.Dif_SAT.VisibleIndex = 29;
      this.Dif_SAT.Width = 170;
      // 
      // TipoCambioSAT
      // 
      this.TipoCambioSAT.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.TipoCambioSAT.AppearanceHeader.Options.UseBackColor = true;
      this.TipoCambioSAT.Caption = "Tipo de Cambio SAT";
      this.TipoCambioSAT.FieldName = "TipoCambioSAT";
      this.TipoCambioSAT.Name = "TipoCambioSAT";
      this.TipoCambioSAT.OptionsColumn.AllowEdit = false;
      this.TipoCambioSAT.Visible = true;
      this.TipoCambioSAT.VisibleIndex = 30;
      this.TipoCambioSAT.Width = 120;
      // 
      // SATUUIDFactura
      // 
      this.SATUUIDFactura.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATUUIDFactura.AppearanceHeader.Options.UseBackColor = true;
      this.SATUUIDFactura.Caption = "UUID/Factura";
      this.SATUUIDFactura.FieldName = "SATUUIDFactura";
      this.SATUUIDFactura.Name = "SATUUIDFactura";
      this.SATUUIDFactura.OptionsColumn.AllowEdit = false;
      this.SATUUIDFactura.Visible = true;
      this.SATUUIDFactura.VisibleIndex = 31;
      this.SATUUIDFactura.Width = 300;
      // 
      // SATReferencia
      // 
      this.SATReferencia.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.SATReferencia.AppearanceHeader.Options.UseBackColor = true;
      this.SATReferencia.Caption = "Referencia";
      this.SATReferencia.FieldName = "SATReferencia";
      this.SATReferencia.Name = "SATReferencia";
      this.SATReferencia.OptionsColumn.AllowEdit = false;
      this.SATReferencia.Visible = true;
      this.SATReferencia.VisibleIndex = 32;
      this.SATReferencia.Width = 100;
      // 
      // NodosPago
      // 
      this.NodosPago.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
      this.NodosPago.AppearanceHeader.Options.UseBackColor = true;
      this.NodosPago.Caption = "NodosPago";
      this.NodosPago.FieldName = "NodosPago";
      this.NodosPago.Name = "NodosPago";
      this.NodosPago.OptionsColumn.AllowEdit = false;
      this.NodosPago.OptionsColumn.ReadOnly = true;
      this.NodosPago.Visible = true;
      this.NodosPago.VisibleIndex = 33;
      this.NodosPago.Width = 100;
      // 
      // CCNivelEscalacion
      // 
      this.CCNivelEscalacion.AppearanceHeader.BackColor = System.Drawing.Color.Yellow;
      this.CCNivelEscalacion.AppearanceHeader.Options.UseBackColor = true;
      this.CCNivelEscalacion.Caption = "Nivel";
      this.CCNivelEscalacion.FieldName = "CCNivelEscalacion";
      this.CCNivelEscalacion.Name = "CCNivelEscalacion";
      this.CCNivelEscalacion.OptionsColumn.AllowEdit = false;
      this.CCNivelEscalacion.Width = 50;
      // 
      // CCCompanyCode
      // 
      this.CCCompanyCode.AppearanceHeader.BackColor = System.Drawing.Color.Yellow;
      this.CCCompanyCode.AppearanceHeader.Options.UseBackColor = true;
      this.CCCompanyCode.Caption = "Compañía";
      this.CCCompanyCode.FieldName = "CCCompanyCode";
      this.CCCompanyCode.Name = "CCCompanyCode";
      this.CCCompanyCode.OptionsColumn.AllowEdit = false;
      this.CCCompanyCode.Visible = true;
      this.CCCompanyCode.VisibleIndex = 34;
      this.CCCompanyCode.Width = 100;
      // 
      // CCPlanta
      // 
      this.CCPlanta.AppearanceHeader.BackColor = System.Drawing.Color.Yellow;
      this.CCPlanta.AppearanceHeader.Options.UseBackColor = true;
      this.CCPlanta.Caption = "Planta";
      this.CCPlanta.FieldName = "CCPlanta";
      this.CCPlanta.Name = "CCPlanta";
      this.CCPlanta.OptionsColumn.AllowEdit = false;
      this.CCPlanta.Visible = true;
      this.CCPlanta.VisibleIndex = 35;
      this.CCPlanta.Width = 100;
      // 
      // CCNombreContacto
      // 
      this.CCNombreContacto.AppearanceHeader.BackColor = System.Drawing.Color.Yellow;
      this.CCNombreContacto.AppearanceHeader.Options.UseBackColor = true;
      this.CCNombreContacto.Caption = "Nombre Contacto";
      this.CCNombreContacto.FieldName = "CCNombreContacto";
      this.CCNombreContacto.Name = "CCNombreContacto";
      this.CCNombreContacto.OptionsColumn.AllowEdit = false;
      this.CCNombreContacto.Visible = true;
      this.CCNombreContacto.VisibleIndex = 36;
      this.CCNombreContacto.Width = 286;
      // 
      // CCTel1
      // 
      this.CCTel1.AppearanceHeader.BackColor = System.Drawing.Color.Yellow;
      this.CCTel1.AppearanceHeader.Options.UseBackColor = true;
      this.CCTel1.Caption = "Telefono";
      this.CCTel1.FieldName = "CCTel1";
      this.CCTel1.Name = "CCTel1";
      this.CCTel1.OptionsColumn.AllowEdit = false;
      this.CCTel1.Visible = true;
      this.CCTel1.VisibleIndex = 37;
      this.CCTel1.Width = 110;
      // 
      // CCCorreo
      // 
      this.CCCorreo.AppearanceHeader.BackColor = System.Drawing.Color.Yellow;
      this.CCCorreo.AppearanceHeader.Options.UseBackColor = true;
      this.CCCorreo.Caption = "Correo";
      this.CCCorreo.FieldName = "CCCorreo";
      this.CCCorreo.Name = "CCCorreo";
      this.CCCorreo.OptionsColumn.AllowEdit = false;
      this.CCCorreo.Visible = true;
      this.CCCorreo.VisibleIndex = 38;
      this.CCCorreo.Width = 200;
      // 
      // PVNumeroVendor
      // 
      this.PVNumeroVendor.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVNumeroVendor.AppearanceHeader.Options.UseBackColor = true;
      this.PVNumeroVendor.Caption = "Numero Proveedor";
      this.PVNumeroVendor.FieldName = "PVNumeroVendor";
      this.PVNumeroVendor.Name = "PVNumeroVendor";
      this.PVNumeroVendor.OptionsColumn.AllowEdit = false;
      this.PVNumeroVendor.Visible = true;
      this.PVNumeroVendor.VisibleIndex = 39;
      this.PVNumeroVendor.Width = 130;
      // 
      // PVPais
      // 
      this.PVPais.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVPais.AppearanceHeader.Options.UseBackColor = true;
      this.PVPais.Caption = "Pais";
      this.PVPais.FieldName = "PVPais";
      this.PVPais.Name = "PVPais";
      this.PVPais.OptionsColumn.AllowEdit = false;
      this.PVPais.Width = 150;
      // 
      // PVNombreProveedor
      // 
      this.PVNombreProveedor.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVNombreProveedor.AppearanceHeader.Options.UseBackColor = true;
      this.PVNombreProveedor.Caption = "NombreProveedor";
      this.PVNombreProveedor.FieldName = "PVNombreProveedor";
      this.PVNombreProveedor.Name = "PVNombreProveedor";
      this.PVNombreProveedor.OptionsColumn.AllowEdit = false;
      this.PVNombreProveedor.Visible = true;
      this.PVNombreProveedor.VisibleIndex = 40;
      this.PVNombreProveedor.Width = 286;
      // 
      // PVNombreProveedor2
      // 
      this.PVNombreProveedor2.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVNombreProveedor2.AppearanceHeader.Options.UseBackColor = true;
      this.PVNombreProveedor2.Caption = "Nombre Proveedor 2";
      this.PVNombreProveedor2.FieldName = "PVNombreProveedor2";
      this.PVNombreProveedor2.Name = "PVNombreProveedor2";
      this.PVNombreProveedor2.OptionsColumn.AllowEdit = false;
      this.PVNombreProveedor2.Width = 100;
      // 
      // PVCiudad
      // 
      this.PVCiudad.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVCiudad.AppearanceHeader.Options.UseBackColor = true;
      this.PVCiudad.Caption = "Ciudad";
      this.PVCiudad.FieldName = "PVCiudad";
      this.PVCiudad.Name = "PVCiudad";
      this.PVCiudad.OptionsColumn.AllowEdit = false;
      this.PVCiudad.Width = 100;
      // 
      // PVCodigoPostal
      // 
      this.PVCodigoPostal.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVCodigoPostal.AppearanceHeader.Options.UseBackColor = true;
      this.PVCodigoPostal.Caption = "Codigo Postal";
      this.PVCodigoPostal.FieldName = "PVCodigoPostal";
      this.PVCodigoPostal.Name = "PVCodigoPostal";
      this.PVCodigoPostal.OptionsColumn.AllowEdit = false;
      this.PVCodigoPostal.Width = 100;
      // 
      // PVStreet
      // 
      this.PVStreet.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVStreet.AppearanceHeader.Options.UseBackColor = true;
      this.PVStreet.Caption = "Dirección";
      this.PVStreet.FieldName = "PVStreet";
      this.PVStreet.Name = "PVStreet";
      this.PVStreet.OptionsColumn.AllowEdit = false;
      this.PVStreet.Width = 150;
      // 
      // PVTaxNumber1
      // 
      this.PVTaxNumber1.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVTaxNumber1.AppearanceHeader.Options.UseBackColor = true;
      this.PVTaxNumber1.Caption = "Tax Number 01";
      this.PVTaxNumber1.FieldName = "PVTaxNumber1";
      this.PVTaxNumber1.Name = "PVTaxNumber1";
      this.PVTaxNumber1.OptionsColumn.AllowEdit = false;
      this.PVTaxNumber1.Width = 120;
      // 
      // PVTaxNumber2
      // 
      this.PVTaxNumber2.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVTaxNumber2.AppearanceHeader.Options.UseBackColor = true;
      this.PVTaxNumber2.Caption = "Tax Number 02";
      this.PVTaxNumber2.FieldName = "PVTaxNumber2";
      this.PVTaxNumber2.Name = "PVTaxNumber2";
      this.PVTaxNumber2.OptionsColumn.AllowEdit = false;
      // 
      // PVTelefono1
      // 
      this.PVTelefono1.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVTelefono1.AppearanceHeader.Options.UseBackColor = true;
      this.PVTelefono1.Caption = "Telefono 01";
      this.PVTelefono1.FieldName = "PVTelefono1";
      this.PVTelefono1.Name = "PVTelefono1";
      this.PVTelefono1.OptionsColumn.AllowEdit = false;
      this.PVTelefono1.Visible = true;
      this.PVTelefono1.VisibleIndex = 41;
      this.PVTelefono1.Width = 110;
      // 
      // PVVATRegNo
      // 
      this.PVVATRegNo.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVVATRegNo.AppearanceHeader.Options.UseBackColor = true;
      this.PVVATRegNo.Caption = "VATRegNo";
      this.PVVATRegNo.FieldName = "PVVATRegNo";
      this.PVVATRegNo.Name = "PVVATRegNo";
      this.PVVATRegNo.OptionsColumn.AllowEdit = false;
      // 
      // PVCorreo
      // 
      this.PVCorreo.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(0)))));
      this.PVCorreo.AppearanceHeader.Options.UseBackColor = true;
      this.PVCorreo.Caption = "Correo";
      this.PVCorreo.FieldName = "PVCorreo";
      this.PVCorreo.Name = "PVCorreo";
      this.PVCorreo.OptionsColumn.AllowEdit = false;
      this.PVCorreo.Visible = true;
      this.PVCorreo.VisibleIndex = 42;
      this.PVCorreo.Width = 200;
      // 
      // Vencimiento
      // 
      this.Vencimiento.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.Vencimiento.AppearanceHeader.Options.UseBackColor = true;
      this.Vencimiento.Caption = "Vencimiento";
      this.Vencimiento.FieldName = "Vencimiento";
      this.Vencimiento.Name = "Vencimiento";
      this.Vencimiento.OptionsColumn.AllowEdit = false;
      this.Vencimiento.OptionsFilter.AllowFilterModeChanging = DevExpress.Utils.DefaultBoolean.False;
      this.Vencimiento.OptionsFilter.FilterBySortField = DevExpress.Utils.DefaultBoolean.False;
      this.Vencimiento.OptionsFilter.ImmediateUpdateAutoFilter = false;
      this.Vencimiento.OptionsFilter.ImmediateUpdatePopupDateFilterOnCheck = DevExpress.Utils.DefaultBoolean.False;
      this.Vencimiento.OptionsFilter.ImmediateUpdatePopupDateFilterOnDateChange = DevExpress.Utils.DefaultBoolean.False;
      this.Vencimiento.Visible = true;
      this.Vencimiento.VisibleIndex = 43;
      this.Vencimiento.Width = 100;
      // 
      // gridColumnCantidad
      // 
      this.gridColumnCantidad.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.gridColumnCantidad.AppearanceHeader.Options.UseBackColor = true;
      this.gridColumnCantidad.Caption = "Correos Enviados";
      this.gridColumnCantidad.FieldName = "CantidadeMail";
      this.gridColumnCantidad.Name = "gridColumnCantidad";
      this.gridColumnCantidad.OptionsColumn.AllowEdit = false;
      this.gridColumnCantidad.OptionsColumn.ReadOnly = true;
      this.gridColumnCantidad.Visible = true;
      this.gridColumnCantidad.VisibleIndex = 44;
      this.gridColumnCantidad.Width = 100;
      // 
      // MetodoDePagoSATgridColumn
      // 
      this.MetodoDePagoSATgridColumn.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.MetodoDePagoSATgridColumn.AppearanceHeader.Options.UseBackColor = true;
      this.MetodoDePagoSATgridColumn.Caption = "MetodoPagoFactura";
      this.MetodoDePagoSATgridColumn.FieldName = "MetodoDePagoSAT";
      this.MetodoDePagoSATgridColumn.Name = "MetodoDePagoSATgridColumn";
      this.MetodoDePagoSATgridColumn.OptionsColumn.AllowEdit = false;
      this.MetodoDePagoSATgridColumn.OptionsColumn.ReadOnly = true;
      this.MetodoDePagoSATgridColumn.Visible = true;
      this.MetodoDePagoSATgridColumn.VisibleIndex = 45;
      this.MetodoDePagoSATgridColumn.Width = 150;
      // 
      // CategoriagridColumn
      // 
      this.CategoriagridColumn.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.CategoriagridColumn.AppearanceHeader.Options.UseBackColor = true;
      this.CategoriagridColumn.Caption = "Categoria";
      this.CategoriagridColumn.FieldName = "Definicion";
      this.CategoriagridColumn.Name = "CategoriagridColumn";
      this.CategoriagridColumn.OptionsColumn.AllowEdit = false;
      this.CategoriagridColumn.OptionsColumn.ReadOnly = true;
      this.CategoriagridColumn.Visible = true;
      this.CategoriagridColumn.VisibleIndex = 46;
      this.CategoriagridColumn.Width = 150;
      // 
      // ErroresgridColumn
      // 
      this.ErroresgridColumn.AppearanceHeader.BackColor = System.Drawing.Color.Red;
      this.ErroresgridColumn.AppearanceHeader.Options.UseBackColor = true;
      this.ErroresgridColumn.Caption = "Errores";
      this.ErroresgridColumn.FieldName = "Errores";
      this.ErroresgridColumn.Name = "ErroresgridColumn";
      this.ErroresgridColumn.Visible = true;
      this.ErroresgridColumn.VisibleIndex = 47;
      this.ErroresgridColumn.Width = 150;
      // 
      // SAP
      // 
      this.SAP.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.SAP.AppearanceHeader.Options.UseBackColor = true;
      this.SAP.Caption = "SAP";
      this.SAP.ColumnEdit = this.repositoryItemCheckEdit1;
      this.SAP.FieldName = "SAP";
      this.SAP.Name = "SAP";
      this.SAP.OptionsColumn.AllowEdit = false;
      this.SAP.Visible = true;
      this.SAP.VisibleIndex = 48;
      // 
      // repositoryItemCheckEdit1
      // 
      this.repositoryItemCheckEdit1.AutoHeight = false;
      this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style15;
      this.repositoryItemCheckEdit1.DisplayValueChecked = "✓";
      this.repositoryItemCheckEdit1.DisplayValueUnchecked = "X";
      this.repositoryItemCheckEdit1.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
      this.repositoryItemCheckEdit1.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
      this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
      // 
      // SAT
      // 
      this.SAT.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.SAT.AppearanceHeader.Options.UseBackColor = true;
      this.SAT.Caption = "SAT";
      this.SAT.ColumnEdit = this.repositoryItemCheckEdit1;
      this.SAT.FieldName = "SAT";
      this.SAT.Name = "SAT";
      this.SAT.OptionsColumn.AllowEdit = false;
      this.SAT.Visible = true;
      this.SAT.VisibleIndex = 49;
      // 
      // StatusP
      // 
      this.StatusP.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.StatusP.AppearanceCell.Options.UseBackColor = true;
      this.StatusP.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.StatusP.AppearanceHeader.Options.UseBackColor = true;
      this.StatusP.Caption = "Validar Status";
      this.StatusP.FieldName = "StatusP";
      this.StatusP.Name = "StatusP";
      this.StatusP.OptionsColumn.AllowEdit = false;
      this.StatusP.Visible = true;
      this.StatusP.VisibleIndex = 50;
      this.StatusP.Width = 100;
      // 
      // ValidarMonto
      // 
      this.ValidarMonto.AppearanceCell.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.ValidarMonto.AppearanceCell.Options.UseBackColor = true;
      this.ValidarMonto.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
      this.ValidarMonto.AppearanceHeader.Options.UseBackColor = true;
      this.ValidarMonto.AppearanceHeader.Options.UseTextOptions = true;
      this.ValidarMonto.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap;
      this.ValidarMonto.Caption = "Validar Monto";
      this.ValidarMonto.FieldName = "ValidarMonto";
      this.ValidarMonto.Name = "ValidarMonto";
      this.ValidarMonto.OptionsColumn.AllowEdit = false;
      this.ValidarMonto.Visible = true;
      this.ValidarMonto.VisibleIndex = 51;
      this.ValidarMonto.Width = 100;
      // 
      // Notificar
      // 
      this.Notificar.AppearanceHeader.BackColor = System.Drawing.SystemColors.Highlight;
      this.Notificar.AppearanceHeader.Options.UseBackColor = true;
      this.Notificar.Caption = "Notificar";
      this.Notificar.ColumnEdit = this.repositoryItemCheckEdit2;
      this.Notificar.FieldName = "Notificar";
      this.Notificar.Name = "Notificar";
      this.Notificar.Visible = true;
      this.Notificar.VisibleIndex = 52;
      // 
      // repositoryItemCheckEdit2
      // 
      this.repositoryItemCheckEdit2.AutoHeight = false;
      this.repositoryItemCheckEdit2.DisplayValueChecked = "✓";
      this.repositoryItemCheckEdit2.DisplayValueUnchecked = "X";
      this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
      // 
      // Plantilla1
      // 
      this.Plantilla1.AppearanceHeader.BackColor = System.Drawing.SystemColors.Highlight;
      this.Plantilla1.AppearanceHeader.Options.UseBackColor = true;
      this.Plantilla1.Caption = "Plantilla 1";
      this.Plantilla1.ColumnEdit = this.Plantilla1repositoryItemCheckEdit;
      this.Plantilla1.FieldName = "Plantilla1";
      this.Plantilla1.Name = "Plantilla1";
      this.Plantilla1.Visible = true;
      this.Plantilla1.VisibleIndex = 53;
      // 
      // Plantilla1repositoryItemCheckEdit
      // 
      this.Plantilla1repositoryItemCheckEdit.AutoHeight = false;
      this.Plantilla1repositoryItemCheckEdit.DisplayValueChecked = "✓";
      this.Plantilla1repositoryItemCheckEdit.DisplayValueUnchecked = "X";
      this.Plantilla1repositoryItemCheckEdit.Name = "Plantilla1repositoryItemCheckEdit";
      this.Plantilla1repositoryItemCheckEdit.CheckedChanged += new System.EventHandler(this.Plantilla1repositoryItemCheckEdit_CheckedChanged);
      // 
      // Plantilla2
      // 
      this.Plantilla2.AppearanceHeader.BackColor = System.Drawing.SystemColors.Highlight;
      this.Plantilla2.AppearanceHeader.Options.UseBackColor = true;
      this.Plantilla2.Caption = "Plantilla 2";
      this.Plantilla2.ColumnEdit = this.Plantilla2repositoryItemCheckEdit;
      this.Plantilla2.FieldName = "Plantilla2";
      this.Plantilla2.Name = "Plantilla2";
      this.Plantilla2.Visible = true;
      this.Plantilla2.VisibleIndex = 54;
      // 
      // Plantilla2repositoryItemCheckEdit
      // 
      this.Plantilla2repositoryItemCheckEdit.AutoHeight = false;
      this.Plantilla2repositoryItemCheckEdit.DisplayValueChecked = "✓";
      this.Plantilla2repositoryItemCheckEdit.DisplayValueUnchecked = "X";
      this.Plantilla2repositoryItemCheckEdit.Name = "Plantilla2repositoryItemCheckEdit";
      this.Plantilla2repositoryItemCheckEdit.CheckedChanged += new System.EventHandler(this.Plantilla2repositoryItemCheckEdit_CheckedChanged);
      // 
      // Plantilla3
      // 
      this.Plantilla3.AppearanceHeader.BackColor = System.Drawing.SystemColors.Highlight;
      this.Plantilla3.AppearanceHeader.Options.UseBackColor = true;
      this.Plantilla3.Caption = "Plantilla 3";
      this.Plantilla3.ColumnEdit = this.Plantilla3repositoryItemCheckEdit;
      this.Plantilla3.FieldName = "Plantilla3";
      this.Plantilla3.Name = "Plantilla3";
      this.Plantilla3.Visible = true;
      this.Plantilla3.VisibleIndex = 55;
      // 
      // Plantilla3repositoryItemCheckEdit
      // 
      this.Plantilla3repositoryItemCheckEdit.AutoHeight = false;
      this.Plantilla3repositoryItemCheckEdit.DisplayValueChecked = "✓";
      this.Plantilla3repositoryItemCheckEdit.DisplayValueUnchecked = "X";
      this.Plantilla3repositoryItemCheckEdit.Name = "Plantilla3repositoryItemCheckEdit";
      this.Plantilla3repositoryItemCheckEdit.CheckedChanged += new System.EventHandler(this.Plantilla3repositoryItemCheckEdit_CheckedChanged);
      // 
      // Plantilla4
      // 
      this.Plantilla4.AppearanceHeader.BackColor = System.Drawing.SystemColors.Highlight;
      this.Plantilla4.AppearanceHeader.Options.UseBackColor = true;
      this.Plantilla4.Caption = "Plantilla 4";
      this.Plantilla4.ColumnEdit = this.Plantilla4repositoryItemCheckEdit;
      this.Plantilla4.FieldName = "Plantilla4";
      this.Plantilla4.Name = "Plantilla4";
      this.Plantilla4.Visible = true;
      this.Plantilla4.VisibleIndex = 56;
      // 
      // Plantilla4repositoryItemCheckEdit
      // 
      this.Plantilla4repositoryItemCheckEdit.AutoHeight = false;
      this.Plantilla4repositoryItemCheckEdit.DisplayValueChecked = "✓";
      this.Plantilla4repositoryItemCheckEdit.DisplayValueUnchecked = "X";
      this.Plantilla4repositoryItemCheckEdit.Name = "Plantilla4repositoryItemCheckEdit";
      this.Plantilla4repositoryItemCheckEdit.CheckedChanged += new System.EventHandler(this.Plantilla4repositoryItemCheckEdit_CheckedChanged);
      // 
      // Plantilla5
      // 
      this.Plantilla5.AppearanceHeader.BackColor = System.Drawing.SystemColors.Highlight;
      this.Plantilla5.AppearanceHeader.Options.UseBackColor = true;
      this.Plantilla5.Caption = "Plantilla 5";
      this.Plantilla5.ColumnEdit = this.Plantilla5repositoryItemCheckEdit;
      this.Plantilla5.FieldName = "Plantilla5";
      this.Plantilla5.Name = "Plantilla5";
      this.Plantilla5.Visible = true;
      this.Plantilla5.VisibleIndex = 57;
      // 
      // Plantilla5repositoryItemCheckEdit
      // 
      this.Plantilla5repositoryItemCheckEdit.AutoHeight = false;
      this.Plantilla5repositoryItemCheckEdit.DisplayValueChecked = "✓";
      this.Plantilla5repositoryItemCheckEdit.DisplayValueUnchecked = "X";
      this.Plantilla5repositoryItemCheckEdit.Name = "Plantilla5repositoryItemCheckEdit";
      this.Plantilla5repositoryItemCheckEdit.CheckedChanged += new System.EventHandler(this.Plantilla5repositoryItemCheckEdit_CheckedChanged);
      // 
      // Plantilla6
      // 
      this.Plantilla6.AppearanceHeader.BackColor = System.Drawing.SystemColors.Highlight;
      this.Plantilla6.AppearanceHeader.Options.UseBackColor = true;
      this.Plantilla6.Caption = "Plantilla 6";
      this.Plantilla6.ColumnEdit = this.Plantilla6repositoryItemCheckEdit;
      this.Plantilla6.FieldName = "Plantilla6";
      this.Plantilla6.Name = "Plantilla6";
      this.Plantilla6.Visible = true;
      this.Plantilla6.VisibleIndex = 58;
      // 
      // Plantilla6repositoryItemCheckEdit
      // 
      this.Plantilla6repositoryItemCheckEdit.AutoHeight = false;
      this.Plantilla6repositoryItemCheckEdit.DisplayValueChecked = "✓";
      this.Plantilla6repositoryItemCheckEdit.DisplayValueUnchecked = "X";
      this.Plantilla6repositoryItemCheckEdit.Name = "Plantilla6repositoryItemCheckEdit";
      this.Plantilla6repositoryItemCheckEdit.CheckedChanged += new System.EventHandler(this.Plantilla6repositoryItemCheckEdit_CheckedChanged);
      // 
      // ListaCorreos
      // 
      this.ListaCorreos.Caption = "ListaCorreos";
      this.ListaCorreos.FieldName = "ListaCorreos";
      this.ListaCorreos.Name = "ListaCorreos";
      this.ListaCorreos.OptionsColumn.AllowEdit = false;
      this.ListaCorreos.Width = 400;
      // 
      // NivelEscalacionrepositoryItemComboBox
      // 
      this.NivelEscalacionrepositoryItemComboBox.AutoHeight = false;
      this.NivelEscalacionrepositoryItemComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.NivelEscalacionrepositoryItemComboBox.Items.AddRange(new object[] {
            "0",
            "1",
            "2"});
      this.NivelEscalacionrepositoryItemComboBox.Name = "NivelEscalacionrepositoryItemComboBox";
      this.NivelEscalacionrepositoryItemComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
      // 
      // EscalaEnviorepositoryItemComboBox
      // 
      this.EscalaEnviorepositoryItemComboBox.AutoHeight = false;
      this.EscalaEnviorepositoryItemComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.EscalaEnviorepositoryItemComboBox.Items.AddRange(new object[] {
            "Seleccionar Correo",
            "Correo T1",
            "Correo T2",
            "Correo T3",
            "Correo T4",
            "Correo T5",
            "Correo T6"});
      this.EscalaEnviorepositoryItemComboBox.Name = "EscalaEnviorepositoryItemComboBox";
      this.EscalaEnviorepositoryItemComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
      // 
      // repositoryItemComboBox3
      // 
      this.repositoryItemComboBox3.AutoHeight = false;
      this.repositoryItemComboBox3.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
      this.repositoryItemComboBox3.Name = "repositoryItemComboBox3";
      // 
      // panelControl1
      // 
      this.panelControl1.Controls.Add(this.gridControl1);
      this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
      this.panelControl1.Location = new System.Drawing.Point(0, 0);
      this.panelControl1.Name = "panelControl1";
      this.panelControl1.Size = new System.Drawing.Size(1360, 596);
      this.panelControl1.TabIndex = 7;
      // 
      // xANP100017
      // 
      this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
      this.ClientSize = new System.Drawing.Size(1360, 757);
      this.Name = "xANP100017";
      this.Text = "Reporte Paper";
      this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
      this.Load += new System.EventHandler(this.xANP100017_Load);
      ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
      this.ClientPanel.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.ReporteComparativogridView)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla1repositoryItemCheckEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla2repositoryItemCheckEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla3repositoryItemCheckEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla4repositoryItemCheckEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla5repositoryItemCheckEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.Plantilla6repositoryItemCheckEdit)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.NivelEscalacionrepositoryItemComboBox)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.EscalaEnviorepositoryItemComboBox)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox3)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
      this.panelControl1.ResumeLayout(false);
      this.ResumeLayout(false);
      this.PerformLayout();

    }

    #endregion
  }
}
