namespace AuditaNET.Forms.Utilerias
{
    partial class xANR100010FC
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR100010FC));
            this.ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ToolsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.DownloadbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.NUM_DOCgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SERIESATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FOLIOSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FECHAFACTURACIONSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FECHATIMBRADOSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEMISORSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RAZONSOCIALRECEPTORSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TIPOCOMPROBANTESATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ORIGENSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TOTALSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SUBTOTALSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEMISORgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RAZONSOCIALEMISORSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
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
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.DownloadbarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ToolsribbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(780, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.gridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(780, 414);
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
            this.ToolsribbonPageGroup.ItemLinks.Add(this.DownloadbarButtonItem);
            this.ToolsribbonPageGroup.Name = "ToolsribbonPageGroup";
            this.ToolsribbonPageGroup.Text = "Herramientas";
            // 
            // DownloadbarButtonItem
            // 
            this.DownloadbarButtonItem.Caption = "Descargar XML";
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
            this.gridControl1.Size = new System.Drawing.Size(780, 414);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.NUM_DOCgridColumn,
            this.SERIESATgridColumn,
            this.FOLIOSATgridColumn,
            this.FECHAFACTURACIONSATgridColumn,
            this.FECHATIMBRADOSATgridColumn,
            this.RFCEMISORgridColumn,
            this.RAZONSOCIALEMISORSATgridColumn,
            this.RFCEMISORSATgridColumn,
            this.RAZONSOCIALRECEPTORSATgridColumn,
            this.UUIDSATgridColumn,
            this.TIPOCOMPROBANTESATgridColumn,
            this.ORIGENSATgridColumn,
            this.TOTALSATgridColumn,
            this.SUBTOTALSATgridColumn});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.Name = "gridView1";
            // 
            // NUM_DOCgridColumn
            // 
            this.NUM_DOCgridColumn.Caption = "Id";
            this.NUM_DOCgridColumn.FieldName = "Num_doc";
            this.NUM_DOCgridColumn.Name = "NUM_DOCgridColumn";
            this.NUM_DOCgridColumn.OptionsColumn.ReadOnly = true;
            this.NUM_DOCgridColumn.Visible = true;
            this.NUM_DOCgridColumn.VisibleIndex = 0;
            // 
            // SERIESATgridColumn
            // 
            this.SERIESATgridColumn.Caption = "Serie";
            this.SERIESATgridColumn.FieldName = "SerieSAT";
            this.SERIESATgridColumn.Name = "SERIESATgridColumn";
            this.SERIESATgridColumn.Visible = true;
            this.SERIESATgridColumn.VisibleIndex = 1;
            // 
            // FOLIOSATgridColumn
            // 
            this.FOLIOSATgridColumn.Caption = "FOLIOSAT";
            this.FOLIOSATgridColumn.FieldName = "FolioSAT";
            this.FOLIOSATgridColumn.Name = "FOLIOSATgridColumn";
            this.FOLIOSATgridColumn.Visible = true;
            this.FOLIOSATgridColumn.VisibleIndex = 2;
            // 
            // FECHAFACTURACIONSATgridColumn
            // 
            this.FECHAFACTURACIONSATgridColumn.Caption = "Fecha Emisión";
            this.FECHAFACTURACIONSATgridColumn.FieldName = "FechaFacturacionSAT";
            this.FECHAFACTURACIONSATgridColumn.Name = "FECHAFACTURACIONSATgridColumn";
            this.FECHAFACTURACIONSATgridColumn.Visible = true;
            this.FECHAFACTURACIONSATgridColumn.VisibleIndex = 3;
            // 
            // FECHATIMBRADOSATgridColumn
            // 
            this.FECHATIMBRADOSATgridColumn.Caption = "FECHATIMBRADOSAT";
            this.FECHATIMBRADOSATgridColumn.FieldName = "FechaTimbradoSAT";
            this.FECHATIMBRADOSATgridColumn.Name = "FECHATIMBRADOSATgridColumn";
            this.FECHATIMBRADOSATgridColumn.Visible = true;
            this.FECHATIMBRADOSATgridColumn.VisibleIndex = 4;
            // 
            // RFCEMISORSATgridColumn
            // 
            this.RFCEMISORSATgridColumn.Caption = "RFCEMISORSAT";
            this.RFCEMISORSATgridColumn.FieldName = "RFCReceptorSAT";
            this.RFCEMISORSATgridColumn.Name = "RFCEMISORSATgridColumn";
            this.RFCEMISORSATgridColumn.Visible = true;
            this.RFCEMISORSATgridColumn.VisibleIndex = 6;
            // 
            // RAZONSOCIALRECEPTORSATgridColumn
            // 
            this.RAZONSOCIALRECEPTORSATgridColumn.Caption = "RAZONSOCIALRECEPTORSATgridColumn";
            this.RAZONSOCIALRECEPTORSATgridColumn.FieldName = "RazonSocialReceptorSAT";
            this.RAZONSOCIALRECEPTORSATgridColumn.Name = "RAZONSOCIALRECEPTORSATgridColumn";
            this.RAZONSOCIALRECEPTORSATgridColumn.Visible = true;
            this.RAZONSOCIALRECEPTORSATgridColumn.VisibleIndex = 5;
            // 
            // UUIDSATgridColumn
            // 
            this.UUIDSATgridColumn.Caption = "UUIDSAT";
            this.UUIDSATgridColumn.FieldName = "UUIDSAT";
            this.UUIDSATgridColumn.Name = "UUIDSATgridColumn";
            this.UUIDSATgridColumn.Visible = true;
            this.UUIDSATgridColumn.VisibleIndex = 7;
            // 
            // TIPOCOMPROBANTESATgridColumn
            // 
            this.TIPOCOMPROBANTESATgridColumn.Caption = "TIPOCOMPROBANTESATgridColumn";
            this.TIPOCOMPROBANTESATgridColumn.FieldName = "TipoComprobanteSAT";
            this.TIPOCOMPROBANTESATgridColumn.Name = "TIPOCOMPROBANTESATgridColumn";
            this.TIPOCOMPROBANTESATgridColumn.Visible = true;
            this.TIPOCOMPROBANTESATgridColumn.VisibleIndex = 8;
            // 
            // ORIGENSATgridColumn
            // 
            this.ORIGENSATgridColumn.Caption = "ORIGENSAT";
            this.ORIGENSATgridColumn.FieldName = "OrigenSAT";
            this.ORIGENSATgridColumn.Name = "ORIGENSATgridColumn";
            this.ORIGENSATgridColumn.Visible = true;
            this.ORIGENSATgridColumn.VisibleIndex = 9;
            // 
            // TOTALSATgridColumn
            // 
            this.TOTALSATgridColumn.Caption = "TOTALSAT";
            this.TOTALSATgridColumn.FieldName = "TotalSAT";
            this.TOTALSATgridColumn.Name = "TOTALSATgridColumn";
            this.TOTALSATgridColumn.Visible = true;
            this.TOTALSATgridColumn.VisibleIndex = 10;
            // 
            // SUBTOTALSATgridColumn
            // 
            this.SUBTOTALSATgridColumn.Caption = "SUBTOTALSAT";
            this.SUBTOTALSATgridColumn.FieldName = "SubtotalSAT";
            this.SUBTOTALSATgridColumn.Name = "SUBTOTALSATgridColumn";
            this.SUBTOTALSATgridColumn.Visible = true;
            this.SUBTOTALSATgridColumn.VisibleIndex = 11;
            // 
            // RFCEMISORgridColumn
            // 
            this.RFCEMISORgridColumn.Caption = "RFCEMISORSAT";
            this.RFCEMISORgridColumn.FieldName = "RFCEmisorSAT";
            this.RFCEMISORgridColumn.Name = "RFCEMISORgridColumn";
            this.RFCEMISORgridColumn.Visible = true;
            this.RFCEMISORgridColumn.VisibleIndex = 12;
            // 
            // RAZONSOCIALEMISORSATgridColumn
            // 
            this.RAZONSOCIALEMISORSATgridColumn.Caption = "RAZONSOCIALEMISORSAT";
            this.RAZONSOCIALEMISORSATgridColumn.FieldName = "RazonSocialEmisorSAT";
            this.RAZONSOCIALEMISORSATgridColumn.Name = "RAZONSOCIALEMISORSATgridColumn";
            this.RAZONSOCIALEMISORSATgridColumn.Visible = true;
            this.RAZONSOCIALEMISORSATgridColumn.VisibleIndex = 13;
            // 
            // xANR100010FC
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANR100010FC.IconOptions.Icon")));
            this.Name = "xANR100010FC";
            this.Text = "xANR100010FC";
            this.Load += new System.EventHandler(this.xANR100010FC_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem DownloadbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ToolsribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ToolsribbonPageGroup;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn NUM_DOCgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SERIESATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FOLIOSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FECHAFACTURACIONSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FECHATIMBRADOSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEMISORSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RAZONSOCIALRECEPTORSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TIPOCOMPROBANTESATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ORIGENSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TOTALSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SUBTOTALSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEMISORgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RAZONSOCIALEMISORSATgridColumn;
    }
}
