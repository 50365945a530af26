namespace AuditaNET.Forms.Paper
{
    partial class xANP100018
    {
        private System.ComponentModel.IContainer components;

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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100018));
            this.PreviewGridControl = new DevExpress.XtraGrid.GridControl();
            this.PreviewGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ContactobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ProveedoresbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ImportarbarButton = new DevExpress.XtraBars.BarButtonItem();
            this.IniciarBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ConfiguracionesBarButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ReportesBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CargarB2BBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.FileTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.ribbonPageCategory1 = new DevExpress.XtraBars.Ribbon.RibbonPageCategory();
            this.barButtonItemVer_Prov = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PreviewGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PreviewGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FileTextEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ImportarbarButton,
            this.ConfiguracionesBarButtonItem1,
            this.ReportesBarButtonItem,
            this.CargarB2BBarButtonItem,
            this.IniciarBarButtonItem,
            this.ProveedoresbarButtonItem,
            this.ContactobarButtonItem,
            this.barButtonItemVer_Prov});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 30;
            this.RibbonControl.PageCategories.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageCategory[] {
            this.ribbonPageCategory1});
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(1306, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Controls.Add(this.PreviewGridControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(1306, 507);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "Documents Search.png");
            // 
            // PreviewGridControl
            // 
            this.PreviewGridControl.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.PreviewGridControl.Location = new System.Drawing.Point(0, 40);
            this.PreviewGridControl.MainView = this.PreviewGridView;
            this.PreviewGridControl.MenuManager = this.RibbonControl;
            this.PreviewGridControl.Name = "PreviewGridControl";
            this.PreviewGridControl.Size = new System.Drawing.Size(1306, 467);
            this.PreviewGridControl.TabIndex = 0;
            this.PreviewGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.PreviewGridView});
            // 
            // PreviewGridView
            // 
            this.PreviewGridView.GridControl = this.PreviewGridControl;
            this.PreviewGridView.Name = "PreviewGridView";
            this.PreviewGridView.OptionsBehavior.Editable = false;
            this.PreviewGridView.OptionsBehavior.ReadOnly = true;
            this.PreviewGridView.OptionsView.ColumnAutoWidth = false;
            this.PreviewGridView.OptionsView.ShowFooter = true;
            this.PreviewGridView.OptionsView.ShowGroupPanel = false;
            this.PreviewGridView.OptionsView.ShowViewCaption = true;
            this.PreviewGridView.ViewCaption = "...";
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
            this.ribbonPageGroup1.ItemLinks.Add(this.ContactobarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.ProveedoresbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.ImportarbarButton);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItemVer_Prov);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // ContactobarButtonItem
            // 
            this.ContactobarButtonItem.Caption = "Cargar Contactos";
            this.ContactobarButtonItem.Id = 28;
            this.ContactobarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.ContactobarButtonItem.Name = "ContactobarButtonItem";
            this.ContactobarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ContactobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ContactobarButtonItem_ItemClick);
            // 
            // ProveedoresbarButtonItem
            // 
            this.ProveedoresbarButtonItem.Caption = "Cargar Proveedores";
            this.ProveedoresbarButtonItem.Id = 27;
            this.ProveedoresbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.ProveedoresbarButtonItem.Name = "ProveedoresbarButtonItem";
            this.ProveedoresbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ProveedoresbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ProveedoresbarButtonItem_ItemClick);
            // 
            // ImportarbarButton
            // 
            this.ImportarbarButton.Caption = "Importar";
            this.ImportarbarButton.Id = 14;
            this.ImportarbarButton.ImageOptions.LargeImageIndex = 4;
            this.ImportarbarButton.Name = "ImportarbarButton";
            this.ImportarbarButton.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ImportarbarButton_ItemClick);
            // 
            // IniciarBarButtonItem
            // 
            this.IniciarBarButtonItem.Caption = "Iniciar";
            this.IniciarBarButtonItem.Id = 26;
            this.IniciarBarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.IniciarBarButtonItem.Name = "IniciarBarButtonItem";
            this.IniciarBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.IniciarBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            // 
            // ConfiguracionesBarButtonItem1
            // 
            this.ConfiguracionesBarButtonItem1.Caption = "Configuración";
            this.ConfiguracionesBarButtonItem1.Id = 22;
            this.ConfiguracionesBarButtonItem1.ImageOptions.LargeImageIndex = 2;
            this.ConfiguracionesBarButtonItem1.Name = "ConfiguracionesBarButtonItem1";
            this.ConfiguracionesBarButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // 
            // ReportesBarButtonItem
            // 
            this.ReportesBarButtonItem.Caption = "Reportes";
            this.ReportesBarButtonItem.Id = 23;
            this.ReportesBarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.ReportesBarButtonItem.Name = "ReportesBarButtonItem";
            this.ReportesBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // 
            // CargarB2BBarButtonItem
            // 
            this.CargarB2BBarButtonItem.Caption = "Cargar";
            this.CargarB2BBarButtonItem.Id = 24;
            this.CargarB2BBarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.CargarB2BBarButtonItem.Name = "CargarB2BBarButtonItem";
            this.CargarB2BBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Document 2 Search.png");
            this.LargeImageCollection.Images.SetKeyName(1, "Documents Configuration.png");
            this.LargeImageCollection.Images.SetKeyName(2, "Configuration_Wizard.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Reports-icon.png");
            this.LargeImageCollection.Images.SetKeyName(4, "Save-icon.png");
            this.LargeImageCollection.Images.SetKeyName(5, "iniciar.png");
            this.LargeImageCollection.Images.SetKeyName(6, "forcetesting_32x32.png");
            // 
            // panelControl1
            // 
            this.panelControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelControl1.Controls.Add(this.FileTextEdit);
            this.panelControl1.Controls.Add(this.labelControl3);
            this.panelControl1.Location = new System.Drawing.Point(4, 2);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(1299, 32);
            this.panelControl1.TabIndex = 1;
            // 
            // FileTextEdit
            // 
            this.FileTextEdit.Location = new System.Drawing.Point(96, 5);
            this.FileTextEdit.MenuManager = this.RibbonControl;
            this.FileTextEdit.Name = "FileTextEdit";
            this.FileTextEdit.Size = new System.Drawing.Size(897, 20);
            this.FileTextEdit.TabIndex = 13;
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(8, 8);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(82, 13);
            this.labelControl3.TabIndex = 4;
            this.labelControl3.Text = "Archivo cargado:";
            // 
            // ribbonPageCategory1
            // 
            this.ribbonPageCategory1.Name = "ribbonPageCategory1";
            this.ribbonPageCategory1.Text = "ribbonPageCategory1";
            // 
            // barButtonItemVer_Prov
            // 
            this.barButtonItemVer_Prov.Caption = "Verificar Proveedores";
            this.barButtonItemVer_Prov.Id = 29;
            this.barButtonItemVer_Prov.ImageOptions.LargeImageIndex = 6;
            this.barButtonItemVer_Prov.Name = "barButtonItemVer_Prov";
            this.barButtonItemVer_Prov.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.barButtonItemVer_Prov.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemVer_Prov_ItemClick);
            // 
            // xANP100018
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1306, 668);
            this.Name = "xANP100018";
            this.Text = "Importar Archivos Cliente Ejemplo";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.xANP100018_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PreviewGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PreviewGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FileTextEdit.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraGrid.GridControl PreviewGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView PreviewGridView;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem ImportarbarButton;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraBars.BarButtonItem ConfiguracionesBarButtonItem1;
        private DevExpress.XtraBars.BarButtonItem ReportesBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CargarB2BBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageCategory ribbonPageCategory1;
        private DevExpress.XtraEditors.TextEdit FileTextEdit;
        private DevExpress.XtraBars.BarButtonItem IniciarBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ProveedoresbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ContactobarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraBars.BarButtonItem barButtonItemVer_Prov;
    }
}
