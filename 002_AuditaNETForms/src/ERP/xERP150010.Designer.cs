namespace AuditaNET.Forms.ERP
{
    partial class xERP150010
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xERP150010));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuscarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportarExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdgMaestragridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigengridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoComprobantegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.HeaderpanelControl = new DevExpress.XtraEditors.PanelControl();
            this.BuscarsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.FechaFinlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.FfindateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FechaIniciolabelControl = new DevExpress.XtraEditors.LabelControl();
            this.FIniciodateEdit = new DevExpress.XtraEditors.DateEdit();
            this.RadioGrouppanel = new System.Windows.Forms.Panel();
            this.TodoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SoloEmpresalabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SoloSATlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.CorrectoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ResumenradioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.PagosgridControl = new DevExpress.XtraGrid.GridControl();
            this.PagosgridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.NoDocumentoPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriesSatgridColum = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioSatgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDPAGOgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RfcEmisorSatgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialEmisorSatgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaPagoSatgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MontogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdDocumentogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AuditanetSatgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EmpresagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HeaderpanelControl)).BeginInit();
            this.HeaderpanelControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FfindateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FfindateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciodateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciodateEdit.Properties)).BeginInit();
            this.RadioGrouppanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.PagosgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PagosgridView)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem1,
            this.barButtonItem2,
            this.PrintPreviewbarButtonItem,
            this.ExportarExcelbarButtonItem,
            this.BuscarbarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 16;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(778, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Controls.Add(this.HeaderpanelControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(778, 421);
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
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem2);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Descargar";
            this.ribbonPageGroup1.Visible = false;
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Descargar XML";
            this.barButtonItem1.Id = 9;
            this.barButtonItem1.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("barButtonItem1.ImageOptions.Image")));
            this.barButtonItem1.Name = "barButtonItem1";
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Descargar PDF";
            this.barButtonItem2.Id = 10;
            this.barButtonItem2.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("barButtonItem2.ImageOptions.Image")));
            this.barButtonItem2.Name = "barButtonItem2";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.BuscarbarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.ExportarExcelbarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Opciones";
            // 
            // BuscarbarButtonItem
            // 
            this.BuscarbarButtonItem.Caption = "Buscar";
            this.BuscarbarButtonItem.Id = 15;
            this.BuscarbarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.BuscarbarButtonItem.Name = "BuscarbarButtonItem";
            this.BuscarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BuscarbarButtonItem_ItemClick);
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 12;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // ExportarExcelbarButtonItem
            // 
            this.ExportarExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExportarExcelbarButtonItem.Id = 13;
            this.ExportarExcelbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.ExportarExcelbarButtonItem.Name = "ExportarExcelbarButtonItem";
            this.ExportarExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarExcelbarButtonItem_ItemClick);
            // 
            // Largeimage
            // 
            this.Largeimage.ImageSize = new System.Drawing.Size(32, 32);
            this.Largeimage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("Largeimage.ImageStream")));
            this.Largeimage.Images.SetKeyName(0, "xml.png");
            this.Largeimage.Images.SetKeyName(1, "document_print_preview.png");
            this.Largeimage.Images.SetKeyName(2, "excel.png");
            this.Largeimage.Images.SetKeyName(3, "search.png");
            this.Largeimage.Images.SetKeyName(4, "messages-icon.png");
            this.Largeimage.Images.SetKeyName(5, "cancel.png");
            this.Largeimage.Images.SetKeyName(6, "document_cancel.png");
            this.Largeimage.Images.SetKeyName(7, "Apps-file-manager-icon.png");
            this.Largeimage.Images.SetKeyName(8, "calendar_month.png");
            this.Largeimage.Images.SetKeyName(9, "report-icon.png");
            this.Largeimage.Images.SetKeyName(10, "Editing-Compare-icon.png");
            // 
            // tabPage1
            // 
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(644, 189);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "TODOS";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // gridControl1
            // 
            this.gridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControl1.Location = new System.Drawing.Point(3, 3);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(638, 183);
            this.gridControl1.TabIndex = 0;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsBehavior.Editable = false;
            this.gridView1.OptionsBehavior.ReadOnly = true;
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.OptionsView.ShowFooter = true;
            // 
            // IdgMaestragridColumn
            // 
            this.IdgMaestragridColumn.Caption = "Id";
            this.IdgMaestragridColumn.FieldName = "IdgMaestra";
            this.IdgMaestragridColumn.Name = "IdgMaestragridColumn";
            this.IdgMaestragridColumn.Visible = true;
            this.IdgMaestragridColumn.VisibleIndex = 0;
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUID";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "UUID", "{0:N0} Comprobantes")});
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 1;
            this.UUIDgridColumn.Width = 180;
            // 
            // OrigengridColumn
            // 
            this.OrigengridColumn.Caption = "Origen";
            this.OrigengridColumn.FieldName = "Origen";
            this.OrigengridColumn.Name = "OrigengridColumn";
            this.OrigengridColumn.Visible = true;
            this.OrigengridColumn.VisibleIndex = 0;
            // 
            // TipoComprobantegridColumn
            // 
            this.TipoComprobantegridColumn.Caption = "TipoComprobante";
            this.TipoComprobantegridColumn.FieldName = "TipoComprobante";
            this.TipoComprobantegridColumn.Name = "TipoComprobantegridColumn";
            this.TipoComprobantegridColumn.Visible = true;
            this.TipoComprobantegridColumn.VisibleIndex = 0;
            // 
            // SeriegridColumn
            // 
            this.SeriegridColumn.Caption = "Serie";
            this.SeriegridColumn.FieldName = "Serie";
            this.SeriegridColumn.Name = "SeriegridColumn";
            this.SeriegridColumn.Visible = true;
            this.SeriegridColumn.VisibleIndex = 2;
            this.SeriegridColumn.Width = 50;
            // 
            // HeaderpanelControl
            // 
            this.HeaderpanelControl.Controls.Add(this.BuscarsimpleButton);
            this.HeaderpanelControl.Controls.Add(this.FechaFinlabelControl);
            this.HeaderpanelControl.Controls.Add(this.FfindateEdit);
            this.HeaderpanelControl.Controls.Add(this.FechaIniciolabelControl);
            this.HeaderpanelControl.Controls.Add(this.FIniciodateEdit);
            this.HeaderpanelControl.Controls.Add(this.RadioGrouppanel);
            this.HeaderpanelControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.HeaderpanelControl.Location = new System.Drawing.Point(0, 0);
            this.HeaderpanelControl.Name = "HeaderpanelControl";
            this.HeaderpanelControl.Size = new System.Drawing.Size(778, 100);
            this.HeaderpanelControl.TabIndex = 0;
            // 
            // BuscarsimpleButton
            // 
            this.BuscarsimpleButton.Location = new System.Drawing.Point(405, 18);
            this.BuscarsimpleButton.Name = "BuscarsimpleButton";
            this.BuscarsimpleButton.Size = new System.Drawing.Size(75, 23);
            this.BuscarsimpleButton.TabIndex = 49;
            this.BuscarsimpleButton.Text = "Buscar";
            this.BuscarsimpleButton.Click += new System.EventHandler(this.BuscarsimpleButton_Click);
            // 
            // FechaFinlabelControl
            // 
            this.FechaFinlabelControl.Location = new System.Drawing.Point(216, 23);
            this.FechaFinlabelControl.Name = "FechaFinlabelControl";
            this.FechaFinlabelControl.Size = new System.Drawing.Size(53, 13);
            this.FechaFinlabelControl.TabIndex = 48;
            this.FechaFinlabelControl.Text = "Fecha Fin :";
            // 
            // FfindateEdit
            // 
            this.FfindateEdit.EditValue = null;
            this.FfindateEdit.Location = new System.Drawing.Point(276, 21);
            this.FfindateEdit.MenuManager = this.RibbonControl;
            this.FfindateEdit.Name = "FfindateEdit";
            this.FfindateEdit.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.False;
            this.FfindateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FfindateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FfindateEdit.Size = new System.Drawing.Size(115, 20);
            this.FfindateEdit.TabIndex = 47;
            // 
            // FechaIniciolabelControl
            // 
            this.FechaIniciolabelControl.Location = new System.Drawing.Point(12, 22);
            this.FechaIniciolabelControl.Name = "FechaIniciolabelControl";
            this.FechaIniciolabelControl.Size = new System.Drawing.Size(64, 13);
            this.FechaIniciolabelControl.TabIndex = 46;
            this.FechaIniciolabelControl.Text = "Fecha Inicio :";
            // 
            // FIniciodateEdit
            // 
            this.FIniciodateEdit.EditValue = null;
            this.FIniciodateEdit.Location = new System.Drawing.Point(77, 19);
            this.FIniciodateEdit.MenuManager = this.RibbonControl;
            this.FIniciodateEdit.Name = "FIniciodateEdit";
            this.FIniciodateEdit.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.False;
            this.FIniciodateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FIniciodateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FIniciodateEdit.Size = new System.Drawing.Size(125, 20);
            this.FIniciodateEdit.TabIndex = 45;
            // 
            // RadioGrouppanel
            // 
            this.RadioGrouppanel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.RadioGrouppanel.Controls.Add(this.TodoslabelControl);
            this.RadioGrouppanel.Controls.Add(this.SoloEmpresalabelControl);
            this.RadioGrouppanel.Controls.Add(this.SoloSATlabelControl);
            this.RadioGrouppanel.Controls.Add(this.CorrectoslabelControl);
            this.RadioGrouppanel.Controls.Add(this.ResumenradioGroup);
            this.RadioGrouppanel.Controls.Add(this.panel4);
            this.RadioGrouppanel.Controls.Add(this.panel3);
            this.RadioGrouppanel.Controls.Add(this.panel2);
            this.RadioGrouppanel.Location = new System.Drawing.Point(509, 0);
            this.RadioGrouppanel.Name = "RadioGrouppanel";
            this.RadioGrouppanel.Size = new System.Drawing.Size(266, 100);
            this.RadioGrouppanel.TabIndex = 44;
            // 
            // TodoslabelControl
            // 
            this.TodoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.TodoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.TodoslabelControl.Appearance.Options.UseFont = true;
            this.TodoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.TodoslabelControl.Location = new System.Drawing.Point(180, 73);
            this.TodoslabelControl.Name = "TodoslabelControl";
            this.TodoslabelControl.Size = new System.Drawing.Size(83, 17);
            this.TodoslabelControl.TabIndex = 9;
            this.TodoslabelControl.Text = "0";
            // 
            // SoloEmpresalabelControl
            // 
            this.SoloEmpresalabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloEmpresalabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.SoloEmpresalabelControl.Appearance.Options.UseFont = true;
            this.SoloEmpresalabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.SoloEmpresalabelControl.Location = new System.Drawing.Point(180, 49);
            this.SoloEmpresalabelControl.Name = "SoloEmpresalabelControl";
            this.SoloEmpresalabelControl.Size = new System.Drawing.Size(83, 17);
            this.SoloEmpresalabelControl.TabIndex = 7;
            this.SoloEmpresalabelControl.Text = "0";
            // 
            // SoloSATlabelControl
            // 
            this.SoloSATlabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.SoloSATlabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.SoloSATlabelControl.Appearance.Options.UseFont = true;
            this.SoloSATlabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.SoloSATlabelControl.Location = new System.Drawing.Point(180, 26);
            this.SoloSATlabelControl.Name = "SoloSATlabelControl";
            this.SoloSATlabelControl.Size = new System.Drawing.Size(83, 17);
            this.SoloSATlabelControl.TabIndex = 6;
            this.SoloSATlabelControl.Text = "0";
            // 
            // CorrectoslabelControl
            // 
            this.CorrectoslabelControl.Anchor = System.Windows.Forms.AnchorStyles.Right;
            this.CorrectoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, (System.Drawing.FontStyle.Bold | System.Drawing.FontStyle.Underline));
            this.CorrectoslabelControl.Appearance.Options.UseFont = true;
            this.CorrectoslabelControl.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None;
            this.CorrectoslabelControl.Location = new System.Drawing.Point(180, 5);
            this.CorrectoslabelControl.Name = "CorrectoslabelControl";
            this.CorrectoslabelControl.Size = new System.Drawing.Size(83, 17);
            this.CorrectoslabelControl.TabIndex = 5;
            this.CorrectoslabelControl.Text = "0";
            // 
            // ResumenradioGroup
            // 
            this.ResumenradioGroup.Location = new System.Drawing.Point(24, 0);
            this.ResumenradioGroup.Name = "ResumenradioGroup";
            this.ResumenradioGroup.Properties.AllowMouseWheel = false;
            this.ResumenradioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Correctos"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo en Auditanet"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Solo en ERP"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Todos")});
            this.ResumenradioGroup.Size = new System.Drawing.Size(150, 96);
            this.ResumenradioGroup.TabIndex = 4;
            this.ResumenradioGroup.SelectedIndexChanged += new System.EventHandler(this.ResumenradioGroup_SelectedIndexChanged);
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.Color.SpringGreen;
            this.panel4.Location = new System.Drawing.Point(7, 28);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(15, 15);
            this.panel4.TabIndex = 2;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.Color.LightSkyBlue;
            this.panel3.Location = new System.Drawing.Point(7, 49);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(15, 15);
            this.panel3.TabIndex = 1;
            // 
            // panel2
            // 
            this.panel2.BackColor = System.Drawing.Color.White;
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Location = new System.Drawing.Point(7, 6);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(15, 15);
            this.panel2.TabIndex = 0;
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.PagosgridControl);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 100);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(778, 321);
            this.panelControl1.TabIndex = 1;
            // 
            // PagosgridControl
            // 
            this.PagosgridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PagosgridControl.Location = new System.Drawing.Point(2, 2);
            this.PagosgridControl.MainView = this.PagosgridView;
            this.PagosgridControl.MenuManager = this.RibbonControl;
            this.PagosgridControl.Name = "PagosgridControl";
            this.PagosgridControl.Size = new System.Drawing.Size(774, 317);
            this.PagosgridControl.TabIndex = 1;
            this.PagosgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.PagosgridView});
            // 
            // PagosgridView
            // 
            this.PagosgridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.NoDocumentoPagoGridColumn,
            this.SeriesSatgridColum,
            this.FolioSatgridColumn,
            this.UUIDPAGOgridColumn,
            this.RfcEmisorSatgridColumn,
            this.RazonSocialEmisorSatgridColumn,
            this.FechaPagoSatgridColumn,
            this.MontogridColumn,
            this.IdDocumentogridColumn,
            this.AuditanetSatgridColumn,
            this.EmpresagridColumn});
            this.PagosgridView.GridControl = this.PagosgridControl;
            this.PagosgridView.GroupCount = 2;
            this.PagosgridView.Name = "PagosgridView";
            this.PagosgridView.OptionsBehavior.AlignGroupSummaryInGroupRow = DevExpress.Utils.DefaultBoolean.False;
            this.PagosgridView.OptionsBehavior.Editable = false;
            this.PagosgridView.OptionsBehavior.ReadOnly = true;
            this.PagosgridView.OptionsMenu.ShowGroupSortSummaryItems = false;
            this.PagosgridView.OptionsView.ShowFooter = true;
            this.PagosgridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.UUIDPAGOgridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.NoDocumentoPagoGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.PagosgridView.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.PagosgridView_RowStyle);
            // 
            // NoDocumentoPagoGridColumn
            // 
            this.NoDocumentoPagoGridColumn.Caption = "NoDocumentoPago";
            this.NoDocumentoPagoGridColumn.FieldName = "NoDocumentoPago";
            this.NoDocumentoPagoGridColumn.Name = "NoDocumentoPagoGridColumn";
            this.NoDocumentoPagoGridColumn.Visible = true;
            this.NoDocumentoPagoGridColumn.VisibleIndex = 0;
            // 
            // SeriesSatgridColum
            // 
            this.SeriesSatgridColum.Caption = "Serie SAT";
            this.SeriesSatgridColum.FieldName = "SeriePago";
            this.SeriesSatgridColum.Name = "SeriesSatgridColum";
            this.SeriesSatgridColum.OptionsColumn.AllowEdit = false;
            this.SeriesSatgridColum.OptionsColumn.ReadOnly = true;
            this.SeriesSatgridColum.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "SeriePago", "Total: {0}")});
            this.SeriesSatgridColum.Visible = true;
            this.SeriesSatgridColum.VisibleIndex = 0;
            // 
            // FolioSatgridColumn
            // 
            this.FolioSatgridColumn.Caption = "Folio SAT";
            this.FolioSatgridColumn.FieldName = "FolioPago";
            this.FolioSatgridColumn.Name = "FolioSatgridColumn";
            this.FolioSatgridColumn.OptionsColumn.AllowEdit = false;
            this.FolioSatgridColumn.OptionsColumn.ReadOnly = true;
            this.FolioSatgridColumn.Visible = true;
            this.FolioSatgridColumn.VisibleIndex = 1;
            this.FolioSatgridColumn.Width = 77;
            // 
            // UUIDPAGOgridColumn
            // 
            this.UUIDPAGOgridColumn.Caption = "UUID Pago";
            this.UUIDPAGOgridColumn.FieldName = "UUIDPago";
            this.UUIDPAGOgridColumn.Name = "UUIDPAGOgridColumn";
            this.UUIDPAGOgridColumn.Visible = true;
            this.UUIDPAGOgridColumn.VisibleIndex = 2;
            // 
            // RfcEmisorSatgridColumn
            // 
            this.RfcEmisorSatgridColumn.Caption = "RFC Emisor  SAT";
            this.RfcEmisorSatgridColumn.FieldName = "RFCProveedor";
            this.RfcEmisorSatgridColumn.Name = "RfcEmisorSatgridColumn";
            this.RfcEmisorSatgridColumn.OptionsColumn.AllowEdit = false;
            this.RfcEmisorSatgridColumn.OptionsColumn.ReadOnly = true;
            this.RfcEmisorSatgridColumn.Visible = true;
            this.RfcEmisorSatgridColumn.VisibleIndex = 2;
            this.RfcEmisorSatgridColumn.Width = 129;
            // 
            // RazonSocialEmisorSatgridColumn
            // 
            this.RazonSocialEmisorSatgridColumn.Caption = "Razon Social Emisor SAT";
            this.RazonSocialEmisorSatgridColumn.FieldName = "RazonSocialProveedor";
            this.RazonSocialEmisorSatgridColumn.Name = "RazonSocialEmisorSatgridColumn";
            this.RazonSocialEmisorSatgridColumn.OptionsColumn.AllowEdit = false;
            this.RazonSocialEmisorSatgridColumn.OptionsColumn.ReadOnly = true;
            this.RazonSocialEmisorSatgridColumn.Visible = true;
            this.RazonSocialEmisorSatgridColumn.VisibleIndex = 3;
            this.RazonSocialEmisorSatgridColumn.Width = 98;
            // 
            // FechaPagoSatgridColumn
            // 
            this.FechaPagoSatgridColumn.Caption = "Fecha Pago SAT";
            this.FechaPagoSatgridColumn.FieldName = "FechaPago";
            this.FechaPagoSatgridColumn.Name = "FechaPagoSatgridColumn";
            this.FechaPagoSatgridColumn.OptionsColumn.AllowEdit = false;
            this.FechaPagoSatgridColumn.OptionsColumn.ReadOnly = true;
            this.FechaPagoSatgridColumn.Visible = true;
            this.FechaPagoSatgridColumn.VisibleIndex = 4;
            this.FechaPagoSatgridColumn.Width = 112;
            // 
            // MontogridColumn
            // 
            this.MontogridColumn.Caption = "Monto SAT";
            this.MontogridColumn.DisplayFormat.FormatString = "c2";
            this.MontogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontogridColumn.FieldName = "MontoPago";
            this.MontogridColumn.Name = "MontogridColumn";
            this.MontogridColumn.OptionsColumn.AllowEdit = false;
            this.MontogridColumn.OptionsColumn.ReadOnly = true;
            this.MontogridColumn.Visible = true;
            this.MontogridColumn.VisibleIndex = 5;
            this.MontogridColumn.Width = 91;
            // 
            // IdDocumentogridColumn
            // 
            this.IdDocumentogridColumn.Caption = "UUID Factura SAT";
            this.IdDocumentogridColumn.FieldName = "UUIDFactura";
            this.IdDocumentogridColumn.Name = "IdDocumentogridColumn";
            this.IdDocumentogridColumn.OptionsColumn.AllowEdit = false;
            this.IdDocumentogridColumn.OptionsColumn.ReadOnly = true;
            this.IdDocumentogridColumn.Width = 160;
            // 
            // AuditanetSatgridColumn
            // 
            this.AuditanetSatgridColumn.Caption = "Auditanet SAT";
            this.AuditanetSatgridColumn.FieldName = "Auditanet";
            this.AuditanetSatgridColumn.Name = "AuditanetSatgridColumn";
            // 
            // EmpresagridColumn
            // 
            this.EmpresagridColumn.Caption = "Empresa";
            this.EmpresagridColumn.FieldName = "PagoERP";
            this.EmpresagridColumn.Name = "EmpresagridColumn";
            // 
            // xERP150010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(778, 582);
            this.Name = "xERP150010";
            this.Text = "Auditar Complemento de Pagos";
            this.Load += new System.EventHandler(this.xERP150010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HeaderpanelControl)).EndInit();
            this.HeaderpanelControl.ResumeLayout(false);
            this.HeaderpanelControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FfindateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FfindateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciodateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FIniciodateEdit.Properties)).EndInit();
            this.RadioGrouppanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResumenradioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.PagosgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PagosgridView)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportarExcelbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.Utils.ImageCollection Largeimage;
        private System.Windows.Forms.TabPage tabPage1;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn IdgMaestragridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn OrigengridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobantegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraEditors.PanelControl HeaderpanelControl;
        private System.Windows.Forms.Panel RadioGrouppanel;
        private DevExpress.XtraEditors.LabelControl TodoslabelControl;
        private DevExpress.XtraEditors.LabelControl SoloEmpresalabelControl;
        private DevExpress.XtraEditors.LabelControl SoloSATlabelControl;
        private DevExpress.XtraEditors.LabelControl CorrectoslabelControl;
        private DevExpress.XtraEditors.RadioGroup ResumenradioGroup;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        private DevExpress.XtraEditors.DateEdit FIniciodateEdit;
        private DevExpress.XtraEditors.LabelControl FechaIniciolabelControl;
        private DevExpress.XtraEditors.LabelControl FechaFinlabelControl;
        private DevExpress.XtraEditors.DateEdit FfindateEdit;
        private DevExpress.XtraEditors.SimpleButton BuscarsimpleButton;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraBars.BarButtonItem BuscarbarButtonItem;
        private DevExpress.XtraGrid.GridControl PagosgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView PagosgridView;
        private DevExpress.XtraGrid.Columns.GridColumn SeriesSatgridColum;
        private DevExpress.XtraGrid.Columns.GridColumn FolioSatgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDPAGOgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RfcEmisorSatgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorSatgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoSatgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MontogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IdDocumentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn AuditanetSatgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn EmpresagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn NoDocumentoPagoGridColumn;
    }
}
