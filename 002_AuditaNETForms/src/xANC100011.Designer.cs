using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms
{
    partial class xANC100011
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC100011));
            this.ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ToolsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SATbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.statusColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.XMLColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RSEColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCRolumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RSRolumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaEmisionColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaTimbradoColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PACColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobanteColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VigenciaColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SATbarButtonItem,
            this.DownloadbarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ToolsribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(780, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.gridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(780, 417);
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
            // ToolsribbonPage
            // 
            this.ToolsribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ToolsribbonPageGroup});
            this.ToolsribbonPage.Name = "ToolsribbonPage";
            this.ToolsribbonPage.Text = "Herramientas";
            // 
            // ToolsribbonPageGroup
            // 
            this.ToolsribbonPageGroup.ItemLinks.Add(this.SATbarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.DownloadbarButtonItem);
            this.ToolsribbonPageGroup.Name = "ToolsribbonPageGroup";
            this.ToolsribbonPageGroup.Text = "Herramientas";
            // 
            // SATbarButtonItem
            // 
            this.SATbarButtonItem.Caption = "A. Acceso SAT";
            this.SATbarButtonItem.Id = 9;
            this.SATbarButtonItem.Name = "SATbarButtonItem";
            this.SATbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SATbarButtonItem_ItemClick);
            // 
            // DownloadbarButtonItem
            // 
            this.DownloadbarButtonItem.Caption = "B. Descargar";
            this.DownloadbarButtonItem.Id = 10;
            this.DownloadbarButtonItem.Name = "DownloadbarButtonItem";
            this.DownloadbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadbarButtonItem_ItemClick);
            // 
            // gridControl1
            // 
            this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControl1.Location = new System.Drawing.Point(0, 0);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.MenuManager = this.RibbonControl;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(780, 417);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.statusColumn,
            this.XMLColumn,
            this.UUIDColumn,
            this.RFCEColumn,
            this.RSEColumn,
            this.RFCRolumn,
            this.RSRolumn,
            this.FechaEmisionColumn,
            this.FechaTimbradoColumn,
            this.PACColumn,
            this.TotalColumn,
            this.TipoComprobanteColumn,
            this.VigenciaColumn});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.Name = "gridView1";
            // 
            // statusColumn
            // 
            this.statusColumn.Caption = "Estatus";
            this.statusColumn.FieldName = "Status";
            this.statusColumn.Name = "statusColumn";
            this.statusColumn.OptionsColumn.AllowEdit = false;
            this.statusColumn.OptionsColumn.ReadOnly = true;
            this.statusColumn.Visible = true;
            this.statusColumn.VisibleIndex = 0;
            // 
            // XMLColumn
            // 
            this.XMLColumn.Caption = "XML";
            this.XMLColumn.FieldName = "XML";
            this.XMLColumn.Name = "XMLColumn";
            // 
            // UUIDColumn
            // 
            this.UUIDColumn.Caption = "UUID";
            this.UUIDColumn.FieldName = "UUID";
            this.UUIDColumn.Name = "UUIDColumn";
            this.UUIDColumn.Visible = true;
            this.UUIDColumn.VisibleIndex = 1;
            // 
            // RFCEColumn
            // 
            this.RFCEColumn.Caption = "RFC Emisor";
            this.RFCEColumn.FieldName = "RFC Emisor";
            this.RFCEColumn.Name = "RFCEColumn";
            this.RFCEColumn.Visible = true;
            this.RFCEColumn.VisibleIndex = 2;
            // 
            // RSEColumn
            // 
            this.RSEColumn.Caption = "Emisor";
            this.RSEColumn.FieldName = "Razón Social Emisor";
            this.RSEColumn.Name = "RSEColumn";
            this.RSEColumn.Visible = true;
            this.RSEColumn.VisibleIndex = 3;
            // 
            // RFCRolumn
            // 
            this.RFCRolumn.Caption = "RFC Receptor";
            this.RFCRolumn.FieldName = "RFC Receptor";
            this.RFCRolumn.Name = "RFCRolumn";
            this.RFCRolumn.Visible = true;
            this.RFCRolumn.VisibleIndex = 4;
            // 
            // RSRolumn
            // 
            this.RSRolumn.Caption = "Receptor";
            this.RSRolumn.FieldName = "Razón Social Receptor";
            this.RSRolumn.Name = "RSRolumn";
            this.RSRolumn.Visible = true;
            this.RSRolumn.VisibleIndex = 5;
            // 
            // FechaEmisionColumn
            // 
            this.FechaEmisionColumn.Caption = "Fecha Emisión";
            this.FechaEmisionColumn.DisplayFormat.FormatString = "d";
            this.FechaEmisionColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaEmisionColumn.FieldName = "Fecha de Emisión";
            this.FechaEmisionColumn.Name = "FechaEmisionColumn";
            this.FechaEmisionColumn.Visible = true;
            this.FechaEmisionColumn.VisibleIndex = 6;
            // 
            // FechaTimbradoColumn
            // 
            this.FechaTimbradoColumn.Caption = "Fecha Timbrado";
            this.FechaTimbradoColumn.DisplayFormat.FormatString = "d";
            this.FechaTimbradoColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaTimbradoColumn.FieldName = "Fecha de Timbrado";
            this.FechaTimbradoColumn.Name = "FechaTimbradoColumn";
            this.FechaTimbradoColumn.Visible = true;
            this.FechaTimbradoColumn.VisibleIndex = 7;
            // 
            // PACColumn
            // 
            this.PACColumn.Caption = "PAC";
            this.PACColumn.FieldName = "PAC";
            this.PACColumn.Name = "PACColumn";
            // 
            // TotalColumn
            // 
            this.TotalColumn.Caption = "Total";
            this.TotalColumn.DisplayFormat.FormatString = "c";
            this.TotalColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalColumn.FieldName = "Total";
            this.TotalColumn.Name = "TotalColumn";
            this.TotalColumn.Visible = true;
            this.TotalColumn.VisibleIndex = 8;
            // 
            // TipoComprobanteColumn
            // 
            this.TipoComprobanteColumn.Caption = "Tipo Comprobante";
            this.TipoComprobanteColumn.FieldName = "Tipo Comprobante";
            this.TipoComprobanteColumn.Name = "TipoComprobanteColumn";
            this.TipoComprobanteColumn.Visible = true;
            this.TipoComprobanteColumn.VisibleIndex = 9;
            // 
            // VigenciaColumn
            // 
            this.VigenciaColumn.Caption = "Vigencia";
            this.VigenciaColumn.FieldName = "Estado";
            this.VigenciaColumn.Name = "VigenciaColumn";
            this.VigenciaColumn.Visible = true;
            this.VigenciaColumn.VisibleIndex = 10;
            // 
            // xANC100011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.Name = "xANC100011";
            this.Text = "xANC100011";
            this.Load += new System.EventHandler(this.xANC100011_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        #region Controls

        private DevExpress.XtraBars.BarButtonItem SATbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadbarButtonItem;
        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ToolsribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ToolsribbonPageGroup;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn statusColumn;
        private DevExpress.XtraGrid.Columns.GridColumn XMLColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RSEColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCRolumn;
        private DevExpress.XtraGrid.Columns.GridColumn RSRolumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaEmisionColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PACColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteColumn;
        private DevExpress.XtraGrid.Columns.GridColumn VigenciaColumn;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
    }
}
