partial class ReportsForm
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
        this.components = new System.ComponentModel.Container();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportsForm));
        this.clsConsolidatedPayments = new DevExpress.XtraGrid.GridControl();
        this.clsConsolidatedPaymentsView = new DevExpress.XtraGrid.Views.Grid.GridView();
        this.baseRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
        this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
        this.refreshButton = new DevExpress.XtraBars.BarButtonItem();
        this.sendMailButton = new DevExpress.XtraBars.BarButtonItem();
        this.excelButton = new DevExpress.XtraBars.BarButtonItem();
        this.ribbonImageCollection = new DevExpress.Utils.ImageCollection(this.components);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.clsConsolidatedPayments)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.clsConsolidatedPaymentsView)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ribbonImageCollection)).BeginInit();
        this.SuspendLayout();
        // 
        // RibbonControl
        // 
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
        this.refreshButton,
        this.sendMailButton,
        this.excelButton});
        this.RibbonControl.LargeImages = this.ribbonImageCollection;
        this.RibbonControl.MaxItemId = 12;
        this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
        this.baseRibbonPage});
        this.RibbonControl.Size = new System.Drawing.Size(790, 130);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        // 
        // ClientPanel
        // 
        this.ClientPanel.Controls.Add(this.clsConsolidatedPayments);
        this.ClientPanel.Location = new System.Drawing.Point(0, 130);
        this.ClientPanel.Size = new System.Drawing.Size(790, 438);
        // 
        // GeneralSmallImageCollection
        // 
        this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, "refresh-16.ico");
        this.GeneralSmallImageCollection.Images.SetKeyName(1, "Correo-16.ico");
        this.GeneralSmallImageCollection.Images.SetKeyName(2, "copy-16.ico");
        this.GeneralSmallImageCollection.Images.SetKeyName(3, "Editar-16.ico");
        this.GeneralSmallImageCollection.Images.SetKeyName(4, "Eliminar-16.ico");
        // 
        // clsConsolidatedPayments
        // 
        this.clsConsolidatedPayments.Dock = System.Windows.Forms.DockStyle.Fill;
        this.clsConsolidatedPayments.Location = new System.Drawing.Point(0, 0);
        this.clsConsolidatedPayments.MainView = this.clsConsolidatedPaymentsView;
        this.clsConsolidatedPayments.MenuManager = this.RibbonControl;
        this.clsConsolidatedPayments.Name = "clsConsolidatedPayments";
        this.clsConsolidatedPayments.Size = new System.Drawing.Size(790, 438);
        this.clsConsolidatedPayments.TabIndex = 0;
        this.clsConsolidatedPayments.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
        this.clsConsolidatedPaymentsView});
        // 
        // clsConsolidatedPaymentsView
        // 
        this.clsConsolidatedPaymentsView.GridControl = this.clsConsolidatedPayments;
        this.clsConsolidatedPaymentsView.Name = "clsConsolidatedPaymentsView";
        this.clsConsolidatedPaymentsView.OptionsBehavior.Editable = false;
        // 
        // baseRibbonPage
        // 
        this.baseRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
        this.ribbonPageGroup1});
        this.baseRibbonPage.Name = "baseRibbonPage";
        this.baseRibbonPage.Text = "Principal";
        // 
        // ribbonPageGroup1
        // 
        this.ribbonPageGroup1.ItemLinks.Add(this.refreshButton);
        this.ribbonPageGroup1.ItemLinks.Add(this.sendMailButton);
        this.ribbonPageGroup1.ItemLinks.Add(this.excelButton);
        this.ribbonPageGroup1.Name = "ribbonPageGroup1";
        this.ribbonPageGroup1.Text = "... Configuraciones";
        // 
        // refreshButton
        // 
        this.refreshButton.Caption = "Actualizar";
        this.refreshButton.Id = 9;
        this.refreshButton.ImageOptions.LargeImageIndex = 0;
        this.refreshButton.Name = "refreshButton";
        this.refreshButton.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.refreshButton.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.refreshButton_ItemClick);
        // 
        // sendMailButton
        // 
        this.sendMailButton.Caption = "Correo";
        this.sendMailButton.Id = 10;
        this.sendMailButton.ImageOptions.LargeImageIndex = 1;
        this.sendMailButton.Name = "sendMailButton";
        this.sendMailButton.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.sendMailButton.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.sendMailButton_ItemClick);
        // 
        // excelButton
        // 
        this.excelButton.Caption = "Excel";
        this.excelButton.Id = 11;
        this.excelButton.ImageOptions.LargeImageIndex = 2;
        this.excelButton.Name = "excelButton";
        this.excelButton.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.excelButton.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.excelButton_ItemClick);
        // 
        // ribbonImageCollection
        // 
        this.ribbonImageCollection.ImageSize = new System.Drawing.Size(32, 32);
        this.ribbonImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("ribbonImageCollection.ImageStream")));
        this.ribbonImageCollection.Images.SetKeyName(0, "refresh-32.ico");
        this.ribbonImageCollection.Images.SetKeyName(1, "device_mail_32x32.png");
        this.ribbonImageCollection.InsertImage(global::ImageResources.GetBitmapSeven(), "excel-32", typeof(global::ImageResources), 2);
        this.ribbonImageCollection.Images.SetKeyName(2, "excel-32");
        // 
        // ReportsForm
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(790, 599);
        this.Name = "ReportsForm";
        this.Text = "Reporte Concentrado De Facturas";
        this.Load += new System.EventHandler(this.ReportsForm_Load);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.clsConsolidatedPayments)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.clsConsolidatedPaymentsView)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ribbonImageCollection)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();

    }

    #endregion

    private DevExpress.XtraGrid.GridControl clsConsolidatedPayments;
    private DevExpress.XtraGrid.Views.Grid.GridView clsConsolidatedPaymentsView;
    private DevExpress.XtraBars.BarButtonItem refreshButton;
    private DevExpress.XtraBars.Ribbon.RibbonPage baseRibbonPage;
    private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
    private DevExpress.Utils.ImageCollection ribbonImageCollection;
    private DevExpress.XtraBars.BarButtonItem sendMailButton;
    private DevExpress.XtraBars.BarButtonItem excelButton;
}
