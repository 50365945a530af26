namespace AuditaNET.Forms
{
    partial class xANC170010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC170010));
            this.ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.NavigatePageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ProcessPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.getVoucherbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SATwebBrowser = new System.Windows.Forms.WebBrowser();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.getVoucherbarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ToolsribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(780, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.SATwebBrowser);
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
            this.NavigatePageGroup,
            this.ProcessPageGroup});
            this.ToolsribbonPage.Name = "ToolsribbonPage";
            this.ToolsribbonPage.Text = "A. Operación";
            // 
            // NavigatePageGroup
            // 
            this.NavigatePageGroup.Name = "NavigatePageGroup";
            this.NavigatePageGroup.Text = "A. Navegación";
            // 
            // ProcessPageGroup
            // 
            this.ProcessPageGroup.ItemLinks.Add(this.getVoucherbarButtonItem);
            this.ProcessPageGroup.Name = "ProcessPageGroup";
            this.ProcessPageGroup.Text = "B. Procesos";
            // 
            // getVoucherbarButtonItem
            // 
            this.getVoucherbarButtonItem.Caption = "A. Obtener Comprobantes";
            this.getVoucherbarButtonItem.Id = 9;
            this.getVoucherbarButtonItem.Name = "getVoucherbarButtonItem";
            this.getVoucherbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.getVoucherbarButtonItem_ItemClick);
            // 
            // SATwebBrowser
            // 
            this.SATwebBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SATwebBrowser.Location = new System.Drawing.Point(0, 0);
            this.SATwebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.SATwebBrowser.Name = "SATwebBrowser";
            this.SATwebBrowser.Size = new System.Drawing.Size(780, 417);
            this.SATwebBrowser.TabIndex = 0;
            // 
            // xANC170010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.Name = "xANC170010";
            this.Text = "xANC170010";
            this.Load += new System.EventHandler(this.xANC170010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ToolsribbonPage;
        private DevExpress.XtraBars.BarButtonItem getVoucherbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup NavigatePageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ProcessPageGroup;
        private System.Windows.Forms.WebBrowser SATwebBrowser;
    }
}
