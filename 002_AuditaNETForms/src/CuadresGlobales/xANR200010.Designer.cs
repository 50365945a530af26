namespace AuditaNET.Forms.CuadresGlobales
{
	partial class xANR200010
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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR200010));
			this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
			this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
			this.ExportarExcelBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
			this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
			this.VerFaltantesBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
			this.dataLayoutControl1 = new DevExpress.XtraDataLayout.DataLayoutControl();
			this.ProjectsLookUpEdit = new DevExpress.XtraEditors.LookUpEdit();
			this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
			this.PorcentajeDescargasPivotGridControl = new DevExpress.XtraPivotGrid.PivotGridControl();
			this.MesPivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
			this.ProjectPivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
			this.PorcentajePivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
			this.AnioSpinEdit = new DevExpress.XtraEditors.SpinEdit();
			this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
			this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
			this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
			this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
			this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
			this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
			this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
			((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
			this.ClientPanel.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.dataLayoutControl1)).BeginInit();
			this.dataLayoutControl1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ProjectsLookUpEdit.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.PorcentajeDescargasPivotGridControl)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
			this.SuspendLayout();
			// 
			// RibbonControl
			// 
			this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
			this.RibbonControl.ExpandCollapseItem.Id = 0;
			this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ExportarExcelBarButtonItem,
            this.VerFaltantesBarButtonItem});
			this.RibbonControl.MaxItemId = 15;
			this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
			this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
			this.RibbonControl.SearchEditItem.EditWidth = 150;
			this.RibbonControl.SearchEditItem.Id = -5000;
			this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
			this.RibbonControl.Size = new System.Drawing.Size(800, 130);
			this.RibbonControl.Toolbar.ShowCustomizeItem = false;
			// 
			// ClientPanel
			// 
			this.ClientPanel.Controls.Add(this.dataLayoutControl1);
			this.ClientPanel.Location = new System.Drawing.Point(0, 130);
			this.ClientPanel.Size = new System.Drawing.Size(800, 289);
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
			this.ribbonPage1.Text = "Opciones";
			// 
			// ribbonPageGroup1
			// 
			this.ribbonPageGroup1.ItemLinks.Add(this.ExportarExcelBarButtonItem);
			this.ribbonPageGroup1.Name = "ribbonPageGroup1";
			this.ribbonPageGroup1.Text = "General";
			// 
			// ExportarExcelBarButtonItem
			// 
			this.ExportarExcelBarButtonItem.Caption = "Exportar a Excel";
			this.ExportarExcelBarButtonItem.Id = 11;
			this.ExportarExcelBarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources._2;
			this.ExportarExcelBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
			this.ExportarExcelBarButtonItem.Name = "ExportarExcelBarButtonItem";
			this.ExportarExcelBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarExcelBarButtonItem_ItemClick);
			// 
			// ribbonPageGroup2
			// 
			this.ribbonPageGroup2.ItemLinks.Add(this.VerFaltantesBarButtonItem);
			this.ribbonPageGroup2.Name = "ribbonPageGroup2";
			this.ribbonPageGroup2.Text = "Procesos";
			// 
			// VerFaltantesBarButtonItem
			// 
			this.VerFaltantesBarButtonItem.Caption = "Ver Faltantes.";
			this.VerFaltantesBarButtonItem.Id = 14;
			this.VerFaltantesBarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources.Order;
			this.VerFaltantesBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Order;
			this.VerFaltantesBarButtonItem.Name = "VerFaltantesBarButtonItem";
			this.VerFaltantesBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerFaltantesBarButtonItem_ItemClick);
			// 
			// dataLayoutControl1
			// 
			this.dataLayoutControl1.Controls.Add(this.ProjectsLookUpEdit);
			this.dataLayoutControl1.Controls.Add(this.SearchSimpleButton);
			this.dataLayoutControl1.Controls.Add(this.PorcentajeDescargasPivotGridControl);
			this.dataLayoutControl1.Controls.Add(this.AnioSpinEdit);
			this.dataLayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
			this.dataLayoutControl1.Location = new System.Drawing.Point(0, 0);
			this.dataLayoutControl1.Name = "dataLayoutControl1";
			this.dataLayoutControl1.Root = this.Root;
			this.dataLayoutControl1.Size = new System.Drawing.Size(800, 289);
			this.dataLayoutControl1.TabIndex = 0;
			this.dataLayoutControl1.Text = "dataLayoutControl1";
			// 
			// ProjectsLookUpEdit
			// 
			this.ProjectsLookUpEdit.Location = new System.Drawing.Point(384, 12);
			this.ProjectsLookUpEdit.MenuManager = this.RibbonControl;
			this.ProjectsLookUpEdit.Name = "ProjectsLookUpEdit";
			this.ProjectsLookUpEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.ProjectsLookUpEdit.Properties.Columns.AddRange(new DevExpress.XtraEditors.Controls.LookUpColumnInfo[] {
            new DevExpress.XtraEditors.Controls.LookUpColumnInfo("PROJECTID", "ID"),
            new DevExpress.XtraEditors.Controls.LookUpColumnInfo("PROJECTNAME", "PROYECTO")});
			this.ProjectsLookUpEdit.Properties.DropDownRows = 10;
			this.ProjectsLookUpEdit.Size = new System.Drawing.Size(279, 20);
			this.ProjectsLookUpEdit.StyleController = this.dataLayoutControl1;
			this.ProjectsLookUpEdit.TabIndex = 8;
			// 
			// SearchSimpleButton
			// 
			this.SearchSimpleButton.Location = new System.Drawing.Point(707, 12);
			this.SearchSimpleButton.Name = "SearchSimpleButton";
			this.SearchSimpleButton.Size = new System.Drawing.Size(81, 22);
			this.SearchSimpleButton.StyleController = this.dataLayoutControl1;
			this.SearchSimpleButton.TabIndex = 7;
			this.SearchSimpleButton.Text = "Buscar";
			this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
			// 
			// PorcentajeDescargasPivotGridControl
			// 
			this.PorcentajeDescargasPivotGridControl.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.MesPivotGridField,
            this.ProjectPivotGridField,
            this.PorcentajePivotGridField});
			this.PorcentajeDescargasPivotGridControl.Location = new System.Drawing.Point(12, 38);
			this.PorcentajeDescargasPivotGridControl.MenuManager = this.RibbonControl;
			this.PorcentajeDescargasPivotGridControl.Name = "PorcentajeDescargasPivotGridControl";
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowColumnGrandTotalHeader = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowColumnGrandTotals = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowColumnHeaders = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowColumnTotals = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowDataHeaders = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowRowGrandTotalHeader = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowRowGrandTotals = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowRowHeaders = false;
			this.PorcentajeDescargasPivotGridControl.OptionsView.ShowRowTotals = false;
			this.PorcentajeDescargasPivotGridControl.Size = new System.Drawing.Size(776, 239);
			this.PorcentajeDescargasPivotGridControl.TabIndex = 4;
			this.PorcentajeDescargasPivotGridControl.CustomAppearance += new DevExpress.XtraPivotGrid.PivotCustomAppearanceEventHandler(this.PorcentajeDescargasPivotGridControl_CustomAppearance);
			// 
			// MesPivotGridField
			// 
			this.MesPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
			this.MesPivotGridField.AreaIndex = 0;
			this.MesPivotGridField.FieldName = "MES";
			this.MesPivotGridField.Name = "MesPivotGridField";
			// 
			// ProjectPivotGridField
			// 
			this.ProjectPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
			this.ProjectPivotGridField.AreaIndex = 0;
			this.ProjectPivotGridField.FieldName = "PROYECTO";
			this.ProjectPivotGridField.Name = "ProjectPivotGridField";
			// 
			// PorcentajePivotGridField
			// 
			this.PorcentajePivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
			this.PorcentajePivotGridField.AreaIndex = 0;
			this.PorcentajePivotGridField.FieldName = "PORCENTAJE";
			this.PorcentajePivotGridField.Name = "PorcentajePivotGridField";
			// 
			// AnioSpinEdit
			// 
			this.AnioSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
			this.AnioSpinEdit.Location = new System.Drawing.Point(60, 12);
			this.AnioSpinEdit.MenuManager = this.RibbonControl;
			this.AnioSpinEdit.Name = "AnioSpinEdit";
			this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
			this.AnioSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
			this.AnioSpinEdit.Properties.EditValueChangedFiringMode = DevExpress.XtraEditors.Controls.EditValueChangedFiringMode.Buffered;
			this.AnioSpinEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.None;
			this.AnioSpinEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
			this.AnioSpinEdit.Size = new System.Drawing.Size(249, 20);
			this.AnioSpinEdit.StyleController = this.dataLayoutControl1;
			this.AnioSpinEdit.TabIndex = 5;
			// 
			// Root
			// 
			this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
			this.Root.GroupBordersVisible = false;
			this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.layoutControlItem4,
            this.emptySpaceItem2,
            this.layoutControlItem3,
            this.emptySpaceItem3});
			this.Root.Name = "Root";
			this.Root.Size = new System.Drawing.Size(800, 289);
			this.Root.TextVisible = false;
			// 
			// layoutControlItem1
			// 
			this.layoutControlItem1.Control = this.PorcentajeDescargasPivotGridControl;
			this.layoutControlItem1.Location = new System.Drawing.Point(0, 26);
			this.layoutControlItem1.Name = "layoutControlItem1";
			this.layoutControlItem1.Size = new System.Drawing.Size(780, 243);
			this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
			this.layoutControlItem1.TextVisible = false;
			// 
			// layoutControlItem2
			// 
			this.layoutControlItem2.Control = this.AnioSpinEdit;
			this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
			this.layoutControlItem2.MaxSize = new System.Drawing.Size(301, 26);
			this.layoutControlItem2.MinSize = new System.Drawing.Size(301, 26);
			this.layoutControlItem2.Name = "layoutControlItem2";
			this.layoutControlItem2.Size = new System.Drawing.Size(301, 26);
			this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
			this.layoutControlItem2.Text = "Año";
			this.layoutControlItem2.TextSize = new System.Drawing.Size(45, 13);
			// 
			// layoutControlItem4
			// 
			this.layoutControlItem4.Control = this.SearchSimpleButton;
			this.layoutControlItem4.Location = new System.Drawing.Point(695, 0);
			this.layoutControlItem4.MaxSize = new System.Drawing.Size(85, 26);
			this.layoutControlItem4.MinSize = new System.Drawing.Size(85, 26);
			this.layoutControlItem4.Name = "layoutControlItem4";
			this.layoutControlItem4.Size = new System.Drawing.Size(85, 26);
			this.layoutControlItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
			this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
			this.layoutControlItem4.TextVisible = false;
			// 
			// emptySpaceItem2
			// 
			this.emptySpaceItem2.AllowHotTrack = false;
			this.emptySpaceItem2.Location = new System.Drawing.Point(301, 0);
			this.emptySpaceItem2.MaxSize = new System.Drawing.Size(23, 26);
			this.emptySpaceItem2.MinSize = new System.Drawing.Size(23, 26);
			this.emptySpaceItem2.Name = "emptySpaceItem2";
			this.emptySpaceItem2.Size = new System.Drawing.Size(23, 26);
			this.emptySpaceItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
			this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
			// 
			// layoutControlItem3
			// 
			this.layoutControlItem3.Control = this.ProjectsLookUpEdit;
			this.layoutControlItem3.Location = new System.Drawing.Point(324, 0);
			this.layoutControlItem3.MaxSize = new System.Drawing.Size(331, 26);
			this.layoutControlItem3.MinSize = new System.Drawing.Size(331, 26);
			this.layoutControlItem3.Name = "layoutControlItem3";
			this.layoutControlItem3.Size = new System.Drawing.Size(331, 26);
			this.layoutControlItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
			this.layoutControlItem3.Text = "Empresa:";
			this.layoutControlItem3.TextSize = new System.Drawing.Size(45, 13);
			// 
			// emptySpaceItem3
			// 
			this.emptySpaceItem3.AllowHotTrack = false;
			this.emptySpaceItem3.Location = new System.Drawing.Point(655, 0);
			this.emptySpaceItem3.MaxSize = new System.Drawing.Size(40, 26);
			this.emptySpaceItem3.MinSize = new System.Drawing.Size(40, 26);
			this.emptySpaceItem3.Name = "emptySpaceItem3";
			this.emptySpaceItem3.Size = new System.Drawing.Size(40, 26);
			this.emptySpaceItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
			this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
			// 
			// xANR200010
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(800, 450);
			this.FechaCreacionFormulario = new System.DateTime(2022, 5, 26, 0, 0, 0, 0);
			this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANR200010.IconOptions.Icon")));
			this.Name = "xANR200010";
			this.ProgramadorAutor = "Autor Ejemplo";
			this.Text = "Metadatos VS CFDI";
			this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
			this.Load += new System.EventHandler(this.xANR200010_Load);
			((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
			this.ClientPanel.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.dataLayoutControl1)).EndInit();
			this.dataLayoutControl1.ResumeLayout(false);
			((System.ComponentModel.ISupportInitialize)(this.ProjectsLookUpEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.PorcentajeDescargasPivotGridControl)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
		private DevExpress.XtraDataLayout.DataLayoutControl dataLayoutControl1;
		private DevExpress.XtraPivotGrid.PivotGridControl PorcentajeDescargasPivotGridControl;
		private DevExpress.XtraPivotGrid.PivotGridField MesPivotGridField;
		private DevExpress.XtraPivotGrid.PivotGridField ProjectPivotGridField;
		private DevExpress.XtraPivotGrid.PivotGridField PorcentajePivotGridField;
		private DevExpress.XtraLayout.LayoutControlGroup Root;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
		private DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
		private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
		private DevExpress.XtraBars.BarButtonItem ExportarExcelBarButtonItem;
		private DevExpress.XtraBars.BarButtonItem VerFaltantesBarButtonItem;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
		private DevExpress.XtraEditors.LookUpEdit ProjectsLookUpEdit;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
		private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
		private DevExpress.XtraEditors.SpinEdit AnioSpinEdit;
	}
}
