namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC800010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC800010));
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.IniciarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.SolicitudGridControl = new DevExpress.XtraGrid.GridControl();
            this.SolicitudGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaInicialGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFinalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoDeSolicitud = new DevExpress.XtraGrid.Columns.GridColumn();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.UUIDGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.IniciarbarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(824, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(824, 240);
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
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.IniciarbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Herramientas";
            // 
            // IniciarbarButtonItem
            // 
            this.IniciarbarButtonItem.Caption = "Enviar solicitud";
            this.IniciarbarButtonItem.Id = 10;
            this.IniciarbarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("barButtonItem1.ImageOptions.Image")));
            this.IniciarbarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("barButtonItem1.ImageOptions.LargeImage")));
            this.IniciarbarButtonItem.Name = "IniciarbarButtonItem";
            this.IniciarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.IniciarbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.SolicitudGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(824, 240);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(824, 240);
            this.Root.TextVisible = false;
            // 
            // SolicitudGridControl
            // 
            gridLevelNode1.RelationName = "Level1";
            this.SolicitudGridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.SolicitudGridControl.Location = new System.Drawing.Point(12, 12);
            this.SolicitudGridControl.MainView = this.SolicitudGridView;
            this.SolicitudGridControl.Name = "SolicitudGridControl";
            this.SolicitudGridControl.Size = new System.Drawing.Size(800, 216);
            this.SolicitudGridControl.TabIndex = 15;
            this.SolicitudGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.SolicitudGridView});
            // 
            // SolicitudGridView
            // 
            this.SolicitudGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.UUIDGridColumn,
            this.FechaGridColumn,
            this.IdSolicitudGridColumn,
            this.FechaInicialGridColumn,
            this.FechaFinalGridColumn,
            this.RFCEmisorGridColumn,
            this.RFCReceptorGridColumn,
            this.EstatusGridColumn,
            this.DescEstatusGridColumn,
            this.TipoDeSolicitud});
            this.SolicitudGridView.GridControl = this.SolicitudGridControl;
            this.SolicitudGridView.Name = "SolicitudGridView";
            this.SolicitudGridView.OptionsView.ShowViewCaption = true;
            this.SolicitudGridView.ViewCaption = "Solicitudes de Descarga Enviadas";
            // 
            // FechaGridColumn
            // 
            this.FechaGridColumn.Caption = "Fecha Solicitud";
            this.FechaGridColumn.FieldName = "FechaSolicitud";
            this.FechaGridColumn.Name = "FechaGridColumn";
            this.FechaGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaGridColumn.Visible = true;
            this.FechaGridColumn.VisibleIndex = 1;
            // 
            // IdSolicitudGridColumn
            // 
            this.IdSolicitudGridColumn.Caption = "Id Solicitud";
            this.IdSolicitudGridColumn.FieldName = "IdSolicitud";
            this.IdSolicitudGridColumn.Name = "IdSolicitudGridColumn";
            this.IdSolicitudGridColumn.OptionsColumn.AllowEdit = false;
            this.IdSolicitudGridColumn.OptionsColumn.ReadOnly = true;
            this.IdSolicitudGridColumn.Visible = true;
            this.IdSolicitudGridColumn.VisibleIndex = 3;
            // 
            // FechaInicialGridColumn
            // 
            this.FechaInicialGridColumn.Caption = "Fecha Inicial";
            this.FechaInicialGridColumn.FieldName = "FechaInicial";
            this.FechaInicialGridColumn.Name = "FechaInicialGridColumn";
            this.FechaInicialGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaInicialGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaInicialGridColumn.Visible = true;
            this.FechaInicialGridColumn.VisibleIndex = 4;
            // 
            // FechaFinalGridColumn
            // 
            this.FechaFinalGridColumn.Caption = "Fecha Final";
            this.FechaFinalGridColumn.FieldName = "FechaFinal";
            this.FechaFinalGridColumn.Name = "FechaFinalGridColumn";
            this.FechaFinalGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaFinalGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaFinalGridColumn.Visible = true;
            this.FechaFinalGridColumn.VisibleIndex = 5;
            // 
            // RFCEmisorGridColumn
            // 
            this.RFCEmisorGridColumn.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            this.RFCEmisorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn.Visible = true;
            this.RFCEmisorGridColumn.VisibleIndex = 6;
            // 
            // RFCReceptorGridColumn
            // 
            this.RFCReceptorGridColumn.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            this.RFCReceptorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn.Visible = true;
            this.RFCReceptorGridColumn.VisibleIndex = 7;
            // 
            // EstatusGridColumn
            // 
            this.EstatusGridColumn.Caption = "Valor Estatus ";
            this.EstatusGridColumn.FieldName = "EstatusAuditaNET";
            this.EstatusGridColumn.Name = "EstatusGridColumn";
            this.EstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.EstatusGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // DescEstatusGridColumn
            // 
            this.DescEstatusGridColumn.Caption = "Estatus";
            this.DescEstatusGridColumn.FieldName = "DescEstatusAuditaNET";
            this.DescEstatusGridColumn.Name = "DescEstatusGridColumn";
            this.DescEstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.DescEstatusGridColumn.OptionsColumn.ReadOnly = true;
            this.DescEstatusGridColumn.Visible = true;
            this.DescEstatusGridColumn.VisibleIndex = 8;
            // 
            // TipoDeSolicitud
            // 
            this.TipoDeSolicitud.Caption = "TipodeSolicitud";
            this.TipoDeSolicitud.FieldName = "TipoSolicitud";
            this.TipoDeSolicitud.Name = "TipoDeSolicitud";
            this.TipoDeSolicitud.Visible = true;
            this.TipoDeSolicitud.VisibleIndex = 2;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.SolicitudGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(804, 220);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // UUIDGridColumn
            // 
            this.UUIDGridColumn.Caption = "UUID";
            this.UUIDGridColumn.FieldName = "UUID";
            this.UUIDGridColumn.Name = "UUIDGridColumn";
            this.UUIDGridColumn.Visible = true;
            this.UUIDGridColumn.VisibleIndex = 0;
            // 
            // xANC800010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(824, 401);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC800010.IconOptions.Icon")));
            this.Name = "xANC800010";
            this.Text = "xANC800010";
            this.Load += new System.EventHandler(this.xANC800010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem IniciarbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraGrid.GridControl SolicitudGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView SolicitudGridView;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IdSolicitudGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaInicialGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFinalGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCReceptorGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescEstatusGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoDeSolicitud;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
    }
}
