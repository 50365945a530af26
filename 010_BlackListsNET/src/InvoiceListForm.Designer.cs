partial class InvoiceListForm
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
        DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InvoiceListForm));
        this.GRV_Detail_For3rd_Level = new DevExpress.XtraGrid.Views.Grid.GridView();
        this.GRC_Data = new DevExpress.XtraGrid.GridControl();
        this.GRV_Data = new DevExpress.XtraGrid.Views.Grid.GridView();
        this.imageCollection1 = new DevExpress.Utils.ImageCollection(this.components);
        this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
        this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
        this.btn_Download_XML = new DevExpress.XtraBars.BarButtonItem();
        this.btn_XML_Download_All = new DevExpress.XtraBars.BarButtonItem();
        this.btn_View_PDF = new DevExpress.XtraBars.BarButtonItem();
        this.btn_PDF_Download_All = new DevExpress.XtraBars.BarButtonItem();
        this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
        this.btn_Export = new DevExpress.XtraBars.BarButtonItem();
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
        this.ClientPanel.SuspendLayout();
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.GRV_Detail_For3rd_Level)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.GRC_Data)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.GRV_Data)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.imageCollection1)).BeginInit();
        this.SuspendLayout();
        // 
        // RibbonControl
        // 
        this.RibbonControl.ExpandCollapseItem.Id = 0;
        this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
        this.btn_Download_XML,
        this.btn_XML_Download_All,
        this.btn_View_PDF,
        this.btn_PDF_Download_All,
        this.btn_Export,
        this.barButtonItem1});
        this.RibbonControl.LargeImages = this.imageCollection1;
        this.RibbonControl.MaxItemId = 15;
        this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
        this.ribbonPage1});
        this.RibbonControl.Size = new System.Drawing.Size(800, 130);
        this.RibbonControl.Toolbar.ShowCustomizeItem = false;
        // 
        // ClientPanel
        // 
        this.ClientPanel.Controls.Add(this.GRC_Data);
        this.ClientPanel.Location = new System.Drawing.Point(0, 130);
        this.ClientPanel.Size = new System.Drawing.Size(800, 289);
        // 
        // GeneralSmallImageCollection
        // 
        this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
        this.GeneralSmallImageCollection.Images.SetKeyName(0, "BlackListsNET16X16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(1, "ADD_16X16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(2, "edit_16X16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(3, "DELETE_16X16.png");
        this.GeneralSmallImageCollection.Images.SetKeyName(4, "print_16X16.png");
        // 
        // GRV_Detail_For3rd_Level
        // 
        this.GRV_Detail_For3rd_Level.GridControl = this.GRC_Data;
        this.GRV_Detail_For3rd_Level.Name = "GRV_Table_Permissions";
        // 
        // GRC_Data
        // 
        this.GRC_Data.Dock = System.Windows.Forms.DockStyle.Fill;
        gridLevelNode1.LevelTemplate = this.GRV_Detail_For3rd_Level;
        gridLevelNode1.RelationName = "Details";
        this.GRC_Data.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
        gridLevelNode1});
        this.GRC_Data.Location = new System.Drawing.Point(0, 0);
        this.GRC_Data.MainView = this.GRV_Data;
        this.GRC_Data.MenuManager = this.RibbonControl;
        this.GRC_Data.Name = "GRC_Data";
        this.GRC_Data.Size = new System.Drawing.Size(800, 289);
        this.GRC_Data.TabIndex = 0;
        this.GRC_Data.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
        this.GRV_Data,
        this.GRV_Detail_For3rd_Level});
        // 
        // GRV_Data
        // 
        this.GRV_Data.GridControl = this.GRC_Data;
        this.GRV_Data.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
        new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "", null, "Total: {0} facturas")});
        this.GRV_Data.Name = "GRV_Table_Information";
        this.GRV_Data.OptionsBehavior.Editable = false;
        this.GRV_Data.OptionsFind.AlwaysVisible = true;
        this.GRV_Data.OptionsFind.FindMode = DevExpress.XtraEditors.FindMode.Always;
        this.GRV_Data.OptionsPrint.AutoWidth = false;
        this.GRV_Data.OptionsView.ColumnAutoWidth = false;
        this.GRV_Data.OptionsView.ShowFooter = true;
        // 
        // imageCollection1
        // 
        this.imageCollection1.ImageSize = new System.Drawing.Size(32, 32);
        this.imageCollection1.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("imageCollection1.ImageStream")));
        this.imageCollection1.Images.SetKeyName(0, "download_new_16x16.png");
        this.imageCollection1.Images.SetKeyName(1, "time-16x16.png");
        this.imageCollection1.Images.SetKeyName(2, "resources-monitor-16x16.png");
        this.imageCollection1.Images.SetKeyName(3, "speedometer-16x16.png");
        this.imageCollection1.Images.SetKeyName(4, "notification-16x16.png");
        this.imageCollection1.Images.SetKeyName(5, "about-16x16.png");
        this.imageCollection1.Images.SetKeyName(6, "download_xml.png");
        this.imageCollection1.Images.SetKeyName(7, "page-download.png");
        this.imageCollection1.Images.SetKeyName(8, "preview-file.png");
        this.imageCollection1.Images.SetKeyName(9, "edit-file-32x32.png");
        this.imageCollection1.Images.SetKeyName(10, "download-pdf.png");
        this.imageCollection1.Images.SetKeyName(11, "save-32.png");
        this.imageCollection1.Images.SetKeyName(12, "System.Drawing.Icon.ico");
        this.imageCollection1.Images.SetKeyName(13, "icons8_Export_to_Excel_32px.png");
        this.imageCollection1.Images.SetKeyName(14, "icon_more_32.png");
        // 
        // ribbonPage1
        // 
        this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
        this.ribbonPageGroup1});
        this.ribbonPage1.Name = "ribbonPage1";
        this.ribbonPage1.Text = "Home";
        // 
        // ribbonPageGroup1
        // 
        this.ribbonPageGroup1.ItemLinks.Add(this.btn_Download_XML);
        this.ribbonPageGroup1.ItemLinks.Add(this.btn_XML_Download_All);
        this.ribbonPageGroup1.ItemLinks.Add(this.btn_View_PDF);
        this.ribbonPageGroup1.ItemLinks.Add(this.btn_PDF_Download_All);
        this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
        this.ribbonPageGroup1.ItemLinks.Add(this.btn_Export);
        this.ribbonPageGroup1.Name = "ribbonPageGroup1";
        this.ribbonPageGroup1.Text = "Actions";
        // 
        // btn_Download_XML
        // 
        this.btn_Download_XML.Caption = "Download XML";
        this.btn_Download_XML.Id = 9;
        this.btn_Download_XML.ImageOptions.LargeImageIndex = 1;
        this.btn_Download_XML.Name = "btn_Download_XML";
        this.btn_Download_XML.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.btn_Download_XML.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btn_Download_XML_ItemClick);
        // 
        // btn_XML_Download_All
        // 
        this.btn_XML_Download_All.Caption = "Download All XML";
        this.btn_XML_Download_All.Id = 10;
        this.btn_XML_Download_All.ImageOptions.LargeImageIndex = 6;
        this.btn_XML_Download_All.Name = "btn_XML_Download_All";
        this.btn_XML_Download_All.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.btn_XML_Download_All.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btn_XML_Download_All_ItemClick);
        // 
        // btn_View_PDF
        // 
        this.btn_View_PDF.Caption = "View PDF";
        this.btn_View_PDF.Id = 11;
        this.btn_View_PDF.ImageOptions.LargeImageIndex = 10;
        this.btn_View_PDF.Name = "btn_View_PDF";
        this.btn_View_PDF.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.btn_View_PDF.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btn_View_PDF_ItemClick);
        // 
        // btn_PDF_Download_All
        // 
        this.btn_PDF_Download_All.Caption = "Download PDF";
        this.btn_PDF_Download_All.Id = 12;
        this.btn_PDF_Download_All.ImageOptions.LargeImageIndex = 7;
        this.btn_PDF_Download_All.Name = "btn_PDF_Download_All";
        this.btn_PDF_Download_All.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.btn_PDF_Download_All.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btn_PDF_Download_All_ItemClick);
        // 
        // barButtonItem1
        // 
        this.barButtonItem1.Caption = "More Info";
        this.barButtonItem1.Id = 14;
        this.barButtonItem1.ImageOptions.LargeImageIndex = 14;
        this.barButtonItem1.Name = "barButtonItem1";
        this.barButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Btn_More_Invoice_Info_ItemClick);
        // 
        // btn_Export
        // 
        this.btn_Export.Caption = "Export";
        this.btn_Export.Id = 13;
        this.btn_Export.ImageOptions.LargeImageIndex = 13;
        this.btn_Export.Name = "btn_Export";
        this.btn_Export.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
        this.btn_Export.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.btn_Export_ItemClick);
        // 
        // Form1
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.ClientSize = new System.Drawing.Size(800, 450);
        this.Name = "Form1";
        this.Text = "Form1";
        this.Load += new System.EventHandler(this.Form1_Load);
        ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
        this.ClientPanel.ResumeLayout(false);
        ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.GRV_Detail_For3rd_Level)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.GRC_Data)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.GRV_Data)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.imageCollection1)).EndInit();
        this.ResumeLayout(false);
        this.PerformLayout();

    }
    #endregion

    private DevExpress.XtraGrid.GridControl GRC_Data;
    private DevExpress.XtraGrid.Views.Grid.GridView GRV_Data;
    /// <summary>
    /// Level template for the "Details" relation. Child rows appear only if the data set bound to
    /// GRC_Data has a relation with that name.
    /// </summary>
    private DevExpress.XtraGrid.Views.Grid.GridView GRV_Detail_For3rd_Level;
    private DevExpress.XtraBars.BarButtonItem btn_Download_XML;
    private DevExpress.XtraBars.BarButtonItem btn_XML_Download_All;
    private DevExpress.XtraBars.BarButtonItem btn_View_PDF;
    private DevExpress.XtraBars.BarButtonItem btn_PDF_Download_All;
    private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
    private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
    private DevExpress.Utils.ImageCollection imageCollection1;
    private DevExpress.XtraBars.BarButtonItem btn_Export;
    /// <summary>
    /// This is the More Info button, wired to Btn_More_Invoice_Info_ItemClick.
    /// </summary>
    private DevExpress.XtraBars.BarButtonItem barButtonItem1;
}
