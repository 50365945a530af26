namespace AuditaNET.Forms.Articulo69
{
    partial class xANR180010
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR180010));
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            this.DocumentosgridControl = new DevExpress.XtraGrid.GridControl();
            this.DocumentosgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumnMarcar = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit4 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.IDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigengridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FoliogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFacturaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaTimbradogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescuentogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MonedagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VersiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FormaDePagogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MetodoDePagogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TypeOrigingridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsAuditaNetgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit5 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.IsGuardatagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit6 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.CanceladogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.HistorialribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.HerramientasribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.VerXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VerPDFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DescargarXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DescargaPDFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DocumentosgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DocumentosgridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.VerXMLbarButtonItem,
            this.VerPDFbarButtonItem,
            this.DescargarXMLbarButtonItem,
            this.DescargaPDFbarButtonItem,
            this.ExportExcelbarButtonItem,
            this.PrintPreviewbarButtonItem});
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.HistorialribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(780, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.DocumentosgridControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(780, 418);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // DocumentosgridControl
            // 
            this.DocumentosgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DocumentosgridControl.Location = new System.Drawing.Point(0, 0);
            this.DocumentosgridControl.MainView = this.DocumentosgridView;
            this.DocumentosgridControl.MenuManager = this.RibbonControl;
            this.DocumentosgridControl.Name = "DocumentosgridControl";
            this.DocumentosgridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1});
            this.DocumentosgridControl.Size = new System.Drawing.Size(780, 418);
            this.DocumentosgridControl.TabIndex = 0;
            this.DocumentosgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.DocumentosgridView});
            // 
            // DocumentosgridView
            // 
            this.DocumentosgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumnMarcar,
            this.IDgridColumn,
            this.OrigengridColumn,
            this.SeriegridColumn,
            this.FoliogridColumn,
            this.FechaFacturaciongridColumn,
            this.FechaTimbradogridColumn,
            this.RFCEmisorgridColumn,
            this.RazonSocialEmisorgridColumn,
            this.UUIDgridColumn,
            this.DescuentogridColumn,
            this.TotalgridColumn,
            this.MonedagridColumn,
            this.VersiongridColumn,
            this.FormaDePagogridColumn,
            this.MetodoDePagogridColumn,
            this.TypeOrigingridColumn,
            this.IsAuditaNetgridColumn,
            this.IsGuardatagridColumn,
            this.CanceladogridColumn});
            this.DocumentosgridView.GridControl = this.DocumentosgridControl;
            this.DocumentosgridView.Name = "DocumentosgridView";
            this.DocumentosgridView.OptionsView.ColumnAutoWidth = false;
            this.DocumentosgridView.OptionsView.ShowFooter = true;
            this.DocumentosgridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.DocumentosgridView_RowStyle);
            this.DocumentosgridView.FocusedRowChanged += new DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler(this.gridViewFacturas_FocusedRowChanged);
            // 
            // gridColumnMarcar
            // 
            this.gridColumnMarcar.Caption = " ";
            this.gridColumnMarcar.ColumnEdit = this.repositoryItemCheckEdit4;
            this.gridColumnMarcar.FieldName = "Marcar";
            this.gridColumnMarcar.Name = "gridColumnMarcar";
            this.gridColumnMarcar.Visible = true;
            this.gridColumnMarcar.VisibleIndex = 0;
            this.gridColumnMarcar.Width = 50;
            // 
            // repositoryItemCheckEdit4
            // 
            this.repositoryItemCheckEdit4.AutoHeight = false;
            this.repositoryItemCheckEdit4.Name = "repositoryItemCheckEdit4";
            this.repositoryItemCheckEdit4.CheckedChanged += new System.EventHandler(this.repositoryItemCheckEdit4_CheckedChanged);
            // 
            // IDgridColumn
            // 
            this.IDgridColumn.Caption = "ID";
            this.IDgridColumn.FieldName = "NUM_DOC";
            this.IDgridColumn.Name = "IDgridColumn";
            this.IDgridColumn.OptionsColumn.AllowEdit = false;
            this.IDgridColumn.OptionsColumn.ReadOnly = true;
            this.IDgridColumn.Visible = true;
            this.IDgridColumn.VisibleIndex = 1;
            // 
            // OrigengridColumn
            // 
            this.OrigengridColumn.Caption = "Origen";
            this.OrigengridColumn.FieldName = "Origen";
            this.OrigengridColumn.Name = "OrigengridColumn";
            this.OrigengridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "OrigenSAT", "{0:N0}")});
            this.OrigengridColumn.Visible = true;
            this.OrigengridColumn.VisibleIndex = 2;
            // 
            // SeriegridColumn
            // 
            this.SeriegridColumn.Caption = "Serie";
            this.SeriegridColumn.FieldName = "SerieSAT";
            this.SeriegridColumn.Name = "SeriegridColumn";
            this.SeriegridColumn.OptionsColumn.AllowEdit = false;
            this.SeriegridColumn.OptionsColumn.ReadOnly = true;
            this.SeriegridColumn.Visible = true;
            this.SeriegridColumn.VisibleIndex = 3;
            // 
            // FoliogridColumn
            // 
            this.FoliogridColumn.Caption = "Folio";
            this.FoliogridColumn.FieldName = "FolioSAT";
            this.FoliogridColumn.Name = "FoliogridColumn";
            this.FoliogridColumn.OptionsColumn.AllowEdit = false;
            this.FoliogridColumn.OptionsColumn.ReadOnly = true;
            this.FoliogridColumn.Visible = true;
            this.FoliogridColumn.VisibleIndex = 4;
            // 
            // FechaFacturaciongridColumn
            // 
            this.FechaFacturaciongridColumn.Caption = "FechaFacturacion";
            this.FechaFacturaciongridColumn.FieldName = "FechaFacturacionSAT";
            this.FechaFacturaciongridColumn.Name = "FechaFacturaciongridColumn";
            this.FechaFacturaciongridColumn.OptionsColumn.AllowEdit = false;
            this.FechaFacturaciongridColumn.OptionsColumn.ReadOnly = true;
            this.FechaFacturaciongridColumn.Visible = true;
            this.FechaFacturaciongridColumn.VisibleIndex = 5;
            this.FechaFacturaciongridColumn.Width = 100;
            // 
            // FechaTimbradogridColumn
            // 
            this.FechaTimbradogridColumn.Caption = "FechaTimbrado";
            this.FechaTimbradogridColumn.FieldName = "FechaTimbradoSAT";
            this.FechaTimbradogridColumn.Name = "FechaTimbradogridColumn";
            this.FechaTimbradogridColumn.OptionsColumn.AllowEdit = false;
            this.FechaTimbradogridColumn.OptionsColumn.ReadOnly = true;
            this.FechaTimbradogridColumn.Visible = true;
            this.FechaTimbradogridColumn.VisibleIndex = 6;
            this.FechaTimbradogridColumn.Width = 100;
            // 
            // RFCEmisorgridColumn
            // 
            this.RFCEmisorgridColumn.Caption = "RFC";
            this.RFCEmisorgridColumn.FieldName = "RFC";
            this.RFCEmisorgridColumn.Name = "RFCEmisorgridColumn";
            this.RFCEmisorgridColumn.OptionsColumn.AllowEdit = false;
            this.RFCEmisorgridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorgridColumn.Visible = true;
            this.RFCEmisorgridColumn.VisibleIndex = 7;
            this.RFCEmisorgridColumn.Width = 100;
            // 
            // RazonSocialEmisorgridColumn
            // 
            this.RazonSocialEmisorgridColumn.Caption = "Razón Social";
            this.RazonSocialEmisorgridColumn.FieldName = "RazonSocialEmisorSAT";
            this.RazonSocialEmisorgridColumn.Name = "RazonSocialEmisorgridColumn";
            this.RazonSocialEmisorgridColumn.OptionsColumn.AllowEdit = false;
            this.RazonSocialEmisorgridColumn.OptionsColumn.ReadOnly = true;
            this.RazonSocialEmisorgridColumn.Visible = true;
            this.RazonSocialEmisorgridColumn.VisibleIndex = 8;
            this.RazonSocialEmisorgridColumn.Width = 250;
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUIDSAT";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDgridColumn.OptionsColumn.ReadOnly = true;
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 9;
            this.UUIDgridColumn.Width = 200;
            // 
            // DescuentogridColumn
            // 
            this.DescuentogridColumn.Caption = "Descuento";
            this.DescuentogridColumn.DisplayFormat.FormatString = "N2";
            this.DescuentogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.DescuentogridColumn.FieldName = "DescuentoSAT";
            this.DescuentogridColumn.Name = "DescuentogridColumn";
            this.DescuentogridColumn.OptionsColumn.AllowEdit = false;
            this.DescuentogridColumn.OptionsColumn.ReadOnly = true;
            this.DescuentogridColumn.Visible = true;
            this.DescuentogridColumn.VisibleIndex = 10;
            // 
            // TotalgridColumn
            // 
            this.TotalgridColumn.Caption = "Total";
            this.TotalgridColumn.DisplayFormat.FormatString = "N2";
            this.TotalgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalgridColumn.FieldName = "TotalSAT";
            this.TotalgridColumn.Name = "TotalgridColumn";
            this.TotalgridColumn.OptionsColumn.AllowEdit = false;
            this.TotalgridColumn.OptionsColumn.ReadOnly = true;
            this.TotalgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "TotalSAT", "Total={0:N2}")});
            this.TotalgridColumn.Visible = true;
            this.TotalgridColumn.VisibleIndex = 11;
            this.TotalgridColumn.Width = 100;
            // 
            // MonedagridColumn
            // 
            this.MonedagridColumn.Caption = "Moneda";
            this.MonedagridColumn.FieldName = "MonedaSAT";
            this.MonedagridColumn.Name = "MonedagridColumn";
            this.MonedagridColumn.OptionsColumn.AllowEdit = false;
            this.MonedagridColumn.OptionsColumn.ReadOnly = true;
            this.MonedagridColumn.Visible = true;
            this.MonedagridColumn.VisibleIndex = 12;
            this.MonedagridColumn.Width = 100;
            // 
            // VersiongridColumn
            // 
            this.VersiongridColumn.Caption = "Version";
            this.VersiongridColumn.FieldName = "VersionSAT";
            this.VersiongridColumn.Name = "VersiongridColumn";
            this.VersiongridColumn.OptionsColumn.AllowEdit = false;
            this.VersiongridColumn.OptionsColumn.ReadOnly = true;
            this.VersiongridColumn.Visible = true;
            this.VersiongridColumn.VisibleIndex = 13;
            this.VersiongridColumn.Width = 100;
            // 
            // FormaDePagogridColumn
            // 
            this.FormaDePagogridColumn.Caption = "FormaDePago";
            this.FormaDePagogridColumn.FieldName = "FormaDePagoSAT";
            this.FormaDePagogridColumn.Name = "FormaDePagogridColumn";
            this.FormaDePagogridColumn.OptionsColumn.AllowEdit = false;
            this.FormaDePagogridColumn.OptionsColumn.ReadOnly = true;
            this.FormaDePagogridColumn.Visible = true;
            this.FormaDePagogridColumn.VisibleIndex = 14;
            this.FormaDePagogridColumn.Width = 150;
            // 
            // MetodoDePagogridColumn
            // 
            this.MetodoDePagogridColumn.Caption = "MetodoDePago";
            this.MetodoDePagogridColumn.FieldName = "MetodoDePagoSAT";
            this.MetodoDePagogridColumn.Name = "MetodoDePagogridColumn";
            this.MetodoDePagogridColumn.OptionsColumn.AllowEdit = false;
            this.MetodoDePagogridColumn.OptionsColumn.ReadOnly = true;
            this.MetodoDePagogridColumn.Visible = true;
            this.MetodoDePagogridColumn.VisibleIndex = 15;
            this.MetodoDePagogridColumn.Width = 150;
            // 
            // TypeOrigingridColumn
            // 
            this.TypeOrigingridColumn.Caption = "Origen Importación";
            this.TypeOrigingridColumn.FieldName = "typeOrigin";
            this.TypeOrigingridColumn.Name = "TypeOrigingridColumn";
            this.TypeOrigingridColumn.Visible = true;
            this.TypeOrigingridColumn.VisibleIndex = 16;
            // 
            // IsAuditaNetgridColumn
            // 
            this.IsAuditaNetgridColumn.Caption = "SAT";
            this.IsAuditaNetgridColumn.ColumnEdit = this.repositoryItemCheckEdit5;
            this.IsAuditaNetgridColumn.FieldName = "IsAuditaNet";
            this.IsAuditaNetgridColumn.Name = "IsAuditaNetgridColumn";
            this.IsAuditaNetgridColumn.OptionsColumn.AllowEdit = false;
            this.IsAuditaNetgridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Boolean;
            this.IsAuditaNetgridColumn.Visible = true;
            this.IsAuditaNetgridColumn.VisibleIndex = 17;
            // 
            // repositoryItemCheckEdit5
            // 
            this.repositoryItemCheckEdit5.AutoHeight = false;
            this.repositoryItemCheckEdit5.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit5.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit5.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Disable;
            this.repositoryItemCheckEdit5.Name = "repositoryItemCheckEdit5";
            // 
            // IsGuardatagridColumn
            // 
            this.IsGuardatagridColumn.Caption = "Empresa";
            this.IsGuardatagridColumn.ColumnEdit = this.repositoryItemCheckEdit6;
            this.IsGuardatagridColumn.FieldName = "IsGuardata";
            this.IsGuardatagridColumn.Name = "IsGuardatagridColumn";
            this.IsGuardatagridColumn.OptionsColumn.AllowEdit = false;
            this.IsGuardatagridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Boolean;
            this.IsGuardatagridColumn.Visible = true;
            this.IsGuardatagridColumn.VisibleIndex = 18;
            // 
            // repositoryItemCheckEdit6
            // 
            this.repositoryItemCheckEdit6.AutoHeight = false;
            this.repositoryItemCheckEdit6.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit6.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit6.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit6.Name = "repositoryItemCheckEdit6";
            this.repositoryItemCheckEdit6.ReadOnly = true;
            // 
            // CanceladogridColumn
            // 
            this.CanceladogridColumn.Caption = "Cancelado";
            this.CanceladogridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.CanceladogridColumn.FieldName = "Cancelado";
            this.CanceladogridColumn.Name = "CanceladogridColumn";
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // HistorialribbonPage
            // 
            this.HistorialribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.HerramientasribbonPageGroup});
            this.HistorialribbonPage.Name = "HistorialribbonPage";
            this.HistorialribbonPage.Text = "Historial";
            // 
            // HerramientasribbonPageGroup
            // 
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.VerXMLbarButtonItem);
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.VerPDFbarButtonItem);
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.DescargarXMLbarButtonItem);
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.DescargaPDFbarButtonItem);
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.ExportExcelbarButtonItem);
            this.HerramientasribbonPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.HerramientasribbonPageGroup.Name = "HerramientasribbonPageGroup";
            this.HerramientasribbonPageGroup.Text = "Herramientas";
            // 
            // VerXMLbarButtonItem
            // 
            this.VerXMLbarButtonItem.Caption = "Ver XML";
            this.VerXMLbarButtonItem.Description = "Visualice el XML seleccionado";
            this.VerXMLbarButtonItem.Id = 9;
            this.VerXMLbarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._5;
            this.VerXMLbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._5;
            this.VerXMLbarButtonItem.Name = "VerXMLbarButtonItem";
            this.VerXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerXMLbarButtonItem_ItemClick);
            // 
            // VerPDFbarButtonItem
            // 
            this.VerPDFbarButtonItem.Caption = "Ver PDF";
            this.VerPDFbarButtonItem.Id = 10;
            this.VerPDFbarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._6;
            this.VerPDFbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._6;
            this.VerPDFbarButtonItem.Name = "VerPDFbarButtonItem";
            toolTipTitleItem1.Text = "Ver PDF";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Con esta opción puede visualizar el PDF del comprobante";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.VerPDFbarButtonItem.SuperTip = superToolTip1;
            this.VerPDFbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerPDFbarButtonItem_ItemClick);
            // 
            // DescargarXMLbarButtonItem
            // 
            this.DescargarXMLbarButtonItem.Caption = "Descargar XML";
            this.DescargarXMLbarButtonItem.Description = "Descarga el XML a su disco.";
            this.DescargarXMLbarButtonItem.Id = 11;
            this.DescargarXMLbarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._5;
            this.DescargarXMLbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._5;
            this.DescargarXMLbarButtonItem.Name = "DescargarXMLbarButtonItem";
            toolTipTitleItem3.Text = "Descarga XML";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Mediante este botón puede hacer la descargar de los archivos XML a su disco.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.DescargarXMLbarButtonItem.SuperTip = superToolTip2;
            this.DescargarXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DescargarXMLbarButtonItem_ItemClick);
            // 
            // DescargaPDFbarButtonItem
            // 
            this.DescargaPDFbarButtonItem.Caption = "Descarga PDF";
            this.DescargaPDFbarButtonItem.Description = "Descarga un formato estandar en PDF en disco";
            this.DescargaPDFbarButtonItem.Id = 12;
            this.DescargaPDFbarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._6;
            this.DescargaPDFbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._6;
            this.DescargaPDFbarButtonItem.Name = "DescargaPDFbarButtonItem";
            toolTipTitleItem5.Text = "Descarga PDF";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Mediante este botón puede descargar un foramto estandar de los documentos a su disco de los comprobantes seleccionados";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.DescargaPDFbarButtonItem.SuperTip = superToolTip3;
            this.DescargaPDFbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DescargaPDFbarButtonItem_ItemClick);
            // 
            // ExportExcelbarButtonItem
            // 
            this.ExportExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExportExcelbarButtonItem.Description = "Exporta a excel la información contenida en esta pantalla";
            this.ExportExcelbarButtonItem.Id = 13;
            this.ExportExcelbarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._2;
            this.ExportExcelbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExportExcelbarButtonItem.Name = "ExportExcelbarButtonItem";
            toolTipTitleItem7.Text = "Exportar a Excel";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Mediante esta pantalla puede descargar a excel la información contenida en esta pantalla";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.ExportExcelbarButtonItem.SuperTip = superToolTip4;
            this.ExportExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportExcelbarButtonItem_ItemClick);
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Description = "Vea la vista previa a la impresión";
            this.PrintPreviewbarButtonItem.Id = 14;
            this.PrintPreviewbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("PrintPreviewbarButtonItem.ImageOptions.Image")));
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("PrintPreviewbarButtonItem.ImageOptions.LargeImage")));
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            toolTipTitleItem9.Text = "Vista Previa";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Con este botón puede ver una vista previa al envio a impresión de la información contenida en esta pantalla";
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.PrintPreviewbarButtonItem.SuperTip = superToolTip5;
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // splashScreenManager1
            // 
            this.splashScreenManager1.ClosingDelay = 500;
            // 
            // xANR180010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.Name = "xANR180010";
            this.Text = "Historial de Comprobantes del Contribuyente";
            this.Load += new System.EventHandler(this.xANR180010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DocumentosgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DocumentosgridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraGrid.GridControl DocumentosgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView DocumentosgridView;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMarcar;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit4;
        private DevExpress.XtraGrid.Columns.GridColumn IDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FoliogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescuentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn VersiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FormaDePagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MetodoDePagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TypeOrigingridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IsAuditaNetgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit5;
        private DevExpress.XtraGrid.Columns.GridColumn IsGuardatagridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit6;
        private DevExpress.XtraGrid.Columns.GridColumn CanceladogridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraBars.BarButtonItem VerXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerPDFbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage HistorialribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup HerramientasribbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem DescargarXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DescargaPDFbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportExcelbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
    }
}
