namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC510110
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
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC510110));
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions1 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject1 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject2 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject3 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject4 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            this.gridView2 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.DEmitidoSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DRecibidoSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DEmitidoBDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DERecibidoBDGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ResumengridControl = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.BDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.StatusgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.MesgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RecomendaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemButtonEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.RFClabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SearchsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.MescomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.AniocomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.MetadatosbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.MasQuinientosbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.WebServicebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CorrerRecomendacionesbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ToosRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExcelLieanlbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResumengridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniocomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.MetadatosbarButtonItem,
            this.MasQuinientosbarButtonItem,
            this.WebServicebarButtonItem,
            this.CorrerRecomendacionesbarButtonItem,
            this.ExcelLieanlbarButtonItem});
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(790, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(790, 377);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.InsertImage(global::AuditaNET.Properties.Resources.warning1, "warning1", typeof(global::AuditaNET.Properties.Resources), 5);
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "warning1");
            // 
            // gridView2
            // 
            this.gridView2.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.DEmitidoSATgridColumn,
            this.DRecibidoSATgridColumn,
            this.DEmitidoBDgridColumn,
            this.DERecibidoBDGridColumn});
            this.gridView2.GridControl = this.ResumengridControl;
            this.gridView2.Name = "gridView2";
            this.gridView2.OptionsView.ShowGroupPanel = false;
            this.gridView2.OptionsView.ShowPreview = true;
            this.gridView2.PreviewFieldName = "Msj5";
            this.gridView2.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.gridView2_CustomDrawCell);
            // 
            // DEmitidoSATgridColumn
            // 
            this.DEmitidoSATgridColumn.Caption = "Emitidos [Metadatos]";
            this.DEmitidoSATgridColumn.FieldName = "EmitidoSAT";
            this.DEmitidoSATgridColumn.Name = "DEmitidoSATgridColumn";
            this.DEmitidoSATgridColumn.OptionsColumn.AllowEdit = false;
            this.DEmitidoSATgridColumn.OptionsColumn.ReadOnly = true;
            this.DEmitidoSATgridColumn.Visible = true;
            this.DEmitidoSATgridColumn.VisibleIndex = 0;
            // 
            // DRecibidoSATgridColumn
            // 
            this.DRecibidoSATgridColumn.Caption = "Recibidos [Metadatos]";
            this.DRecibidoSATgridColumn.FieldName = "RecibidoSAT";
            this.DRecibidoSATgridColumn.Name = "DRecibidoSATgridColumn";
            this.DRecibidoSATgridColumn.OptionsColumn.AllowEdit = false;
            this.DRecibidoSATgridColumn.OptionsColumn.ReadOnly = true;
            this.DRecibidoSATgridColumn.Visible = true;
            this.DRecibidoSATgridColumn.VisibleIndex = 1;
            // 
            // DEmitidoBDgridColumn
            // 
            this.DEmitidoBDgridColumn.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(192)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.DEmitidoBDgridColumn.AppearanceHeader.Options.UseBackColor = true;
            this.DEmitidoBDgridColumn.Caption = "Emitidos [AuditaNet]";
            this.DEmitidoBDgridColumn.FieldName = "EmitidosBD";
            this.DEmitidoBDgridColumn.Name = "DEmitidoBDgridColumn";
            this.DEmitidoBDgridColumn.OptionsColumn.AllowEdit = false;
            this.DEmitidoBDgridColumn.OptionsColumn.ReadOnly = true;
            this.DEmitidoBDgridColumn.Visible = true;
            this.DEmitidoBDgridColumn.VisibleIndex = 2;
            // 
            // DERecibidoBDGridColumn
            // 
            this.DERecibidoBDGridColumn.Caption = "Recibidos [AuditaNet]";
            this.DERecibidoBDGridColumn.FieldName = "RecibidosBD";
            this.DERecibidoBDGridColumn.Name = "DERecibidoBDGridColumn";
            this.DERecibidoBDGridColumn.OptionsColumn.AllowEdit = false;
            this.DERecibidoBDGridColumn.OptionsColumn.ReadOnly = true;
            this.DERecibidoBDGridColumn.Visible = true;
            this.DERecibidoBDGridColumn.VisibleIndex = 3;
            // 
            // ResumengridControl
            // 
            gridLevelNode1.LevelTemplate = this.gridView2;
            gridLevelNode1.RelationName = "Detalles";
            this.ResumengridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.ResumengridControl.Location = new System.Drawing.Point(12, 55);
            this.ResumengridControl.MainView = this.gridView1;
            this.ResumengridControl.MenuManager = this.RibbonControl;
            this.ResumengridControl.Name = "ResumengridControl";
            this.ResumengridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemButtonEdit1,
            this.repositoryItemCheckEdit2});
            this.ResumengridControl.Size = new System.Drawing.Size(766, 310);
            this.ResumengridControl.TabIndex = 4;
            this.ResumengridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1,
            this.gridView2});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.FechagridColumn,
            this.SATgridColumn,
            this.BDgridColumn,
            this.StatusgridColumn,
            this.MesgridColumn,
            this.RecomendaciongridColumn});
            this.gridView1.GridControl = this.ResumengridControl;
            this.gridView1.GroupCount = 1;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsDetail.DetailMode = DevExpress.XtraGrid.Views.Grid.DetailMode.Embedded;
            this.gridView1.OptionsMenu.ShowAddNewSummaryItem = DevExpress.Utils.DefaultBoolean.True;
            this.gridView1.OptionsMenu.ShowFooterItem = true;
            this.gridView1.OptionsView.ShowFooter = true;
            this.gridView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.MesgridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.gridView1.CustomDrawCell += new DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler(this.gridView1_CustomDrawCell);
            // 
            // FechagridColumn
            // 
            this.FechagridColumn.Caption = "Fecha";
            this.FechagridColumn.FieldName = "Fecha";
            this.FechagridColumn.Name = "FechagridColumn";
            this.FechagridColumn.OptionsColumn.AllowEdit = false;
            this.FechagridColumn.OptionsColumn.ReadOnly = true;
            this.FechagridColumn.Visible = true;
            this.FechagridColumn.VisibleIndex = 0;
            // 
            // SATgridColumn
            // 
            this.SATgridColumn.Caption = "Cantidad en Metadatos";
            this.SATgridColumn.FieldName = "SAT";
            this.SATgridColumn.Name = "SATgridColumn";
            this.SATgridColumn.OptionsColumn.AllowEdit = false;
            this.SATgridColumn.OptionsColumn.ReadOnly = true;
            this.SATgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "SAT", "Total: {0:#.##}")});
            this.SATgridColumn.Visible = true;
            this.SATgridColumn.VisibleIndex = 1;
            // 
            // BDgridColumn
            // 
            this.BDgridColumn.Caption = "Cantidad CFDI en AuditaNet";
            this.BDgridColumn.FieldName = "BD";
            this.BDgridColumn.Name = "BDgridColumn";
            this.BDgridColumn.OptionsColumn.AllowEdit = false;
            this.BDgridColumn.OptionsColumn.ReadOnly = true;
            this.BDgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "BD", "Total: {0:#.##}")});
            this.BDgridColumn.Visible = true;
            this.BDgridColumn.VisibleIndex = 2;
            // 
            // StatusgridColumn
            // 
            this.StatusgridColumn.Caption = "Estatus";
            this.StatusgridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.StatusgridColumn.FieldName = "Status";
            this.StatusgridColumn.Name = "StatusgridColumn";
            this.StatusgridColumn.OptionsColumn.AllowEdit = false;
            this.StatusgridColumn.OptionsColumn.ReadOnly = true;
            this.StatusgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Status", "Correctos: {0:#.##}")});
            this.StatusgridColumn.Visible = true;
            this.StatusgridColumn.VisibleIndex = 3;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.repositoryItemCheckEdit1.DisplayValueChecked = "1";
            this.repositoryItemCheckEdit1.DisplayValueUnchecked = "0";
            this.repositoryItemCheckEdit1.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit1.ImageOptions.ImageGrayed = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            this.repositoryItemCheckEdit1.ValueChecked = 1;
            this.repositoryItemCheckEdit1.ValueUnchecked = 0F;
            // 
            // MesgridColumn
            // 
            this.MesgridColumn.Caption = "Mes";
            this.MesgridColumn.FieldName = "Fecha";
            this.MesgridColumn.GroupInterval = DevExpress.XtraGrid.ColumnGroupInterval.DateMonth;
            this.MesgridColumn.Name = "MesgridColumn";
            this.MesgridColumn.OptionsColumn.AllowEdit = false;
            this.MesgridColumn.OptionsColumn.ReadOnly = true;
            this.MesgridColumn.Visible = true;
            this.MesgridColumn.VisibleIndex = 1;
            // 
            // RecomendaciongridColumn
            // 
            this.RecomendaciongridColumn.Caption = "Recomendación";
            this.RecomendaciongridColumn.ColumnEdit = this.repositoryItemButtonEdit1;
            this.RecomendaciongridColumn.FieldName = "Msj";
            this.RecomendaciongridColumn.Name = "RecomendaciongridColumn";
            this.RecomendaciongridColumn.Visible = true;
            this.RecomendaciongridColumn.VisibleIndex = 4;
            // 
            // repositoryItemButtonEdit1
            // 
            this.repositoryItemButtonEdit1.AutoHeight = false;
            this.repositoryItemButtonEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Download", -1, true, true, false, editorButtonImageOptions1, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject1, serializableAppearanceObject2, serializableAppearanceObject3, serializableAppearanceObject4, "", null, null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.repositoryItemButtonEdit1.Name = "repositoryItemButtonEdit1";
            this.repositoryItemButtonEdit1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
            this.repositoryItemButtonEdit1.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.repositoryItemButtonEdit1_ButtonClick);
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit2.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.warning1;
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            this.repositoryItemCheckEdit2.ReadOnly = true;
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.RFClabelControl);
            this.layoutControl1.Controls.Add(this.SearchsimpleButton);
            this.layoutControl1.Controls.Add(this.MescomboBoxEdit);
            this.layoutControl1.Controls.Add(this.AniocomboBoxEdit);
            this.layoutControl1.Controls.Add(this.ResumengridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(300, 361, 650, 400);
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 377);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // RFClabelControl
            // 
            this.RFClabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.RFClabelControl.Appearance.Options.UseFont = true;
            this.RFClabelControl.Location = new System.Drawing.Point(12, 38);
            this.RFClabelControl.Name = "RFClabelControl";
            this.RFClabelControl.Size = new System.Drawing.Size(75, 13);
            this.RFClabelControl.StyleController = this.layoutControl1;
            this.RFClabelControl.TabIndex = 5;
            this.RFClabelControl.Text = "labelControl1";
            // 
            // SearchsimpleButton
            // 
            this.SearchsimpleButton.Location = new System.Drawing.Point(282, 12);
            this.SearchsimpleButton.Name = "SearchsimpleButton";
            this.SearchsimpleButton.Size = new System.Drawing.Size(117, 22);
            this.SearchsimpleButton.StyleController = this.layoutControl1;
            this.SearchsimpleButton.TabIndex = 7;
            this.SearchsimpleButton.Text = "Consultar";
            this.SearchsimpleButton.Click += new System.EventHandler(this.SearchsimpleButton_Click);
            // 
            // MescomboBoxEdit
            // 
            this.MescomboBoxEdit.Location = new System.Drawing.Point(159, 12);
            this.MescomboBoxEdit.MenuManager = this.RibbonControl;
            this.MescomboBoxEdit.Name = "MescomboBoxEdit";
            this.MescomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MescomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MescomboBoxEdit.Size = new System.Drawing.Size(119, 20);
            this.MescomboBoxEdit.StyleController = this.layoutControl1;
            this.MescomboBoxEdit.TabIndex = 6;
            // 
            // AniocomboBoxEdit
            // 
            this.AniocomboBoxEdit.Location = new System.Drawing.Point(34, 12);
            this.AniocomboBoxEdit.MenuManager = this.RibbonControl;
            this.AniocomboBoxEdit.Name = "AniocomboBoxEdit";
            this.AniocomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AniocomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.AniocomboBoxEdit.Size = new System.Drawing.Size(99, 20);
            this.AniocomboBoxEdit.StyleController = this.layoutControl1;
            this.AniocomboBoxEdit.TabIndex = 5;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.layoutControlItem3,
            this.layoutControlItem4,
            this.emptySpaceItem1,
            this.layoutControlItem5});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 377);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ResumengridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 43);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(770, 314);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.AniocomboBoxEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(125, 26);
            this.layoutControlItem2.Text = "Año";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(19, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.MescomboBoxEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(125, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(145, 26);
            this.layoutControlItem3.Text = "Mes";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(19, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.SearchsimpleButton;
            this.layoutControlItem4.Location = new System.Drawing.Point(270, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(121, 26);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(391, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(379, 26);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.RFClabelControl;
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 26);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(770, 17);
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextVisible = false;
            // 
            // splashScreenManager1
            // 
            this.splashScreenManager1.ClosingDelay = 500;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ToosRibbonPageGroup});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.MetadatosbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.MasQuinientosbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.WebServicebarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.CorrerRecomendacionesbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            // 
            // MetadatosbarButtonItem
            // 
            this.MetadatosbarButtonItem.Caption = "Análisis de Metadatos";
            this.MetadatosbarButtonItem.Id = 10;
            this.MetadatosbarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources.update;
            this.MetadatosbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.update;
            this.MetadatosbarButtonItem.Name = "MetadatosbarButtonItem";
            toolTipTitleItem1.Text = "Análisis de metadatos";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Lanza la ventana de análisis de metadatos el cual actualiza las cantidades de comprobantes en el SAT. ";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.MetadatosbarButtonItem.SuperTip = superToolTip1;
            this.MetadatosbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.MetadatosbarButtonItem_ItemClick);
            // 
            // MasQuinientosbarButtonItem
            // 
            this.MasQuinientosbarButtonItem.Caption = "Descarga +500";
            this.MasQuinientosbarButtonItem.Id = 11;
            this.MasQuinientosbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Globe_Download_icon;
            this.MasQuinientosbarButtonItem.Name = "MasQuinientosbarButtonItem";
            toolTipTitleItem3.Text = "Descarga +500";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Abre la ventana para la descarga de hasta 2000 comprobantes al día";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.MasQuinientosbarButtonItem.SuperTip = superToolTip2;
            this.MasQuinientosbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.MasQuinientosbarButtonItem_ItemClick);
            // 
            // WebServicebarButtonItem
            // 
            this.WebServicebarButtonItem.Caption = "Descarga WS";
            this.WebServicebarButtonItem.Id = 12;
            this.WebServicebarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.DownloadSmall;
            this.WebServicebarButtonItem.Name = "WebServicebarButtonItem";
            toolTipTitleItem5.Text = "Descarga WS";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Nos permite enviara una solicitud para la descarga de comprobantes por la opción de web service.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.WebServicebarButtonItem.SuperTip = superToolTip3;
            this.WebServicebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.WebServicebarButtonItem_ItemClick);
            // 
            // CorrerRecomendacionesbarButtonItem
            // 
            this.CorrerRecomendacionesbarButtonItem.Caption = "Ejecutar Recomendaciones";
            this.CorrerRecomendacionesbarButtonItem.Id = 13;
            this.CorrerRecomendacionesbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.CorrerRecomendacionesbarButtonItem.Name = "CorrerRecomendacionesbarButtonItem";
            toolTipTitleItem7.Text = "Ejecutar Recomendaciones";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Inicia el procesamiento de las diferentes recomendaciones de la tabla.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia.";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.CorrerRecomendacionesbarButtonItem.SuperTip = superToolTip4;
            this.CorrerRecomendacionesbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CorrerRecomendacionesbarButtonItem_ItemClick);
            // 
            // ToosRibbonPageGroup
            // 
            this.ToosRibbonPageGroup.ItemLinks.Add(this.ExcelLieanlbarButtonItem);
            this.ToosRibbonPageGroup.Name = "ToosRibbonPageGroup";
            this.ToosRibbonPageGroup.Text = "Herramientas";
            // 
            // ExcelLieanlbarButtonItem
            // 
            this.ExcelLieanlbarButtonItem.Caption = "Exportar";
            this.ExcelLieanlbarButtonItem.Id = 14;
            this.ExcelLieanlbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExcelLieanlbarButtonItem.Name = "ExcelLieanlbarButtonItem";
            this.ExcelLieanlbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelLieanlbarButtonItem_ItemClick);
            // 
            // xANC510110
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 538);
            this.DescripcionFormulario = "Formulario que permite obtener un análisis del análisis de los metadatos vs los comprobantes descargados x día.";
            this.FechaCreacionFormulario = new System.DateTime(2019, 4, 16, 0, 0, 0, 0);
            this.FechaModificacionFormulario = new System.DateTime(2019, 5, 21, 0, 0, 0, 0);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC510110.IconOptions.Icon")));
            this.KeyPreview = true;
            this.Name = "xANC510110";
            this.ProgramadorAutor = "Autor Ejemplo";
            this.ProgramadorUltimaModificación = "Editor Ejemplo";
            this.Text = "CFDI sin descargar - Melneno";
            this.Load += new System.EventHandler(this.xANC510110_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResumengridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniocomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraGrid.GridControl ResumengridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn FechagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn BDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn StatusgridColumn;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraGrid.Columns.GridColumn MesgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraEditors.SimpleButton SearchsimpleButton;
        private DevExpress.XtraEditors.ComboBoxEdit MescomboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit AniocomboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraBars.BarButtonItem MetadatosbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem MasQuinientosbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem WebServicebarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn RecomendaciongridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit repositoryItemButtonEdit1;
        private DevExpress.XtraEditors.LabelControl RFClabelControl;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraBars.BarButtonItem CorrerRecomendacionesbarButtonItem;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
        private DevExpress.XtraGrid.Columns.GridColumn DEmitidoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DRecibidoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DEmitidoBDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DERecibidoBDGridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraBars.BarButtonItem ExcelLieanlbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ToosRibbonPageGroup;
    }
}
