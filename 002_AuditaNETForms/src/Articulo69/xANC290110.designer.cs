namespace AuditaNET.Forms.Articulo69
{
	partial class xANC290110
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC290110));
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExcelBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Art69tabPane = new DevExpress.XtraBars.Navigation.TabPane();
            this.Art69tabNavigationPage = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.Art69GridControl = new DevExpress.XtraGrid.GridControl();
            this.Art69gridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.RFCsgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocial69bgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Tipo69BgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PersonaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaInicialgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaPublicaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsArticulo69BgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaActualizacionLista69bgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaListaSAT69bgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaValidacionRFC69gridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.Art69BtabNavigationPage = new DevExpress.XtraBars.Navigation.TabNavigationPage();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.Art69BGridControl = new DevExpress.XtraGrid.GridControl();
            this.Art69BGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.InfoSATPresuntogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.InfoDOFPresuntogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.InfoDesvirtuaron = new DevExpress.XtraGrid.Columns.GridColumn();
            this.InfoDefinitivogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaSATPresuntogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaDOFPresuntogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaSATDesvirtuarongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaDOFDesvirtuarongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaSATDefinitivogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaDOFDefinitivogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaActualizacionListagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaListaSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsArticulo69gridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaValidacionRFCgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Art69tabPane)).BeginInit();
            this.Art69tabPane.SuspendLayout();
            this.Art69tabNavigationPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Art69GridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Art69gridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            this.Art69BtabNavigationPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Art69BGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Art69BGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ExcelBarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(790, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.Art69tabPane);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(790, 338);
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
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Opciones";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.ExcelBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // ExcelBarButtonItem
            // 
            this.ExcelBarButtonItem.Caption = "Excel";
            this.ExcelBarButtonItem.Id = 9;
            this.ExcelBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExcelBarButtonItem.Name = "ExcelBarButtonItem";
            this.ExcelBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelBarButtonItem_ItemClick);
            // 
            // Art69tabPane
            // 
            this.Art69tabPane.AllowCollapse = DevExpress.Utils.DefaultBoolean.Default;
            this.Art69tabPane.Appearance.BackColor = System.Drawing.Color.White;
            this.Art69tabPane.Appearance.Options.UseBackColor = true;
            this.Art69tabPane.Controls.Add(this.Art69tabNavigationPage);
            this.Art69tabPane.Controls.Add(this.Art69BtabNavigationPage);
            this.Art69tabPane.Dock = System.Windows.Forms.DockStyle.Fill;
            this.Art69tabPane.Location = new System.Drawing.Point(0, 0);
            this.Art69tabPane.Name = "Art69tabPane";
            this.Art69tabPane.Pages.AddRange(new DevExpress.XtraBars.Navigation.NavigationPageBase[] {
            this.Art69tabNavigationPage,
            this.Art69BtabNavigationPage});
            this.Art69tabPane.RegularSize = new System.Drawing.Size(790, 338);
            this.Art69tabPane.SelectedPage = this.Art69tabNavigationPage;
            this.Art69tabPane.Size = new System.Drawing.Size(790, 338);
            this.Art69tabPane.TabIndex = 0;
            this.Art69tabPane.Text = "tabPane1";
            // 
            // Art69tabNavigationPage
            // 
            this.Art69tabNavigationPage.Appearance.BackColor = System.Drawing.Color.White;
            this.Art69tabNavigationPage.Appearance.Options.UseBackColor = true;
            this.Art69tabNavigationPage.Caption = "Articulo 69";
            this.Art69tabNavigationPage.Controls.Add(this.layoutControl1);
            this.Art69tabNavigationPage.Name = "Art69tabNavigationPage";
            this.Art69tabNavigationPage.Size = new System.Drawing.Size(790, 311);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.Art69GridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 311);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // Art69GridControl
            // 
            this.Art69GridControl.Location = new System.Drawing.Point(12, 12);
            this.Art69GridControl.MainView = this.Art69gridView;
            this.Art69GridControl.MenuManager = this.RibbonControl;
            this.Art69GridControl.Name = "Art69GridControl";
            this.Art69GridControl.Size = new System.Drawing.Size(766, 287);
            this.Art69GridControl.TabIndex = 0;
            this.Art69GridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.Art69gridView});
            // 
            // Art69gridView
            // 
            this.Art69gridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.RFCsgridColumn,
            this.RazonSocial69bgridColumn,
            this.Tipo69BgridColumn,
            this.PersonaGridColumn,
            this.FechaInicialgridColumn,
            this.FechaPublicaciongridColumn,
            this.IsArticulo69BgridColumn,
            this.FechaActualizacionLista69bgridColumn,
            this.FechaListaSAT69bgridColumn,
            this.FechaValidacionRFC69gridColumn});
            this.Art69gridView.GridControl = this.Art69GridControl;
            this.Art69gridView.Name = "Art69gridView";
            this.Art69gridView.OptionsView.ColumnAutoWidth = false;
            // 
            // RFCsgridColumn
            // 
            this.RFCsgridColumn.Caption = "RFC";
            this.RFCsgridColumn.FieldName = "RFC";
            this.RFCsgridColumn.Name = "RFCsgridColumn";
            this.RFCsgridColumn.Visible = true;
            this.RFCsgridColumn.VisibleIndex = 0;
            // 
            // RazonSocial69bgridColumn
            // 
            this.RazonSocial69bgridColumn.Caption = "Razón Social";
            this.RazonSocial69bgridColumn.FieldName = "Nombre";
            this.RazonSocial69bgridColumn.Name = "RazonSocial69bgridColumn";
            this.RazonSocial69bgridColumn.Visible = true;
            this.RazonSocial69bgridColumn.VisibleIndex = 1;
            // 
            // Tipo69BgridColumn
            // 
            this.Tipo69BgridColumn.Caption = "Tipo";
            this.Tipo69BgridColumn.FieldName = "Tipo";
            this.Tipo69BgridColumn.Name = "Tipo69BgridColumn";
            this.Tipo69BgridColumn.Visible = true;
            this.Tipo69BgridColumn.VisibleIndex = 2;
            // 
            // PersonaGridColumn
            // 
            this.PersonaGridColumn.Caption = "Persona";
            this.PersonaGridColumn.FieldName = "Persona";
            this.PersonaGridColumn.Name = "PersonaGridColumn";
            this.PersonaGridColumn.Visible = true;
            this.PersonaGridColumn.VisibleIndex = 3;
            // 
            // FechaInicialgridColumn
            // 
            this.FechaInicialgridColumn.Caption = "Fecha Inicial";
            this.FechaInicialgridColumn.FieldName = "FechaIni";
            this.FechaInicialgridColumn.Name = "FechaInicialgridColumn";
            this.FechaInicialgridColumn.Visible = true;
            this.FechaInicialgridColumn.VisibleIndex = 4;
            // 
            // FechaPublicaciongridColumn
            // 
            this.FechaPublicaciongridColumn.Caption = "Fecha Publicacion";
            this.FechaPublicaciongridColumn.FieldName = "FechaPub";
            this.FechaPublicaciongridColumn.Name = "FechaPublicaciongridColumn";
            this.FechaPublicaciongridColumn.Visible = true;
            this.FechaPublicaciongridColumn.VisibleIndex = 5;
            // 
            // IsArticulo69BgridColumn
            // 
            this.IsArticulo69BgridColumn.Caption = "IsArticulo69";
            this.IsArticulo69BgridColumn.FieldName = "IsArticulo69";
            this.IsArticulo69BgridColumn.Name = "IsArticulo69BgridColumn";
            // 
            // FechaActualizacionLista69bgridColumn
            // 
            this.FechaActualizacionLista69bgridColumn.Caption = "Fecha Actualización Lista";
            this.FechaActualizacionLista69bgridColumn.FieldName = "FHA_CAMBIO_DOC";
            this.FechaActualizacionLista69bgridColumn.Name = "FechaActualizacionLista69bgridColumn";
            this.FechaActualizacionLista69bgridColumn.Visible = true;
            this.FechaActualizacionLista69bgridColumn.VisibleIndex = 6;
            // 
            // FechaListaSAT69bgridColumn
            // 
            this.FechaListaSAT69bgridColumn.Caption = "Fecha Lista SAT";
            this.FechaListaSAT69bgridColumn.FieldName = "FHA_CAMBIO_SAT";
            this.FechaListaSAT69bgridColumn.Name = "FechaListaSAT69bgridColumn";
            this.FechaListaSAT69bgridColumn.Visible = true;
            this.FechaListaSAT69bgridColumn.VisibleIndex = 7;
            // 
            // FechaValidacionRFC69gridColumn
            // 
            this.FechaValidacionRFC69gridColumn.Caption = "Fecha Validación RFC";
            this.FechaValidacionRFC69gridColumn.FieldName = "FHA_CAMBIO";
            this.FechaValidacionRFC69gridColumn.Name = "FechaValidacionRFC69gridColumn";
            this.FechaValidacionRFC69gridColumn.Visible = true;
            this.FechaValidacionRFC69gridColumn.VisibleIndex = 8;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem2});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 311);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.Art69GridControl;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(770, 291);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // Art69BtabNavigationPage
            // 
            this.Art69BtabNavigationPage.Appearance.BackColor = System.Drawing.Color.White;
            this.Art69BtabNavigationPage.Appearance.Options.UseBackColor = true;
            this.Art69BtabNavigationPage.Caption = "Articulo 69B";
            this.Art69BtabNavigationPage.Controls.Add(this.layoutControl2);
            this.Art69BtabNavigationPage.Name = "Art69BtabNavigationPage";
            this.Art69BtabNavigationPage.Size = new System.Drawing.Size(790, 311);
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.Art69BGridControl);
            this.layoutControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl2.Location = new System.Drawing.Point(0, 0);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl2.Root = this.layoutControlGroup2;
            this.layoutControl2.Size = new System.Drawing.Size(790, 311);
            this.layoutControl2.TabIndex = 0;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // Art69BGridControl
            // 
            gridLevelNode1.RelationName = "Level1";
            this.Art69BGridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.Art69BGridControl.Location = new System.Drawing.Point(12, 12);
            this.Art69BGridControl.MainView = this.Art69BGridView;
            this.Art69BGridControl.MenuManager = this.RibbonControl;
            this.Art69BGridControl.Name = "Art69BGridControl";
            this.Art69BGridControl.Size = new System.Drawing.Size(766, 287);
            this.Art69BGridControl.TabIndex = 0;
            this.Art69BGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.Art69BGridView});
            // 
            // Art69BGridView
            // 
            this.Art69BGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdGridColumn,
            this.RFCGridColumn,
            this.RazonSocialgridColumn,
            this.TipogridColumn,
            this.InfoSATPresuntogridColumn,
            this.InfoDOFPresuntogridColumn,
            this.InfoDesvirtuaron,
            this.InfoDefinitivogridColumn,
            this.FechaSATPresuntogridColumn,
            this.FechaDOFPresuntogridColumn,
            this.FechaSATDesvirtuarongridColumn,
            this.FechaDOFDesvirtuarongridColumn,
            this.FechaSATDefinitivogridColumn,
            this.FechaDOFDefinitivogridColumn,
            this.FechaActualizacionListagridColumn,
            this.FechaListaSATgridColumn,
            this.IsArticulo69gridColumn,
            this.FechaValidacionRFCgridColumn});
            this.Art69BGridView.GridControl = this.Art69BGridControl;
            this.Art69BGridView.Name = "Art69BGridView";
            this.Art69BGridView.OptionsView.ColumnAutoWidth = false;
            // 
            // IdGridColumn
            // 
            this.IdGridColumn.Caption = "Id";
            this.IdGridColumn.FieldName = "Id";
            this.IdGridColumn.Name = "IdGridColumn";
            this.IdGridColumn.Visible = true;
            this.IdGridColumn.VisibleIndex = 0;
            // 
            // RFCGridColumn
            // 
            this.RFCGridColumn.Caption = "RFC";
            this.RFCGridColumn.FieldName = "RFC";
            this.RFCGridColumn.Name = "RFCGridColumn";
            this.RFCGridColumn.Visible = true;
            this.RFCGridColumn.VisibleIndex = 1;
            // 
            // RazonSocialgridColumn
            // 
            this.RazonSocialgridColumn.Caption = "Razón Social";
            this.RazonSocialgridColumn.FieldName = "Nombre";
            this.RazonSocialgridColumn.Name = "RazonSocialgridColumn";
            this.RazonSocialgridColumn.Visible = true;
            this.RazonSocialgridColumn.VisibleIndex = 2;
            // 
            // TipogridColumn
            // 
            this.TipogridColumn.Caption = "Tipo";
            this.TipogridColumn.FieldName = "Tipo";
            this.TipogridColumn.Name = "TipogridColumn";
            this.TipogridColumn.Visible = true;
            this.TipogridColumn.VisibleIndex = 3;
            // 
            // InfoSATPresuntogridColumn
            // 
            this.InfoSATPresuntogridColumn.Caption = "InfoSATPresunto";
            this.InfoSATPresuntogridColumn.FieldName = "Infosatpresunto";
            this.InfoSATPresuntogridColumn.Name = "InfoSATPresuntogridColumn";
            this.InfoSATPresuntogridColumn.Visible = true;
            this.InfoSATPresuntogridColumn.VisibleIndex = 4;
            // 
            // InfoDOFPresuntogridColumn
            // 
            this.InfoDOFPresuntogridColumn.Caption = "InfoDOFPresunto";
            this.InfoDOFPresuntogridColumn.FieldName = "Infodofpresunto";
            this.InfoDOFPresuntogridColumn.Name = "InfoDOFPresuntogridColumn";
            this.InfoDOFPresuntogridColumn.Visible = true;
            this.InfoDOFPresuntogridColumn.VisibleIndex = 5;
            // 
            // InfoDesvirtuaron
            // 
            this.InfoDesvirtuaron.Caption = "InfoDesvirtuaron";
            this.InfoDesvirtuaron.FieldName = "Infodesvirtuaron";
            this.InfoDesvirtuaron.Name = "InfoDesvirtuaron";
            this.InfoDesvirtuaron.Visible = true;
            this.InfoDesvirtuaron.VisibleIndex = 6;
            // 
            // InfoDefinitivogridColumn
            // 
            this.InfoDefinitivogridColumn.Caption = "InfoDefinitivo";
            this.InfoDefinitivogridColumn.FieldName = "Infodefinitivo";
            this.InfoDefinitivogridColumn.Name = "InfoDefinitivogridColumn";
            this.InfoDefinitivogridColumn.Visible = true;
            this.InfoDefinitivogridColumn.VisibleIndex = 7;
            // 
            // FechaSATPresuntogridColumn
            // 
            this.FechaSATPresuntogridColumn.Caption = "FechaSATPresunto";
            this.FechaSATPresuntogridColumn.FieldName = "fhasatpresunto";
            this.FechaSATPresuntogridColumn.Name = "FechaSATPresuntogridColumn";
            this.FechaSATPresuntogridColumn.Visible = true;
            this.FechaSATPresuntogridColumn.VisibleIndex = 8;
            // 
            // FechaDOFPresuntogridColumn
            // 
            this.FechaDOFPresuntogridColumn.Caption = "FechaDOFPresunto";
            this.FechaDOFPresuntogridColumn.FieldName = "fhadofpresunto";
            this.FechaDOFPresuntogridColumn.Name = "FechaDOFPresuntogridColumn";
            this.FechaDOFPresuntogridColumn.Visible = true;
            this.FechaDOFPresuntogridColumn.VisibleIndex = 9;
            // 
            // FechaSATDesvirtuarongridColumn
            // 
            this.FechaSATDesvirtuarongridColumn.Caption = "FechaSATDesvirtuaron";
            this.FechaSATDesvirtuarongridColumn.FieldName = "fhasatdesvirtuaron";
            this.FechaSATDesvirtuarongridColumn.Name = "FechaSATDesvirtuarongridColumn";
            this.FechaSATDesvirtuarongridColumn.Visible = true;
            this.FechaSATDesvirtuarongridColumn.VisibleIndex = 10;
            // 
            // FechaDOFDesvirtuarongridColumn
            // 
            this.FechaDOFDesvirtuarongridColumn.Caption = "FechaDOFDesvirtuaron";
            this.FechaDOFDesvirtuarongridColumn.FieldName = "fhadofdesvirtuaron";
            this.FechaDOFDesvirtuarongridColumn.Name = "FechaDOFDesvirtuarongridColumn";
            this.FechaDOFDesvirtuarongridColumn.Visible = true;
            this.FechaDOFDesvirtuarongridColumn.VisibleIndex = 11;
            // 
            // FechaSATDefinitivogridColumn
            // 
            this.FechaSATDefinitivogridColumn.Caption = "FechaSATDefinitivo";
            this.FechaSATDefinitivogridColumn.FieldName = "fhasatdefinitivo";
            this.FechaSATDefinitivogridColumn.Name = "FechaSATDefinitivogridColumn";
            this.FechaSATDefinitivogridColumn.Visible = true;
            this.FechaSATDefinitivogridColumn.VisibleIndex = 12;
            // 
            // FechaDOFDefinitivogridColumn
            // 
            this.FechaDOFDefinitivogridColumn.Caption = "FechaDOFDefinitivo";
            this.FechaDOFDefinitivogridColumn.FieldName = "fhadofdefinitivo";
            this.FechaDOFDefinitivogridColumn.Name = "FechaDOFDefinitivogridColumn";
            this.FechaDOFDefinitivogridColumn.Visible = true;
            this.FechaDOFDefinitivogridColumn.VisibleIndex = 13;
            // 
            // FechaActualizacionListagridColumn
            // 
            this.FechaActualizacionListagridColumn.Caption = "Fecha Actualización Lista";
            this.FechaActualizacionListagridColumn.FieldName = "FHA_CAMBIO_DOC";
            this.FechaActualizacionListagridColumn.Name = "FechaActualizacionListagridColumn";
            this.FechaActualizacionListagridColumn.Visible = true;
            this.FechaActualizacionListagridColumn.VisibleIndex = 14;
            // 
            // FechaListaSATgridColumn
            // 
            this.FechaListaSATgridColumn.Caption = "FechaListaSAT";
            this.FechaListaSATgridColumn.FieldName = "FHA_CAMBIO_SAT";
            this.FechaListaSATgridColumn.Name = "FechaListaSATgridColumn";
            this.FechaListaSATgridColumn.Visible = true;
            this.FechaListaSATgridColumn.VisibleIndex = 15;
            // 
            // IsArticulo69gridColumn
            // 
            this.IsArticulo69gridColumn.Caption = "Articulo69";
            this.IsArticulo69gridColumn.FieldName = "IsArticulo69";
            this.IsArticulo69gridColumn.Name = "IsArticulo69gridColumn";
            // 
            // FechaValidacionRFCgridColumn
            // 
            this.FechaValidacionRFCgridColumn.Caption = "FechaValidacionRFC";
            this.FechaValidacionRFCgridColumn.FieldName = "FHA_CAMBIO";
            this.FechaValidacionRFCgridColumn.Name = "FechaValidacionRFCgridColumn";
            this.FechaValidacionRFCgridColumn.Visible = true;
            this.FechaValidacionRFCgridColumn.VisibleIndex = 16;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup2.GroupBordersVisible = false;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1});
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(790, 311);
            this.layoutControlGroup2.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.Art69BGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(770, 291);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // xANC290110
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 499);
            this.Name = "xANC290110";
            this.Text = "Historial de Lista Negra";
            this.Load += new System.EventHandler(this.xANC290110_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Art69tabPane)).EndInit();
            this.Art69tabPane.ResumeLayout(false);
            this.Art69tabNavigationPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.Art69GridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Art69gridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            this.Art69BtabNavigationPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.Art69BGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Art69BGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

		}

		#endregion

		private DevExpress.XtraBars.BarButtonItem ExcelBarButtonItem;
		private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
		private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
		private DevExpress.XtraBars.Navigation.TabPane Art69tabPane;
		private DevExpress.XtraBars.Navigation.TabNavigationPage Art69tabNavigationPage;
		private DevExpress.XtraLayout.LayoutControl layoutControl1;
		private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
		private DevExpress.XtraBars.Navigation.TabNavigationPage Art69BtabNavigationPage;
		private DevExpress.XtraLayout.LayoutControl layoutControl2;
		private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
		private DevExpress.XtraGrid.GridControl Art69GridControl;
		private DevExpress.XtraGrid.Views.Grid.GridView Art69gridView;
		private DevExpress.XtraGrid.Columns.GridColumn RFCsgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn RazonSocial69bgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn Tipo69BgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn PersonaGridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaInicialgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaPublicaciongridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn IsArticulo69BgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaListaSAT69bgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaActualizacionLista69bgridColumn;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
		private DevExpress.XtraGrid.GridControl Art69BGridControl;
		private DevExpress.XtraGrid.Views.Grid.GridView Art69BGridView;
		private DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn RFCGridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn RazonSocialgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn TipogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn InfoSATPresuntogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn InfoDOFPresuntogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn InfoDesvirtuaron;
		private DevExpress.XtraGrid.Columns.GridColumn InfoDefinitivogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaSATPresuntogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaDOFPresuntogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaSATDesvirtuarongridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaDOFDesvirtuarongridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaSATDefinitivogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaDOFDefinitivogridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaListaSATgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaActualizacionListagridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn FechaValidacionRFCgridColumn;
		private DevExpress.XtraGrid.Columns.GridColumn IsArticulo69gridColumn;
		private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
		private DevExpress.XtraGrid.Columns.GridColumn FechaValidacionRFC69gridColumn;
	}
}
