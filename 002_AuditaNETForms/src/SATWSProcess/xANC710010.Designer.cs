namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC710010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC710010));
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
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.HistoricalGridControl = new DevExpress.XtraGrid.GridControl();
            this.HistoricalGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdInternoHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobanteHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobanteHRepositoryItemImageComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox();
            this.FechaInicialHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFinalHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoSolicitudHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ModoEnvioHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ModoEnvioHRepositoryItemImageComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox();
            this.EstatusHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusHRepositoryItemImageComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox();
            this.ProjectNameHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProjectIdHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SolicitudesGridControl = new DevExpress.XtraGrid.GridControl();
            this.SolicitudesGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusRepositoryItemImageComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox();
            this.IdInternoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobanteGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobanteRepositoryItemImageComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox();
            this.FechaInicialGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFinalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ModoEnvioGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ModoEnvioRepositoryItemImageComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox();
            this.ProgresoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AvanceRepositoryItemProgressBar = new DevExpress.XtraEditors.Repository.RepositoryItemProgressBar();
            this.EstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MensajeGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProjectIdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProjectNameGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.tabbedControlGroup1 = new DevExpress.XtraLayout.TabbedControlGroup();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.NewRequestBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.UpdateProgressBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowDetailsBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowMetadataBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ConfigbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItemService = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.HistoricalGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HistoricalGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteHRepositoryItemImageComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ModoEnvioHRepositoryItemImageComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusHRepositoryItemImageComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusRepositoryItemImageComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteRepositoryItemImageComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ModoEnvioRepositoryItemImageComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AvanceRepositoryItemProgressBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabbedControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ShowDetailsBarButtonItem,
            this.NewRequestBarButtonItem,
            this.UpdateProgressBarButtonItem,
            this.ShowMetadataBarButtonItem,
            this.ConfigbarButtonItem,
            this.barButtonItemService});
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.PageHeaderItemLinks.Add(this.barButtonItemService);
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(800, 171);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 171);
            this.ClientPanel.Size = new System.Drawing.Size(800, 349);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "iconsetsigns3_16x16.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(6, "iconsetredtoblack4_16x16.png");
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.HistoricalGridControl);
            this.layoutControl1.Controls.Add(this.SolicitudesGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(88, 440, 650, 400);
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(800, 349);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // HistoricalGridControl
            // 
            this.HistoricalGridControl.Location = new System.Drawing.Point(24, 52);
            this.HistoricalGridControl.MainView = this.HistoricalGridView;
            this.HistoricalGridControl.MenuManager = this.RibbonControl;
            this.HistoricalGridControl.Name = "HistoricalGridControl";
            this.HistoricalGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.TipoComprobanteHRepositoryItemImageComboBox,
            this.ModoEnvioHRepositoryItemImageComboBox,
            this.EstatusHRepositoryItemImageComboBox});
            this.HistoricalGridControl.Size = new System.Drawing.Size(752, 273);
            this.HistoricalGridControl.TabIndex = 5;
            this.HistoricalGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.HistoricalGridView});
            // 
            // HistoricalGridView
            // 
            this.HistoricalGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdHGridColumn,
            this.IdInternoHGridColumn,
            this.TipoComprobanteHGridColumn,
            this.FechaInicialHGridColumn,
            this.FechaFinalHGridColumn,
            this.TotalHGridColumn,
            this.TipoSolicitudHGridColumn,
            this.ModoEnvioHGridColumn,
            this.EstatusHGridColumn,
            this.ProjectNameHGridColumn,
            this.ProjectIdHGridColumn});
            this.HistoricalGridView.GridControl = this.HistoricalGridControl;
            this.HistoricalGridView.GroupCount = 1;
            this.HistoricalGridView.Name = "HistoricalGridView";
            this.HistoricalGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False;
            this.HistoricalGridView.OptionsBehavior.Editable = false;
            this.HistoricalGridView.OptionsBehavior.ReadOnly = true;
            this.HistoricalGridView.OptionsView.ShowViewCaption = true;
            this.HistoricalGridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.ProjectNameHGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.HistoricalGridView.ViewCaption = "Historial de descargas";
            // 
            // IdHGridColumn
            // 
            this.IdHGridColumn.Caption = "Id";
            this.IdHGridColumn.FieldName = "NUM_DOC";
            this.IdHGridColumn.Name = "IdHGridColumn";
            // 
            // IdInternoHGridColumn
            // 
            this.IdInternoHGridColumn.Caption = "ID";
            this.IdInternoHGridColumn.FieldName = "IdInterno";
            this.IdInternoHGridColumn.Name = "IdInternoHGridColumn";
            this.IdInternoHGridColumn.Visible = true;
            this.IdInternoHGridColumn.VisibleIndex = 0;
            // 
            // TipoComprobanteHGridColumn
            // 
            this.TipoComprobanteHGridColumn.Caption = "Tipo";
            this.TipoComprobanteHGridColumn.ColumnEdit = this.TipoComprobanteHRepositoryItemImageComboBox;
            this.TipoComprobanteHGridColumn.FieldName = "TipoComprobante";
            this.TipoComprobanteHGridColumn.Name = "TipoComprobanteHGridColumn";
            this.TipoComprobanteHGridColumn.Visible = true;
            this.TipoComprobanteHGridColumn.VisibleIndex = 1;
            // 
            // TipoComprobanteHRepositoryItemImageComboBox
            // 
            this.TipoComprobanteHRepositoryItemImageComboBox.AutoHeight = false;
            this.TipoComprobanteHRepositoryItemImageComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TipoComprobanteHRepositoryItemImageComboBox.Items.AddRange(new DevExpress.XtraEditors.Controls.ImageComboBoxItem[] {
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Emitidos", 0D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Recibidos", 1D, -1)});
            this.TipoComprobanteHRepositoryItemImageComboBox.Name = "TipoComprobanteHRepositoryItemImageComboBox";
            // 
            // FechaInicialHGridColumn
            // 
            this.FechaInicialHGridColumn.Caption = "FechaInicial";
            this.FechaInicialHGridColumn.FieldName = "FechaInicial";
            this.FechaInicialHGridColumn.Name = "FechaInicialHGridColumn";
            this.FechaInicialHGridColumn.Visible = true;
            this.FechaInicialHGridColumn.VisibleIndex = 2;
            // 
            // FechaFinalHGridColumn
            // 
            this.FechaFinalHGridColumn.Caption = "Fecha Final";
            this.FechaFinalHGridColumn.FieldName = "FechaFinal";
            this.FechaFinalHGridColumn.Name = "FechaFinalHGridColumn";
            this.FechaFinalHGridColumn.Visible = true;
            this.FechaFinalHGridColumn.VisibleIndex = 3;
            // 
            // TotalHGridColumn
            // 
            this.TotalHGridColumn.Caption = "Total";
            this.TotalHGridColumn.FieldName = "TotalComprobantes";
            this.TotalHGridColumn.Name = "TotalHGridColumn";
            this.TotalHGridColumn.Visible = true;
            this.TotalHGridColumn.VisibleIndex = 5;
            // 
            // TipoSolicitudHGridColumn
            // 
            this.TipoSolicitudHGridColumn.Caption = "Tipo Solicitud";
            this.TipoSolicitudHGridColumn.FieldName = "TipoSolicitud";
            this.TipoSolicitudHGridColumn.Name = "TipoSolicitudHGridColumn";
            // 
            // ModoEnvioHGridColumn
            // 
            this.ModoEnvioHGridColumn.Caption = "Modo Envio";
            this.ModoEnvioHGridColumn.ColumnEdit = this.ModoEnvioHRepositoryItemImageComboBox;
            this.ModoEnvioHGridColumn.FieldName = "ModoEnvio";
            this.ModoEnvioHGridColumn.Name = "ModoEnvioHGridColumn";
            // 
            // ModoEnvioHRepositoryItemImageComboBox
            // 
            this.ModoEnvioHRepositoryItemImageComboBox.AutoHeight = false;
            this.ModoEnvioHRepositoryItemImageComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ModoEnvioHRepositoryItemImageComboBox.Items.AddRange(new DevExpress.XtraEditors.Controls.ImageComboBoxItem[] {
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Usuario", 0D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Auditanet", 1D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("ServerZero", 2D, -1)});
            this.ModoEnvioHRepositoryItemImageComboBox.Name = "ModoEnvioHRepositoryItemImageComboBox";
            // 
            // EstatusHGridColumn
            // 
            this.EstatusHGridColumn.Caption = "Estado";
            this.EstatusHGridColumn.ColumnEdit = this.EstatusHRepositoryItemImageComboBox;
            this.EstatusHGridColumn.FieldName = "EstatusSolicitud";
            this.EstatusHGridColumn.Name = "EstatusHGridColumn";
            this.EstatusHGridColumn.Visible = true;
            this.EstatusHGridColumn.VisibleIndex = 4;
            // 
            // EstatusHRepositoryItemImageComboBox
            // 
            this.EstatusHRepositoryItemImageComboBox.AutoHeight = false;
            this.EstatusHRepositoryItemImageComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EstatusHRepositoryItemImageComboBox.Items.AddRange(new DevExpress.XtraEditors.Controls.ImageComboBoxItem[] {
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Procesando", 0D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Detenido", 1D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Completado", 2D, -1)});
            this.EstatusHRepositoryItemImageComboBox.Name = "EstatusHRepositoryItemImageComboBox";
            // 
            // ProjectNameHGridColumn
            // 
            this.ProjectNameHGridColumn.Caption = "Proyecto";
            this.ProjectNameHGridColumn.FieldName = "PROJECT_NAME";
            this.ProjectNameHGridColumn.Name = "ProjectNameHGridColumn";
            this.ProjectNameHGridColumn.Visible = true;
            this.ProjectNameHGridColumn.VisibleIndex = 8;
            // 
            // ProjectIdHGridColumn
            // 
            this.ProjectIdHGridColumn.Caption = "ProyectoId";
            this.ProjectIdHGridColumn.Name = "ProjectIdHGridColumn";
            // 
            // SolicitudesGridControl
            // 
            this.SolicitudesGridControl.Location = new System.Drawing.Point(24, 52);
            this.SolicitudesGridControl.MainView = this.SolicitudesGridView;
            this.SolicitudesGridControl.MenuManager = this.RibbonControl;
            this.SolicitudesGridControl.Name = "SolicitudesGridControl";
            this.SolicitudesGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.TipoComprobanteRepositoryItemImageComboBox,
            this.ModoEnvioRepositoryItemImageComboBox,
            this.EstatusRepositoryItemImageComboBox,
            this.AvanceRepositoryItemProgressBar});
            this.SolicitudesGridControl.Size = new System.Drawing.Size(752, 273);
            this.SolicitudesGridControl.TabIndex = 4;
            this.SolicitudesGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.SolicitudesGridView});
            // 
            // SolicitudesGridView
            // 
            this.SolicitudesGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdGridColumn,
            this.IdInternoGridColumn,
            this.TipoComprobanteGridColumn,
            this.FechaInicialGridColumn,
            this.FechaFinalGridColumn,
            this.TotalGridColumn,
            this.TipoSolicitudGridColumn,
            this.ModoEnvioGridColumn,
            this.ProgresoGridColumn,
            this.EstatusGridColumn,
            this.MensajeGridColumn,
            this.ProjectIdGridColumn,
            this.ProjectNameGridColumn});
            this.SolicitudesGridView.GridControl = this.SolicitudesGridControl;
            this.SolicitudesGridView.GroupCount = 1;
            this.SolicitudesGridView.Name = "SolicitudesGridView";
            this.SolicitudesGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False;
            this.SolicitudesGridView.OptionsBehavior.Editable = false;
            this.SolicitudesGridView.OptionsBehavior.ReadOnly = true;
            this.SolicitudesGridView.OptionsView.ShowViewCaption = true;
            this.SolicitudesGridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.ProjectNameGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.SolicitudesGridView.ViewCaption = "Descargas activas";
            // 
            // IdGridColumn
            // 
            this.IdGridColumn.Caption = "Id";
            this.IdGridColumn.ColumnEdit = null;
            this.IdGridColumn.FieldName = "NUM_DOC";
            this.IdGridColumn.Name = "IdGridColumn";
            // 
            // EstatusRepositoryItemImageComboBox
            // 
            this.EstatusRepositoryItemImageComboBox.AutoHeight = false;
            this.EstatusRepositoryItemImageComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EstatusRepositoryItemImageComboBox.Items.AddRange(new DevExpress.XtraEditors.Controls.ImageComboBoxItem[] {
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Procesando", 0D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Detenido", 1D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Completado", 2D, -1)});
            this.EstatusRepositoryItemImageComboBox.Name = "EstatusRepositoryItemImageComboBox";
            // 
            // IdInternoGridColumn
            // 
            this.IdInternoGridColumn.Caption = "ID";
            this.IdInternoGridColumn.FieldName = "IdInterno";
            this.IdInternoGridColumn.Name = "IdInternoGridColumn";
            this.IdInternoGridColumn.Visible = true;
            this.IdInternoGridColumn.VisibleIndex = 0;
            // 
            // TipoComprobanteGridColumn
            // 
            this.TipoComprobanteGridColumn.Caption = "Tipo";
            this.TipoComprobanteGridColumn.ColumnEdit = this.TipoComprobanteRepositoryItemImageComboBox;
            this.TipoComprobanteGridColumn.FieldName = "TipoComprobante";
            this.TipoComprobanteGridColumn.Name = "TipoComprobanteGridColumn";
            this.TipoComprobanteGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Integer;
            this.TipoComprobanteGridColumn.Visible = true;
            this.TipoComprobanteGridColumn.VisibleIndex = 1;
            // 
            // TipoComprobanteRepositoryItemImageComboBox
            // 
            this.TipoComprobanteRepositoryItemImageComboBox.AutoHeight = false;
            this.TipoComprobanteRepositoryItemImageComboBox.Items.AddRange(new DevExpress.XtraEditors.Controls.ImageComboBoxItem[] {
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Emitidos", 0D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Recibidos", 1D, -1)});
            this.TipoComprobanteRepositoryItemImageComboBox.Name = "TipoComprobanteRepositoryItemImageComboBox";
            // 
            // FechaInicialGridColumn
            // 
            this.FechaInicialGridColumn.Caption = "Fecha Inicial";
            this.FechaInicialGridColumn.FieldName = "FechaInicial";
            this.FechaInicialGridColumn.FieldNameSortGroup = "FechaInicial";
            this.FechaInicialGridColumn.Name = "FechaInicialGridColumn";
            this.FechaInicialGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.DateTime;
            this.FechaInicialGridColumn.Visible = true;
            this.FechaInicialGridColumn.VisibleIndex = 2;
            // 
            // FechaFinalGridColumn
            // 
            this.FechaFinalGridColumn.Caption = "Fecha Final";
            this.FechaFinalGridColumn.FieldName = "FechaFinal";
            this.FechaFinalGridColumn.FieldNameSortGroup = "FechaFinal";
            this.FechaFinalGridColumn.Name = "FechaFinalGridColumn";
            this.FechaFinalGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.DateTime;
            this.FechaFinalGridColumn.Visible = true;
            this.FechaFinalGridColumn.VisibleIndex = 3;
            // 
            // TotalGridColumn
            // 
            this.TotalGridColumn.Caption = "Total";
            this.TotalGridColumn.FieldName = "TotalComprobantes";
            this.TotalGridColumn.Name = "TotalGridColumn";
            this.TotalGridColumn.Visible = true;
            this.TotalGridColumn.VisibleIndex = 4;
            // 
            // TipoSolicitudGridColumn
            // 
            this.TipoSolicitudGridColumn.Caption = "Tipo Solicitud";
            this.TipoSolicitudGridColumn.FieldName = "TipoSolicitud";
            this.TipoSolicitudGridColumn.Name = "TipoSolicitudGridColumn";
            this.TipoSolicitudGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Integer;
            // 
            // ModoEnvioGridColumn
            // 
            this.ModoEnvioGridColumn.Caption = "Modo Envio";
            this.ModoEnvioGridColumn.ColumnEdit = this.ModoEnvioRepositoryItemImageComboBox;
            this.ModoEnvioGridColumn.FieldName = "ModoEnvio";
            this.ModoEnvioGridColumn.FieldNameSortGroup = "ModoEnvio";
            this.ModoEnvioGridColumn.Name = "ModoEnvioGridColumn";
            this.ModoEnvioGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Integer;
            // 
            // ModoEnvioRepositoryItemImageComboBox
            // 
            this.ModoEnvioRepositoryItemImageComboBox.AutoHeight = false;
            this.ModoEnvioRepositoryItemImageComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ModoEnvioRepositoryItemImageComboBox.Items.AddRange(new DevExpress.XtraEditors.Controls.ImageComboBoxItem[] {
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("Usuario", 0D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("ServerZero", 1D, -1),
            new DevExpress.XtraEditors.Controls.ImageComboBoxItem("AuditaNetService", 2D, -1)});
            this.ModoEnvioRepositoryItemImageComboBox.Name = "ModoEnvioRepositoryItemImageComboBox";
            // 
            // ProgresoGridColumn
            // 
            this.ProgresoGridColumn.Caption = "Progreso";
            this.ProgresoGridColumn.ColumnEdit = this.AvanceRepositoryItemProgressBar;
            this.ProgresoGridColumn.FieldName = "Avance";
            this.ProgresoGridColumn.Name = "ProgresoGridColumn";
            this.ProgresoGridColumn.Visible = true;
            this.ProgresoGridColumn.VisibleIndex = 5;
            // 
            // AvanceRepositoryItemProgressBar
            // 
            this.AvanceRepositoryItemProgressBar.EndColor = System.Drawing.Color.LimeGreen;
            this.AvanceRepositoryItemProgressBar.Name = "AvanceRepositoryItemProgressBar";
            this.AvanceRepositoryItemProgressBar.ShowTitle = true;
            this.AvanceRepositoryItemProgressBar.Step = 2;
            // 
            // EstatusGridColumn
            // 
            this.EstatusGridColumn.Caption = "Estado";
            this.EstatusGridColumn.ColumnEdit = this.EstatusRepositoryItemImageComboBox;
            this.EstatusGridColumn.FieldName = "EstatusSolicitud";
            this.EstatusGridColumn.Name = "EstatusGridColumn";
            this.EstatusGridColumn.UnboundType = DevExpress.Data.UnboundColumnType.Integer;
            this.EstatusGridColumn.Visible = true;
            this.EstatusGridColumn.VisibleIndex = 6;
            // 
            // MensajeGridColumn
            // 
            this.MensajeGridColumn.Caption = "Mensaje";
            this.MensajeGridColumn.FieldName = "Mensaje";
            this.MensajeGridColumn.Name = "MensajeGridColumn";
            this.MensajeGridColumn.Visible = true;
            this.MensajeGridColumn.VisibleIndex = 7;
            // 
            // ProjectIdGridColumn
            // 
            this.ProjectIdGridColumn.Caption = "ProyectoId";
            this.ProjectIdGridColumn.FieldName = "PROJECT_ID";
            this.ProjectIdGridColumn.Name = "ProjectIdGridColumn";
            // 
            // ProjectNameGridColumn
            // 
            this.ProjectNameGridColumn.Caption = "Proyecto";
            this.ProjectNameGridColumn.FieldName = "PROJECT_NAME";
            this.ProjectNameGridColumn.Name = "ProjectNameGridColumn";
            this.ProjectNameGridColumn.Visible = true;
            this.ProjectNameGridColumn.VisibleIndex = 10;
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.tabbedControlGroup1});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(800, 349);
            this.Root.TextVisible = false;
            // 
            // tabbedControlGroup1
            // 
            this.tabbedControlGroup1.Location = new System.Drawing.Point(0, 0);
            this.tabbedControlGroup1.Name = "tabbedControlGroup1";
            this.tabbedControlGroup1.SelectedTabPage = this.layoutControlGroup1;
            this.tabbedControlGroup1.Size = new System.Drawing.Size(780, 329);
            this.tabbedControlGroup1.TabPages.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlGroup1,
            this.layoutControlGroup2});
            this.tabbedControlGroup1.Text = "Pestañas";
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1});
            this.layoutControlGroup1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(756, 277);
            this.layoutControlGroup1.Text = "Activos";
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.SolicitudesGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(756, 277);
            this.layoutControlItem1.Text = "GridDescargas";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem2});
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(756, 277);
            this.layoutControlGroup2.Text = "Historicas";
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.HistoricalGridControl;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(756, 277);
            this.layoutControlItem2.Text = "GridHistorial";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Opciones";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.NewRequestBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.UpdateProgressBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.ShowDetailsBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.ShowMetadataBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.ConfigbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Acciones";
            // 
            // NewRequestBarButtonItem
            // 
            this.NewRequestBarButtonItem.Caption = "Nueva Solicitud";
            this.NewRequestBarButtonItem.Id = 10;
            this.NewRequestBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("NewRequestBarButtonItem.ImageOptions.Image")));
            this.NewRequestBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("NewRequestBarButtonItem.ImageOptions.LargeImage")));
            this.NewRequestBarButtonItem.Name = "NewRequestBarButtonItem";
            toolTipTitleItem1.Text = "Nueva Solicitud";
            toolTipItem1.Text = "Permite visualizar formulario para solicitudes nuevas";
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.NewRequestBarButtonItem.SuperTip = superToolTip1;
            this.NewRequestBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.NewRequestBarButtonItem_ItemClick);
            // 
            // UpdateProgressBarButtonItem
            // 
            this.UpdateProgressBarButtonItem.Caption = "Actualizar Progreso";
            this.UpdateProgressBarButtonItem.Id = 11;
            this.UpdateProgressBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("UpdateProgressBarButtonItem.ImageOptions.Image")));
            this.UpdateProgressBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("UpdateProgressBarButtonItem.ImageOptions.LargeImage")));
            this.UpdateProgressBarButtonItem.Name = "UpdateProgressBarButtonItem";
            toolTipTitleItem3.Text = "Actualizar Progreso";
            toolTipItem2.Text = "Actualiza las descargas activas";
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.UpdateProgressBarButtonItem.SuperTip = superToolTip2;
            this.UpdateProgressBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.UpdateProgressBarButtonItem_ItemClick);
            // 
            // ShowDetailsBarButtonItem
            // 
            this.ShowDetailsBarButtonItem.Caption = "Tablero Solicitudes";
            this.ShowDetailsBarButtonItem.Id = 9;
            this.ShowDetailsBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("ShowDetailsBarButtonItem.ImageOptions.Image")));
            this.ShowDetailsBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("ShowDetailsBarButtonItem.ImageOptions.LargeImage")));
            this.ShowDetailsBarButtonItem.Name = "ShowDetailsBarButtonItem";
            toolTipTitleItem5.Text = "Ver Tablero Solicitudes";
            toolTipItem3.Text = "Permite visualizar el Tablero Solicitudes";
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.ShowDetailsBarButtonItem.SuperTip = superToolTip3;
            this.ShowDetailsBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowDetailsBarButtonItem_ItemClick);
            // 
            // ShowMetadataBarButtonItem
            // 
            this.ShowMetadataBarButtonItem.Caption = "Avance de Descargas";
            this.ShowMetadataBarButtonItem.Id = 12;
            this.ShowMetadataBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("ShowMetadataBarButtonItem.ImageOptions.Image")));
            this.ShowMetadataBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("ShowMetadataBarButtonItem.ImageOptions.LargeImage")));
            this.ShowMetadataBarButtonItem.Name = "ShowMetadataBarButtonItem";
            toolTipTitleItem7.Text = "Ver Avance de Descargas";
            toolTipItem4.Text = "Permite visualizar un formulario. Indica las descargas por metadatos";
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.ShowMetadataBarButtonItem.SuperTip = superToolTip4;
            this.ShowMetadataBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowMetadataBarButtonItem_ItemClick);
            // 
            // ConfigbarButtonItem
            // 
            this.ConfigbarButtonItem.Caption = "Configuracion de Servicio";
            this.ConfigbarButtonItem.Id = 13;
            this.ConfigbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("ConfigbarButtonItem.ImageOptions.Image")));
            this.ConfigbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("ConfigbarButtonItem.ImageOptions.LargeImage")));
            this.ConfigbarButtonItem.Name = "ConfigbarButtonItem";
            toolTipTitleItem9.Text = "Configuracion Servicio";
            toolTipItem5.Text = "Permite visualizar y modificar las configuraciones establecidas para el Servicio de AuditaNet";
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.ConfigbarButtonItem.SuperTip = superToolTip5;
            this.ConfigbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ConfigbarButtonItem_ItemClick);
            // 
            // barButtonItemService
            // 
            this.barButtonItemService.Caption = "barButtonItemAuditaNetService";
            this.barButtonItemService.Id = 14;
            this.barButtonItemService.ImageOptions.ImageIndex = 6;
            this.barButtonItemService.Name = "barButtonItemService";
            // 
            // xANC710010
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(800, 550);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC710010.IconOptions.Icon")));
            this.Name = "xANC710010";
            this.Text = "Solicitudes de descargas";
            this.Load += new System.EventHandler(this.xANC710010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.HistoricalGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HistoricalGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteHRepositoryItemImageComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ModoEnvioHRepositoryItemImageComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusHRepositoryItemImageComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudesGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusRepositoryItemImageComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteRepositoryItemImageComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ModoEnvioRepositoryItemImageComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AvanceRepositoryItemProgressBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabbedControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraGrid.GridControl HistoricalGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView HistoricalGridView;
        private DevExpress.XtraGrid.GridControl SolicitudesGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView SolicitudesGridView;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedControlGroup1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraBars.BarButtonItem ShowDetailsBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem NewRequestBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem UpdateProgressBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowMetadataBarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IdInternoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaInicialGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFinalGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoSolicitudGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ModoEnvioGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ProgresoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox TipoComprobanteRepositoryItemImageComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox ModoEnvioRepositoryItemImageComboBox;
        private DevExpress.XtraGrid.Columns.GridColumn IdHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IdInternoHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaInicialHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFinalHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoSolicitudHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ModoEnvioHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MensajeGridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox EstatusRepositoryItemImageComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox TipoComprobanteHRepositoryItemImageComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox ModoEnvioHRepositoryItemImageComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox EstatusHRepositoryItemImageComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemProgressBar AvanceRepositoryItemProgressBar;
        private DevExpress.XtraGrid.Columns.GridColumn ProjectIdGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ProjectNameGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ProjectNameHGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ProjectIdHGridColumn;
        private DevExpress.XtraBars.BarButtonItem ConfigbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItemService;
    }
}
