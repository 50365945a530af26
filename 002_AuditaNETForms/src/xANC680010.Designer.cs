namespace AuditaNET.Forms
{
    partial class xANC680010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC680010));
            DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, null, true, true);
            this.RepositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.NominasGridControl = new DevExpress.XtraGrid.GridControl();
            this.NominasGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.GridColumn11 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn10 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn3 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn4 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn5 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn6 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn7 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn8 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn9 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn12 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn13 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn2 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumn14 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.VisualizarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VerXMLBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExportarXMLBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportarPDFBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup3 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ShowCancelledBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem6 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem7 = new DevExpress.XtraBars.BarButtonItem();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.TypeDateRadioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.MesComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.AnioTimeEdit = new DevExpress.XtraEditors.TimeEdit();
            this.Label2 = new System.Windows.Forms.Label();
            this.Label1 = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominasGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominasGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TypeDateRadioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioTimeEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.VisualizarButtonItem,
            this.VerXMLBarButtonItem,
            this.ExportarXMLBarButtonItem,
            this.ExportarPDFBarButtonItem,
            this.ShowCancelledBarButtonItem,
            this.barButtonItem6,
            this.barButtonItem7});
            this.RibbonControl.MaxItemId = 16;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(1233, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Controls.Add(this.NominasGridControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(1233, 484);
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
            // splashScreenManager1
            // 
            splashScreenManager1.ClosingDelay = 500;
            // 
            // RepositoryItemCheckEdit1
            // 
            this.RepositoryItemCheckEdit1.AutoHeight = false;
            this.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1";
            // 
            // NominasGridControl
            // 
            this.NominasGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.NominasGridControl.Location = new System.Drawing.Point(0, 0);
            this.NominasGridControl.MainView = this.NominasGridView;
            this.NominasGridControl.MenuManager = this.RibbonControl;
            this.NominasGridControl.Name = "NominasGridControl";
            this.NominasGridControl.Size = new System.Drawing.Size(1233, 484);
            this.NominasGridControl.TabIndex = 2;
            this.NominasGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.NominasGridView});
            // 
            // NominasGridView
            // 
            this.NominasGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.GridColumn11,
            this.GridColumn10,
            this.GridColumn3,
            this.GridColumn4,
            this.GridColumn5,
            this.GridColumn6,
            this.GridColumn7,
            this.GridColumn8,
            this.GridColumn9,
            this.GridColumn12,
            this.GridColumn13,
            this.GridColumn1,
            this.GridColumn2,
            this.GridColumn14});
            this.NominasGridView.GridControl = this.NominasGridControl;
            this.NominasGridView.GroupCount = 3;
            this.NominasGridView.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", this.GridColumn9, "{0:C2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "RFC", this.GridColumn4, "Recibos: {0}")});
            this.NominasGridView.Name = "NominasGridView";
            this.NominasGridView.OptionsBehavior.Editable = false;
            this.NominasGridView.OptionsBehavior.ReadOnly = true;
            this.NominasGridView.OptionsPrint.AutoWidth = false;
            this.NominasGridView.OptionsView.ColumnAutoWidth = false;
            this.NominasGridView.OptionsView.ShowFooter = true;
            this.NominasGridView.OptionsView.ShowViewCaption = true;
            this.NominasGridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.GridColumn1, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.GridColumn2, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.GridColumn3, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.NominasGridView.ViewCaption = " ";
            // 
            // GridColumn11
            // 
            this.GridColumn11.Caption = "Departamento";
            this.GridColumn11.FieldName = "Departamento";
            this.GridColumn11.Name = "GridColumn11";
            this.GridColumn11.Visible = true;
            this.GridColumn11.VisibleIndex = 3;
            this.GridColumn11.Width = 155;
            // 
            // GridColumn10
            // 
            this.GridColumn10.Caption = "Num. Empleado";
            this.GridColumn10.FieldName = "NumEmpleado";
            this.GridColumn10.Name = "GridColumn10";
            this.GridColumn10.Visible = true;
            this.GridColumn10.VisibleIndex = 0;
            this.GridColumn10.Width = 83;
            // 
            // GridColumn3
            // 
            this.GridColumn3.Caption = "Fecha de pago";
            this.GridColumn3.FieldName = "FechaPago";
            this.GridColumn3.Name = "GridColumn3";
            this.GridColumn3.Visible = true;
            this.GridColumn3.VisibleIndex = 2;
            // 
            // GridColumn4
            // 
            this.GridColumn4.Caption = "RFC";
            this.GridColumn4.FieldName = "RFCReceptor";
            this.GridColumn4.Name = "GridColumn4";
            this.GridColumn4.Visible = true;
            this.GridColumn4.VisibleIndex = 1;
            this.GridColumn4.Width = 113;
            // 
            // GridColumn5
            // 
            this.GridColumn5.Caption = "Empleado";
            this.GridColumn5.FieldName = "RazonSocialReceptor";
            this.GridColumn5.Name = "GridColumn5";
            this.GridColumn5.Visible = true;
            this.GridColumn5.VisibleIndex = 2;
            this.GridColumn5.Width = 162;
            // 
            // GridColumn6
            // 
            this.GridColumn6.Caption = "Serie";
            this.GridColumn6.FieldName = "Serie";
            this.GridColumn6.Name = "GridColumn6";
            this.GridColumn6.Visible = true;
            this.GridColumn6.VisibleIndex = 4;
            this.GridColumn6.Width = 83;
            // 
            // GridColumn7
            // 
            this.GridColumn7.Caption = "Folio";
            this.GridColumn7.FieldName = "Folio";
            this.GridColumn7.Name = "GridColumn7";
            this.GridColumn7.Visible = true;
            this.GridColumn7.VisibleIndex = 5;
            this.GridColumn7.Width = 83;
            // 
            // GridColumn8
            // 
            this.GridColumn8.Caption = "UUID";
            this.GridColumn8.FieldName = "UUID";
            this.GridColumn8.Name = "GridColumn8";
            this.GridColumn8.Visible = true;
            this.GridColumn8.VisibleIndex = 6;
            this.GridColumn8.Width = 196;
            // 
            // GridColumn9
            // 
            this.GridColumn9.Caption = "Total";
            this.GridColumn9.DisplayFormat.FormatString = "C2";
            this.GridColumn9.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.GridColumn9.FieldName = "Total";
            this.GridColumn9.Name = "GridColumn9";
            this.GridColumn9.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:C2}")});
            this.GridColumn9.Visible = true;
            this.GridColumn9.VisibleIndex = 7;
            // 
            // GridColumn12
            // 
            this.GridColumn12.Caption = "Fecha de facturación";
            this.GridColumn12.FieldName = "FechaFacturacion";
            this.GridColumn12.Name = "GridColumn12";
            this.GridColumn12.Visible = true;
            this.GridColumn12.VisibleIndex = 8;
            // 
            // GridColumn13
            // 
            this.GridColumn13.Caption = "Fecha de timbrado";
            this.GridColumn13.FieldName = "FechaTimbrado";
            this.GridColumn13.Name = "GridColumn13";
            this.GridColumn13.Visible = true;
            this.GridColumn13.VisibleIndex = 9;
            // 
            // GridColumn1
            // 
            this.GridColumn1.Caption = "Tipo de nómina";
            this.GridColumn1.FieldName = "TipoNomina";
            this.GridColumn1.Name = "GridColumn1";
            this.GridColumn1.Visible = true;
            this.GridColumn1.VisibleIndex = 0;
            // 
            // GridColumn2
            // 
            this.GridColumn2.Caption = "Periodicidad de pago";
            this.GridColumn2.FieldName = "PeriodicidadPago";
            this.GridColumn2.Name = "GridColumn2";
            this.GridColumn2.Visible = true;
            this.GridColumn2.VisibleIndex = 0;
            // 
            // GridColumn14
            // 
            this.GridColumn14.Caption = "Cancelado";
            this.GridColumn14.ColumnEdit = this.RepositoryItemCheckEdit1;
            this.GridColumn14.FieldName = "Cancelado";
            this.GridColumn14.Name = "GridColumn14";
            this.GridColumn14.Visible = true;
            this.GridColumn14.VisibleIndex = 10;
            this.GridColumn14.Width = 83;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2,
            this.ribbonPageGroup3});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Recibos de Nomina";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.VisualizarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.VerXMLBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "General";
            // 
            // VisualizarButtonItem
            // 
            this.VisualizarButtonItem.Caption = "Visualizar";
            this.VisualizarButtonItem.Id = 9;
            this.VisualizarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._22;
            this.VisualizarButtonItem.Name = "VisualizarButtonItem";
            this.VisualizarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VisualizarButtonItem_ItemClick);
            // 
            // VerXMLBarButtonItem
            // 
            this.VerXMLBarButtonItem.Caption = "Ver XML";
            this.VerXMLBarButtonItem.Id = 10;
            this.VerXMLBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._5;
            this.VerXMLBarButtonItem.Name = "VerXMLBarButtonItem";
            this.VerXMLBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerXMLBarButtonItem_ItemClick);
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.ExportarXMLBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.ExportarPDFBarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Opciones";
            // 
            // ExportarXMLBarButtonItem
            // 
            this.ExportarXMLBarButtonItem.Caption = "Exportar XML";
            this.ExportarXMLBarButtonItem.Id = 11;
            this.ExportarXMLBarButtonItem.Name = "ExportarXMLBarButtonItem";
            this.ExportarXMLBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarXMLBarButtonItem_ItemClick);
            // 
            // ExportarPDFBarButtonItem
            // 
            this.ExportarPDFBarButtonItem.Caption = "Exportar PDF";
            this.ExportarPDFBarButtonItem.Id = 12;
            this.ExportarPDFBarButtonItem.Name = "ExportarPDFBarButtonItem";
            this.ExportarPDFBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarPDFBarButtonItem_ItemClick);
            // 
            // ribbonPageGroup3
            // 
            this.ribbonPageGroup3.ItemLinks.Add(this.ShowCancelledBarButtonItem);
            this.ribbonPageGroup3.ItemLinks.Add(this.barButtonItem6);
            this.ribbonPageGroup3.ItemLinks.Add(this.barButtonItem7);
            this.ribbonPageGroup3.Name = "ribbonPageGroup3";
            this.ribbonPageGroup3.Text = "Herramientas";
            // 
            // ShowCancelledBarButtonItem
            // 
            this.ShowCancelledBarButtonItem.Caption = "Mostrar Cancelados";
            this.ShowCancelledBarButtonItem.Id = 13;
            this.ShowCancelledBarButtonItem.Name = "ShowCancelledBarButtonItem";
            this.ShowCancelledBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowCancelledBarButtonItem_ItemClick);
            // 
            // barButtonItem6
            // 
            this.barButtonItem6.Caption = "Buscar";
            this.barButtonItem6.Id = 14;
            this.barButtonItem6.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._4;
            this.barButtonItem6.Name = "barButtonItem6";
            this.barButtonItem6.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem6_ItemClick);
            // 
            // barButtonItem7
            // 
            this.barButtonItem7.Caption = "Exportar a Excel";
            this.barButtonItem7.Id = 15;
            this.barButtonItem7.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.barButtonItem7.Name = "barButtonItem7";
            this.barButtonItem7.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem7_ItemClick);
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.TypeDateRadioGroup);
            this.panelControl1.Controls.Add(this.SearchSimpleButton);
            this.panelControl1.Controls.Add(this.MesComboBoxEdit);
            this.panelControl1.Controls.Add(this.AnioTimeEdit);
            this.panelControl1.Controls.Add(this.Label2);
            this.panelControl1.Controls.Add(this.Label1);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(1233, 30);
            this.panelControl1.TabIndex = 3;
            // 
            // TypeDateRadioGroup
            // 
            this.TypeDateRadioGroup.EditValue = ((short)(1));
            this.TypeDateRadioGroup.Location = new System.Drawing.Point(271, 3);
            this.TypeDateRadioGroup.MenuManager = this.RibbonControl;
            this.TypeDateRadioGroup.Name = "TypeDateRadioGroup";
            this.TypeDateRadioGroup.Properties.Appearance.BackColor = System.Drawing.Color.Transparent;
            this.TypeDateRadioGroup.Properties.Appearance.BackColor2 = System.Drawing.Color.Transparent;
            this.TypeDateRadioGroup.Properties.Appearance.BorderColor = System.Drawing.Color.Transparent;
            this.TypeDateRadioGroup.Properties.Appearance.Options.UseBackColor = true;
            this.TypeDateRadioGroup.Properties.Appearance.Options.UseBorderColor = true;
            this.TypeDateRadioGroup.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.TypeDateRadioGroup.Properties.GlyphAlignment = DevExpress.Utils.HorzAlignment.Default;
            this.TypeDateRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(((short)(1)), "Fecha Pago"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(((short)(2)), "Fecha Facturación")});
            this.TypeDateRadioGroup.Size = new System.Drawing.Size(237, 23);
            this.TypeDateRadioGroup.TabIndex = 13;
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(514, 3);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(75, 23);
            this.SearchSimpleButton.TabIndex = 12;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click_1);
            // 
            // MesComboBoxEdit
            // 
            this.MesComboBoxEdit.EditValue = "Enero";
            this.MesComboBoxEdit.Location = new System.Drawing.Point(165, 5);
            this.MesComboBoxEdit.MenuManager = this.RibbonControl;
            this.MesComboBoxEdit.Name = "MesComboBoxEdit";
            this.MesComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MesComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Enero",
            "Febrero",
            "Marzo",
            "Abril",
            "Mayo",
            "Junio",
            "Julio",
            "Agosto",
            "Septiembre",
            "Octubre",
            "Noviembre",
            "Diciembre"});
            this.MesComboBoxEdit.Size = new System.Drawing.Size(100, 20);
            this.MesComboBoxEdit.TabIndex = 11;
            // 
            // AnioTimeEdit
            // 
            this.AnioTimeEdit.EditValue = new System.DateTime(2018, 2, 22, 0, 0, 0, 0);
            this.AnioTimeEdit.Location = new System.Drawing.Point(43, 5);
            this.AnioTimeEdit.MenuManager = this.RibbonControl;
            this.AnioTimeEdit.Name = "AnioTimeEdit";
            this.AnioTimeEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioTimeEdit.Properties.Mask.EditMask = "yyyy";
            this.AnioTimeEdit.Size = new System.Drawing.Size(67, 20);
            this.AnioTimeEdit.TabIndex = 10;
            // 
            // Label2
            // 
            this.Label2.AutoSize = true;
            this.Label2.Location = new System.Drawing.Point(129, 8);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(30, 13);
            this.Label2.TabIndex = 9;
            this.Label2.Text = "Mes:";
            // 
            // Label1
            // 
            this.Label1.AutoSize = true;
            this.Label1.Location = new System.Drawing.Point(7, 8);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(30, 13);
            this.Label1.TabIndex = 8;
            this.Label1.Text = "Año:";
            // 
            // xANC680010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1233, 645);
            this.Name = "xANC680010";
            this.Text = "Nóminas Importadas";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC680010_FormClosing);
            this.Load += new System.EventHandler(this.xANC680010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominasGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominasGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TypeDateRadioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioTimeEdit.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal DevExpress.XtraGrid.GridControl NominasGridControl;
        internal DevExpress.XtraGrid.Views.Grid.GridView NominasGridView;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn11;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn10;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn3;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn4;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn5;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn6;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn7;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn8;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn9;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn12;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn13;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn1;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn2;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumn14;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem VisualizarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerXMLBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportarXMLBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportarPDFBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowCancelledBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem6;
        private DevExpress.XtraBars.BarButtonItem barButtonItem7;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup3;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        internal DevExpress.XtraEditors.RadioGroup TypeDateRadioGroup;
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        internal DevExpress.XtraEditors.ComboBoxEdit MesComboBoxEdit;
        internal DevExpress.XtraEditors.TimeEdit AnioTimeEdit;
        internal System.Windows.Forms.Label Label2;
        internal System.Windows.Forms.Label Label1;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit RepositoryItemCheckEdit1;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
    }
}
