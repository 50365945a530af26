namespace AuditaNET.Forms.Paper
{
    partial class xANP100010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100010));
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.DocumentCode = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReceptionDate = new DevExpress.XtraGrid.Columns.GridColumn();
            this.BatchNumber = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CompanyCode = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CompanyName = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CampanyRFC = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CustomerNumber = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CustomerName = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CustomerRFC = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VendorNumber = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VendorName = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VendorRFC = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiDocumentType = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiUUID = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiMontoTotal = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiMoneda = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiTipodeCambio = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiTaxCode = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiPaymentTerms = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiNumRegistroSAP = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CfdiFechaRegistroSAP = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PaymentBanckName = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PaymentUUID = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PaymentMontoTotal = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PaymentMoneda = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PaymentTipodeCambio = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PaymentNumRegistroSAP = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PaymentFechaRegistroSAP = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProfitCenter = new DevExpress.XtraGrid.Columns.GridColumn();
            this.InvoiceDocNum = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Errores = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridColumnFilename = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ImportarbarButton = new DevExpress.XtraBars.BarButtonItem();
            this.ExcelBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ConfiguracionesBarButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ReportesBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CargarB2BBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(global::LORVAVEX.MINETRA.WinForms.WaitForm1), true, true);
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.ErroresTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.ProcesadosTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.TXTButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.labelControl4 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl3 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.ribbonPageCategory1 = new DevExpress.XtraBars.Ribbon.RibbonPageCategory();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ErroresTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProcesadosTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TXTButtonEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            // 
            // RibbonControl.ExpandCollapseItem
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ImportarbarButton,
            this.ConfiguracionesBarButtonItem1,
            this.ReportesBarButtonItem,
            this.CargarB2BBarButtonItem,
            this.ExcelBarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 27;
            this.RibbonControl.PageCategories.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageCategory[] {
            this.ribbonPageCategory1});
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(1306, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Controls.Add(this.gridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(1306, 605);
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
            // gridControl1
            // 
            this.gridControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.gridControl1.Location = new System.Drawing.Point(0, 95);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.MenuManager = this.RibbonControl;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(1306, 510);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.DocumentCode,
            this.ReceptionDate,
            this.BatchNumber,
            this.CompanyCode,
            this.CompanyName,
            this.CampanyRFC,
            this.CustomerNumber,
            this.CustomerName,
            this.CustomerRFC,
            this.VendorNumber,
            this.VendorName,
            this.VendorRFC,
            this.CfdiDocumentType,
            this.CfdiUUID,
            this.CfdiMontoTotal,
            this.CfdiMoneda,
            this.CfdiTipodeCambio,
            this.CfdiTaxCode,
            this.CfdiPaymentTerms,
            this.CfdiNumRegistroSAP,
            this.CfdiFechaRegistroSAP,
            this.PaymentBanckName,
            this.PaymentUUID,
            this.PaymentMontoTotal,
            this.PaymentMoneda,
            this.PaymentTipodeCambio,
            this.PaymentNumRegistroSAP,
            this.PaymentFechaRegistroSAP,
            this.ProfitCenter,
            this.InvoiceDocNum,
            this.Errores,
            this.gridColumnFilename});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "DocumentCode", this.DocumentCode, "{0:N0}")});
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.OptionsView.ShowFooter = true;
            this.gridView1.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.gridView1_RowStyle);
            // 
            // DocumentCode
            // 
            this.DocumentCode.Caption = "DocumentCode";
            this.DocumentCode.FieldName = "DocumentCode";
            this.DocumentCode.Name = "DocumentCode";
            this.DocumentCode.OptionsColumn.AllowEdit = false;
            this.DocumentCode.OptionsColumn.FixedWidth = true;
            this.DocumentCode.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)});
            this.DocumentCode.Visible = true;
            this.DocumentCode.VisibleIndex = 0;
            this.DocumentCode.Width = 80;
            // 
            // ReceptionDate
            // 
            this.ReceptionDate.Caption = "ReceptionDate";
            this.ReceptionDate.FieldName = "ReceptionDate";
            this.ReceptionDate.Name = "ReceptionDate";
            this.ReceptionDate.OptionsColumn.AllowEdit = false;
            this.ReceptionDate.OptionsColumn.AllowMerge = DevExpress.Utils.DefaultBoolean.True;
            this.ReceptionDate.OptionsColumn.FixedWidth = true;
            this.ReceptionDate.Visible = true;
            this.ReceptionDate.VisibleIndex = 1;
            this.ReceptionDate.Width = 80;
            // 
            // BatchNumber
            // 
            this.BatchNumber.Caption = "BatchNumber";
            this.BatchNumber.FieldName = "BatchNumber";
            this.BatchNumber.Name = "BatchNumber";
            this.BatchNumber.OptionsColumn.AllowEdit = false;
            this.BatchNumber.Visible = true;
            this.BatchNumber.VisibleIndex = 2;
            this.BatchNumber.Width = 80;
            // 
            // CompanyCode
            // 
            this.CompanyCode.Caption = "CompanyCode";
            this.CompanyCode.FieldName = "CompanyCode";
            this.CompanyCode.Name = "CompanyCode";
            this.CompanyCode.OptionsColumn.AllowEdit = false;
            this.CompanyCode.Visible = true;
            this.CompanyCode.VisibleIndex = 3;
            this.CompanyCode.Width = 80;
            // 
            // CompanyName
            // 
            this.CompanyName.Caption = "CompanyName";
            this.CompanyName.FieldName = "CompanyName";
            this.CompanyName.Name = "CompanyName";
            this.CompanyName.OptionsColumn.AllowEdit = false;
            this.CompanyName.OptionsColumn.AllowMerge = DevExpress.Utils.DefaultBoolean.True;
            this.CompanyName.OptionsColumn.FixedWidth = true;
            this.CompanyName.Visible = true;
            this.CompanyName.VisibleIndex = 4;
            this.CompanyName.Width = 250;
            // 
            // CampanyRFC
            // 
            this.CampanyRFC.Caption = "CompanyRFC";
            this.CampanyRFC.FieldName = "CompanyRFC";
            this.CampanyRFC.Name = "CampanyRFC";
            this.CampanyRFC.OptionsColumn.AllowEdit = false;
            this.CampanyRFC.Visible = true;
            this.CampanyRFC.VisibleIndex = 5;
            this.CampanyRFC.Width = 78;
            // 
            // CustomerNumber
            // 
            this.CustomerNumber.Caption = "CustomerNumber";
            this.CustomerNumber.FieldName = "CustomerNumber";
            this.CustomerNumber.Name = "CustomerNumber";
            this.CustomerNumber.OptionsColumn.AllowEdit = false;
            this.CustomerNumber.Visible = true;
            this.CustomerNumber.VisibleIndex = 6;
            this.CustomerNumber.Width = 90;
            // 
            // CustomerName
            // 
            this.CustomerName.Caption = "CustomerName";
            this.CustomerName.FieldName = "CustomerName";
            this.CustomerName.Name = "CustomerName";
            this.CustomerName.OptionsColumn.AllowEdit = false;
            this.CustomerName.Visible = true;
            this.CustomerName.VisibleIndex = 7;
            this.CustomerName.Width = 250;
            // 
            // CustomerRFC
            // 
            this.CustomerRFC.Caption = "CustomerRFC";
            this.CustomerRFC.FieldName = "CustomerRFC";
            this.CustomerRFC.Name = "CustomerRFC";
            this.CustomerRFC.OptionsColumn.AllowEdit = false;
            this.CustomerRFC.Visible = true;
            this.CustomerRFC.VisibleIndex = 8;
            this.CustomerRFC.Width = 80;
            // 
            // VendorNumber
            // 
            this.VendorNumber.Caption = "VendorNumber";
            this.VendorNumber.FieldName = "VendorNumber";
            this.VendorNumber.Name = "VendorNumber";
            this.VendorNumber.OptionsColumn.AllowEdit = false;
            this.VendorNumber.Visible = true;
            this.VendorNumber.VisibleIndex = 9;
            this.VendorNumber.Width = 110;
            // 
            // VendorName
            // 
            this.VendorName.Caption = "VendorName";
            this.VendorName.FieldName = "VendorName";
            this.VendorName.Name = "VendorName";
            this.VendorName.OptionsColumn.AllowEdit = false;
            this.VendorName.Visible = true;
            this.VendorName.VisibleIndex = 10;
            this.VendorName.Width = 300;
            // 
            // VendorRFC
            // 
            this.VendorRFC.Caption = "VendorRFC";
            this.VendorRFC.FieldName = "VendorRFC";
            this.VendorRFC.Name = "VendorRFC";
            this.VendorRFC.OptionsColumn.AllowEdit = false;
            this.VendorRFC.Visible = true;
            this.VendorRFC.VisibleIndex = 11;
            this.VendorRFC.Width = 110;
            // 
            // CfdiDocumentType
            // 
            this.CfdiDocumentType.Caption = "CfdiDocumentType";
            this.CfdiDocumentType.FieldName = "CfdiDocumentType";
            this.CfdiDocumentType.Name = "CfdiDocumentType";
            this.CfdiDocumentType.OptionsColumn.AllowEdit = false;
            this.CfdiDocumentType.Visible = true;
            this.CfdiDocumentType.VisibleIndex = 12;
            this.CfdiDocumentType.Width = 110;
            // 
            // CfdiUUID
            // 
            this.CfdiUUID.Caption = "CfdiUUID";
            this.CfdiUUID.FieldName = "CfdiUUID";
            this.CfdiUUID.Name = "CfdiUUID";
            this.CfdiUUID.OptionsColumn.AllowEdit = false;
            this.CfdiUUID.Visible = true;
            this.CfdiUUID.VisibleIndex = 13;
            this.CfdiUUID.Width = 300;
            // 
            // CfdiMontoTotal
            // 
            this.CfdiMontoTotal.Caption = "CfdiMontoTotal";
            this.CfdiMontoTotal.DisplayFormat.FormatString = "C2";
            this.CfdiMontoTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.CfdiMontoTotal.FieldName = "CfdiMontoTotal";
            this.CfdiMontoTotal.Name = "CfdiMontoTotal";
            this.CfdiMontoTotal.OptionsColumn.AllowEdit = false;
            this.CfdiMontoTotal.Visible = true;
            this.CfdiMontoTotal.VisibleIndex = 14;
            this.CfdiMontoTotal.Width = 110;
            // 
            // CfdiMoneda
            // 
            this.CfdiMoneda.Caption = "CfdiMoneda";
            this.CfdiMoneda.FieldName = "CfdiMoneda";
            this.CfdiMoneda.Name = "CfdiMoneda";
            this.CfdiMoneda.OptionsColumn.AllowEdit = false;
            this.CfdiMoneda.Visible = true;
            this.CfdiMoneda.VisibleIndex = 15;
            this.CfdiMoneda.Width = 90;
            // 
            // CfdiTipodeCambio
            // 
            this.CfdiTipodeCambio.Caption = "CfdiTipodeCambio";
            this.CfdiTipodeCambio.FieldName = "CfdiTipodecambio";
            this.CfdiTipodeCambio.Name = "CfdiTipodeCambio";
            this.CfdiTipodeCambio.OptionsColumn.AllowEdit = false;
            this.CfdiTipodeCambio.Visible = true;
            this.CfdiTipodeCambio.VisibleIndex = 16;
            this.CfdiTipodeCambio.Width = 120;
            // 
            // CfdiTaxCode
            // 
            this.CfdiTaxCode.Caption = "CfdiTaxCode";
            this.CfdiTaxCode.FieldName = "fdiTaxCode";
            this.CfdiTaxCode.Name = "CfdiTaxCode";
            this.CfdiTaxCode.OptionsColumn.AllowEdit = false;
            this.CfdiTaxCode.Visible = true;
            this.CfdiTaxCode.VisibleIndex = 17;
            this.CfdiTaxCode.Width = 90;
            // 
            // CfdiPaymentTerms
            // 
            this.CfdiPaymentTerms.Caption = "CfdiPaymentTerms";
            this.CfdiPaymentTerms.FieldName = "CfdiPaymentTerms";
            this.CfdiPaymentTerms.Name = "CfdiPaymentTerms";
            this.CfdiPaymentTerms.OptionsColumn.AllowEdit = false;
            this.CfdiPaymentTerms.Visible = true;
            this.CfdiPaymentTerms.VisibleIndex = 18;
            this.CfdiPaymentTerms.Width = 110;
            // 
            // CfdiNumRegistroSAP
            // 
            this.CfdiNumRegistroSAP.Caption = "CfdiNumRegistroSAP";
            this.CfdiNumRegistroSAP.FieldName = "CfdiNumRegistroSAP";
            this.CfdiNumRegistroSAP.Name = "CfdiNumRegistroSAP";
            this.CfdiNumRegistroSAP.OptionsColumn.AllowEdit = false;
            this.CfdiNumRegistroSAP.Visible = true;
            this.CfdiNumRegistroSAP.VisibleIndex = 19;
            this.CfdiNumRegistroSAP.Width = 120;
            // 
            // CfdiFechaRegistroSAP
            // 
            this.CfdiFechaRegistroSAP.Caption = "CfdiFechaRegistroSAP";
            this.CfdiFechaRegistroSAP.FieldName = "CfdiFechaRegistroSAP";
            this.CfdiFechaRegistroSAP.Name = "CfdiFechaRegistroSAP";
            this.CfdiFechaRegistroSAP.OptionsColumn.AllowEdit = false;
            this.CfdiFechaRegistroSAP.Visible = true;
            this.CfdiFechaRegistroSAP.VisibleIndex = 20;
            this.CfdiFechaRegistroSAP.Width = 120;
            // 
            // PaymentBanckName
            // 
            this.PaymentBanckName.Caption = "PaymentBanckName";
            this.PaymentBanckName.FieldName = "PaymentBanckName";
            this.PaymentBanckName.Name = "PaymentBanckName";
            this.PaymentBanckName.OptionsColumn.AllowEdit = false;
            this.PaymentBanckName.Visible = true;
            this.PaymentBanckName.VisibleIndex = 21;
            this.PaymentBanckName.Width = 110;
            // 
            // PaymentUUID
            // 
            this.PaymentUUID.Caption = "PaymentUUID";
            this.PaymentUUID.FieldName = "PaymentUUID";
            this.PaymentUUID.Name = "PaymentUUID";
            this.PaymentUUID.OptionsColumn.AllowEdit = false;
            this.PaymentUUID.Visible = true;
            this.PaymentUUID.VisibleIndex = 22;
            this.PaymentUUID.Width = 300;
            // 
            // PaymentMontoTotal
            // 
            this.PaymentMontoTotal.Caption = "PaymentMontoTotal";
            this.PaymentMontoTotal.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.PaymentMontoTotal.FieldName = "PaymentMontoTotal";
            this.PaymentMontoTotal.Name = "PaymentMontoTotal";
            this.PaymentMontoTotal.OptionsColumn.AllowEdit = false;
            this.PaymentMontoTotal.Visible = true;
            this.PaymentMontoTotal.VisibleIndex = 23;
            this.PaymentMontoTotal.Width = 120;
            // 
            // PaymentMoneda
            // 
            this.PaymentMoneda.Caption = "PaymentMoneda";
            this.PaymentMoneda.FieldName = "PaymentMoneda";
            this.PaymentMoneda.Name = "PaymentMoneda";
            this.PaymentMoneda.OptionsColumn.AllowEdit = false;
            this.PaymentMoneda.Visible = true;
            this.PaymentMoneda.VisibleIndex = 24;
            this.PaymentMoneda.Width = 90;
            // 
            // PaymentTipodeCambio
            // 
            this.PaymentTipodeCambio.Caption = "PaymentTipodeCambio";
            this.PaymentTipodeCambio.FieldName = "PaymentTipodeCambio";
            this.PaymentTipodeCambio.Name = "PaymentTipodeCambio";
            this.PaymentTipodeCambio.OptionsColumn.AllowEdit = false;
            this.PaymentTipodeCambio.Visible = true;
            this.PaymentTipodeCambio.VisibleIndex = 25;
            this.PaymentTipodeCambio.Width = 120;
            // 
            // PaymentNumRegistroSAP
            // 
            this.PaymentNumRegistroSAP.Caption = "PaymentNumRegistroSAP";
            this.PaymentNumRegistroSAP.FieldName = "PaymentNumRegistroSAP";
            this.PaymentNumRegistroSAP.Name = "PaymentNumRegistroSAP";
            this.PaymentNumRegistroSAP.OptionsColumn.AllowEdit = false;
            this.PaymentNumRegistroSAP.Visible = true;
            this.PaymentNumRegistroSAP.VisibleIndex = 26;
            this.PaymentNumRegistroSAP.Width = 150;
            // 
            // PaymentFechaRegistroSAP
            // 
            this.PaymentFechaRegistroSAP.Caption = "PaymentFechaRegistroSAP";
            this.PaymentFechaRegistroSAP.FieldName = "PaymentFechaRegistroSAP";
            this.PaymentFechaRegistroSAP.Name = "PaymentFechaRegistroSAP";
            this.PaymentFechaRegistroSAP.OptionsColumn.AllowEdit = false;
            this.PaymentFechaRegistroSAP.Visible = true;
            this.PaymentFechaRegistroSAP.VisibleIndex = 27;
            this.PaymentFechaRegistroSAP.Width = 150;
            // 
            // ProfitCenter
            // 
            this.ProfitCenter.Caption = "ProfitCenter";
            this.ProfitCenter.FieldName = "ProfitCenter";
            this.ProfitCenter.Name = "ProfitCenter";
            this.ProfitCenter.OptionsColumn.AllowEdit = false;
            this.ProfitCenter.Visible = true;
            this.ProfitCenter.VisibleIndex = 28;
            // 
            // InvoiceDocNum
            // 
            this.InvoiceDocNum.Caption = "InvoiceDocNum";
            this.InvoiceDocNum.FieldName = "InvoiceDocNum";
            this.InvoiceDocNum.Name = "InvoiceDocNum";
            this.InvoiceDocNum.OptionsColumn.AllowEdit = false;
            this.InvoiceDocNum.Visible = true;
            this.InvoiceDocNum.VisibleIndex = 29;
            // 
            // Errores
            // 
            this.Errores.Caption = "Errores";
            this.Errores.FieldName = "Errores";
            this.Errores.Name = "Errores";
            this.Errores.Visible = true;
            this.Errores.VisibleIndex = 30;
            // 
            // gridColumnFilename
            // 
            this.gridColumnFilename.Caption = "FileName";
            this.gridColumnFilename.FieldName = "FileName";
            this.gridColumnFilename.Name = "gridColumnFilename";
            this.gridColumnFilename.Width = 150;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Opciones";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.ImportarbarButton);
            this.ribbonPageGroup1.ItemLinks.Add(this.ExcelBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // ImportarbarButton
            // 
            this.ImportarbarButton.Caption = "Importar";
            this.ImportarbarButton.Id = 14;
            this.ImportarbarButton.LargeImageIndex = 4;
            this.ImportarbarButton.Name = "ImportarbarButton";
            this.ImportarbarButton.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonImportar_ItemClick);
            // 
            // ExcelBarButtonItem
            // 
            this.ExcelBarButtonItem.Caption = "Exportar Excel";
            this.ExcelBarButtonItem.Id = 26;
            this.ExcelBarButtonItem.LargeImageIndex = 6;
            this.ExcelBarButtonItem.Name = "ExcelBarButtonItem";
            this.ExcelBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ExcelBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelBarButtonItem_ItemClick);
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.ConfiguracionesBarButtonItem1);
            this.ribbonPageGroup2.ItemLinks.Add(this.ReportesBarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Herramientas";
            // 
            // ConfiguracionesBarButtonItem1
            // 
            this.ConfiguracionesBarButtonItem1.Caption = "Configuración";
            this.ConfiguracionesBarButtonItem1.Id = 22;
            this.ConfiguracionesBarButtonItem1.LargeImageIndex = 2;
            this.ConfiguracionesBarButtonItem1.Name = "ConfiguracionesBarButtonItem1";
            this.ConfiguracionesBarButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ConfiguracionesBarButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ConfiguracionesBarButtonItem1_ItemClick);
            // 
            // ReportesBarButtonItem
            // 
            this.ReportesBarButtonItem.Caption = "Reportes";
            this.ReportesBarButtonItem.Id = 23;
            this.ReportesBarButtonItem.LargeImageIndex = 3;
            this.ReportesBarButtonItem.Name = "ReportesBarButtonItem";
            this.ReportesBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ReportesBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ReportesBarButtonItem_ItemClick);
            // 
            // CargarB2BBarButtonItem
            // 
            this.CargarB2BBarButtonItem.Caption = "Cargar";
            this.CargarB2BBarButtonItem.Id = 24;
            this.CargarB2BBarButtonItem.LargeImageIndex = 0;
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
            this.LargeImageCollection.Images.SetKeyName(6, "excel.png");
            // 
            // panelControl1
            // 
            this.panelControl1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.panelControl1.Controls.Add(this.ErroresTextEdit);
            this.panelControl1.Controls.Add(this.ProcesadosTextEdit);
            this.panelControl1.Controls.Add(this.TXTButtonEdit);
            this.panelControl1.Controls.Add(this.labelControl4);
            this.panelControl1.Controls.Add(this.labelControl3);
            this.panelControl1.Controls.Add(this.labelControl1);
            this.panelControl1.Location = new System.Drawing.Point(4, 2);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(1299, 87);
            this.panelControl1.TabIndex = 1;
            // 
            // ErroresTextEdit
            // 
            this.ErroresTextEdit.Location = new System.Drawing.Point(129, 62);
            this.ErroresTextEdit.MenuManager = this.RibbonControl;
            this.ErroresTextEdit.Name = "ErroresTextEdit";
            this.ErroresTextEdit.Size = new System.Drawing.Size(897, 20);
            this.ErroresTextEdit.TabIndex = 14;
            // 
            // ProcesadosTextEdit
            // 
            this.ProcesadosTextEdit.Location = new System.Drawing.Point(129, 38);
            this.ProcesadosTextEdit.MenuManager = this.RibbonControl;
            this.ProcesadosTextEdit.Name = "ProcesadosTextEdit";
            this.ProcesadosTextEdit.Size = new System.Drawing.Size(897, 20);
            this.ProcesadosTextEdit.TabIndex = 13;
            // 
            // TXTButtonEdit
            // 
            this.TXTButtonEdit.Location = new System.Drawing.Point(129, 11);
            this.TXTButtonEdit.MenuManager = this.RibbonControl;
            this.TXTButtonEdit.Name = "TXTButtonEdit";
            this.TXTButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.TXTButtonEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.TXTButtonEdit.Size = new System.Drawing.Size(897, 20);
            this.TXTButtonEdit.TabIndex = 12;
            this.TXTButtonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.TXTButtonEdit_ButtonClick);
            // 
            // labelControl4
            // 
            this.labelControl4.Location = new System.Drawing.Point(9, 62);
            this.labelControl4.Name = "labelControl4";
            this.labelControl4.Size = new System.Drawing.Size(88, 13);
            this.labelControl4.TabIndex = 8;
            this.labelControl4.Text = "Directorio Errores:";
            // 
            // labelControl3
            // 
            this.labelControl3.Location = new System.Drawing.Point(9, 38);
            this.labelControl3.Name = "labelControl3";
            this.labelControl3.Size = new System.Drawing.Size(108, 13);
            this.labelControl3.TabIndex = 4;
            this.labelControl3.Text = "Directorio Procesados:";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(9, 14);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(114, 13);
            this.labelControl1.TabIndex = 2;
            this.labelControl1.Text = "Directorio Archivo .TXT:";
            // 
            // ribbonPageCategory1
            // 
            this.ribbonPageCategory1.Name = "ribbonPageCategory1";
            this.ribbonPageCategory1.Text = "ribbonPageCategory1";
            // 
            // xANP100010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1306, 767);
            this.Name = "xANP100010";
            this.Text = "Importar Archivos Cliente Ejemplo";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.xANP100010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ErroresTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProcesadosTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TXTButtonEdit.Properties)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraGrid.Columns.GridColumn DocumentCode;
        private DevExpress.XtraGrid.Columns.GridColumn ReceptionDate;
        private DevExpress.XtraGrid.Columns.GridColumn BatchNumber;
        private DevExpress.XtraGrid.Columns.GridColumn CompanyCode;
        private DevExpress.XtraGrid.Columns.GridColumn CompanyName;
        private DevExpress.XtraGrid.Columns.GridColumn CampanyRFC;
        private DevExpress.XtraGrid.Columns.GridColumn CustomerNumber;
        private DevExpress.XtraGrid.Columns.GridColumn CustomerName;
        private DevExpress.XtraGrid.Columns.GridColumn CustomerRFC;
        private DevExpress.XtraGrid.Columns.GridColumn VendorNumber;
        private DevExpress.XtraGrid.Columns.GridColumn VendorName;
        private DevExpress.XtraGrid.Columns.GridColumn VendorRFC;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiDocumentType;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiUUID;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiMontoTotal;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiMoneda;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiTipodeCambio;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiTaxCode;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiPaymentTerms;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiNumRegistroSAP;
        private DevExpress.XtraGrid.Columns.GridColumn CfdiFechaRegistroSAP;
        private DevExpress.XtraGrid.Columns.GridColumn PaymentBanckName;
        private DevExpress.XtraGrid.Columns.GridColumn PaymentUUID;
        private DevExpress.XtraGrid.Columns.GridColumn PaymentMontoTotal;
        private DevExpress.XtraGrid.Columns.GridColumn PaymentMoneda;
        private DevExpress.XtraGrid.Columns.GridColumn PaymentTipodeCambio;
        private DevExpress.XtraGrid.Columns.GridColumn PaymentNumRegistroSAP;
        private DevExpress.XtraGrid.Columns.GridColumn PaymentFechaRegistroSAP;
        private DevExpress.XtraBars.BarButtonItem ImportarbarButton;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraBars.BarButtonItem ConfiguracionesBarButtonItem1;
        private DevExpress.XtraBars.BarButtonItem ReportesBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraBars.BarButtonItem CargarB2BBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageCategory ribbonPageCategory1;
        private DevExpress.XtraEditors.ButtonEdit TXTButtonEdit;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private DevExpress.XtraEditors.TextEdit ErroresTextEdit;
        private DevExpress.XtraEditors.TextEdit ProcesadosTextEdit;
        private DevExpress.XtraBars.BarButtonItem ExcelBarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn ProfitCenter;
        private DevExpress.XtraGrid.Columns.GridColumn InvoiceDocNum;
        private DevExpress.XtraGrid.Columns.GridColumn Errores;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFilename;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
    }
}
