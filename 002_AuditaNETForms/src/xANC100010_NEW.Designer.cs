namespace AuditaNET.Forms
{
    partial class xANC100010_NEW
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

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC100010_NEW));
            this.SplashScreenManager2 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.OperacioribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.NavegacionPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.VolverbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.HomebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ActualizrButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ProcesosPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.DescargarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SATwebBrowser = new System.Windows.Forms.WebBrowser();
            this.LargeImage = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).BeginInit();
            this.SuspendLayout();

            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.VolverbarButtonItem,
            this.DescargarbarButtonItem,
            this.HomebarButtonItem,
            this.ActualizrButtonItem});
            this.RibbonControl.LargeImages = this.LargeImage;
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OperacioribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(780, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;

            this.ClientPanel.Controls.Add(this.SATwebBrowser);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(780, 417);

            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "Save-icon.png");

            this.OperacioribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.NavegacionPageGroup,
            this.ProcesosPageGroup});
            this.OperacioribbonPage.Name = "OperacioribbonPage";
            this.OperacioribbonPage.Text = "A. Operación";
            this.OperacioribbonPage.Visible = false;

            this.NavegacionPageGroup.ItemLinks.Add(this.VolverbarButtonItem);
            this.NavegacionPageGroup.ItemLinks.Add(this.HomebarButtonItem);
            this.NavegacionPageGroup.ItemLinks.Add(this.ActualizrButtonItem);
            this.NavegacionPageGroup.Name = "NavegacionPageGroup";
            this.NavegacionPageGroup.Text = "Navegación";

            this.VolverbarButtonItem.Caption = "Volver";
            this.VolverbarButtonItem.Id = 9;
            this.VolverbarButtonItem.LargeImageIndex = 0;
            this.VolverbarButtonItem.Name = "VolverbarButtonItem";
            this.VolverbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VolverbarButtonItem_ItemClick);

            this.HomebarButtonItem.Caption = "Inicio";
            this.HomebarButtonItem.Id = 11;
            this.HomebarButtonItem.LargeImageIndex = 2;
            this.HomebarButtonItem.Name = "HomebarButtonItem";
            this.HomebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.HomebarButtonItem_ItemClick);

            this.ActualizrButtonItem.Caption = "Actualizar";
            this.ActualizrButtonItem.Id = 12;
            this.ActualizrButtonItem.LargeImageIndex = 4;
            this.ActualizrButtonItem.Name = "ActualizrButtonItem";
            this.ActualizrButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ActualizrButtonItem_ItemClick);

            this.ProcesosPageGroup.ItemLinks.Add(this.DescargarbarButtonItem);
            this.ProcesosPageGroup.Name = "ProcesosPageGroup";
            this.ProcesosPageGroup.Text = "Procesos";

            this.DescargarbarButtonItem.Caption = "Descargar";
            this.DescargarbarButtonItem.Id = 10;
            this.DescargarbarButtonItem.LargeImageIndex = 3;
            this.DescargarbarButtonItem.Name = "DescargarbarButtonItem";
            this.DescargarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DescargarbarButtonItem_ItemClickV2);

            this.SATwebBrowser.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SATwebBrowser.Location = new System.Drawing.Point(0, 0);
            this.SATwebBrowser.MinimumSize = new System.Drawing.Size(20, 20);
            this.SATwebBrowser.Name = "SATwebBrowser";
            this.SATwebBrowser.Size = new System.Drawing.Size(780, 417);
            this.SATwebBrowser.TabIndex = 0;
            this.SATwebBrowser.DocumentCompleted += new System.Windows.Forms.WebBrowserDocumentCompletedEventHandler(this.SATwebBrowser_DocumentCompleted);

            this.LargeImage.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImage.ImageStream")));
            this.LargeImage.Images.SetKeyName(0, "back.png");
            this.LargeImage.Images.SetKeyName(1, "browser.png");
            this.LargeImage.Images.SetKeyName(2, "home.png");
            this.LargeImage.Images.SetKeyName(3, "Save-icon.png");
            this.LargeImage.Images.SetKeyName(4, "update.png");

            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.Name = "xANC100010_NEW";
            this.Text = "SATBrowser";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.xANC100010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).EndInit();
            this.ResumeLayout(false);
        }

        private DevExpress.XtraBars.BarButtonItem VolverbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DescargarbarButtonItem;
        private DevExpress.Utils.ImageCollection LargeImage;
        private DevExpress.XtraBars.Ribbon.RibbonPage OperacioribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup NavegacionPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ProcesosPageGroup;
        private System.Windows.Forms.WebBrowser SATwebBrowser;
        private DevExpress.XtraBars.BarButtonItem HomebarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ActualizrButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager SplashScreenManager2;
    }
}
