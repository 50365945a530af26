namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC990010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC990010));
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
            this.ProyectogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemButtonEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.MesFinalcomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.MesIniciocomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.comboBoxEdit2 = new DevExpress.XtraEditors.ComboBoxEdit();
            this.ProjectsGridControl = new DevExpress.XtraGrid.GridControl();
            this.ProjectsGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProjectNameGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CodeGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VersionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepositoryItemLookUpEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.HelpRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.lblMessage = new DevExpress.XtraEditors.LabelControl();
            this.ConsultarsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AnioIniciocomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.AnioFincomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.comboBoxEdit1 = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExportarExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SettingsBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SettingSendButtonItem = new DevExpress.XtraBars.BarButtonItem();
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
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalcomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesIniciocomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.comboBoxEdit2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemLookUpEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HelpRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioIniciocomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioFincomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.comboBoxEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ExportarExcelbarButtonItem,
            this.SettingsBarButtonItem,
            this.SettingSendButtonItem});
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(790, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(790, 417);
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
            // 
            // DEmitidoSATgridColumn
            // 
            this.DEmitidoSATgridColumn.Caption = "Emitidos [SAT]";
            this.DEmitidoSATgridColumn.FieldName = "EmitidoSAT";
            this.DEmitidoSATgridColumn.Name = "DEmitidoSATgridColumn";
            this.DEmitidoSATgridColumn.OptionsColumn.AllowEdit = false;
            this.DEmitidoSATgridColumn.OptionsColumn.ReadOnly = true;
            this.DEmitidoSATgridColumn.Visible = true;
            this.DEmitidoSATgridColumn.VisibleIndex = 0;
            // 
            // DRecibidoSATgridColumn
            // 
            this.DRecibidoSATgridColumn.Caption = "Recibidos [SAT]";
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
            this.DEmitidoBDgridColumn.Caption = "Emitidos [BD]";
            this.DEmitidoBDgridColumn.FieldName = "EmitidosBD";
            this.DEmitidoBDgridColumn.Name = "DEmitidoBDgridColumn";
            this.DEmitidoBDgridColumn.OptionsColumn.AllowEdit = false;
            this.DEmitidoBDgridColumn.OptionsColumn.ReadOnly = true;
            this.DEmitidoBDgridColumn.Visible = true;
            this.DEmitidoBDgridColumn.VisibleIndex = 2;
            // 
            // DERecibidoBDGridColumn
            // 
            this.DERecibidoBDGridColumn.Caption = "Recibidos [BD]";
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
            this.ResumengridControl.Location = new System.Drawing.Point(12, 236);
            this.ResumengridControl.MainView = this.gridView1;
            this.ResumengridControl.Name = "ResumengridControl";
            this.ResumengridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemButtonEdit1,
            this.repositoryItemCheckEdit2});
            this.ResumengridControl.Size = new System.Drawing.Size(766, 174);
            this.ResumengridControl.TabIndex = 15;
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
            this.RecomendaciongridColumn,
            this.ProyectogridColumn});
            this.gridView1.GridControl = this.ResumengridControl;
            this.gridView1.GroupCount = 2;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsDetail.DetailMode = DevExpress.XtraGrid.Views.Grid.DetailMode.Classic;
            this.gridView1.OptionsMenu.ShowAddNewSummaryItem = DevExpress.Utils.DefaultBoolean.True;
            this.gridView1.OptionsMenu.ShowFooterItem = true;
            this.gridView1.OptionsView.ShowFooter = true;
            this.gridView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.ProyectogridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.MesgridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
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
            this.SATgridColumn.Caption = "Cantidad SAT";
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
            this.BDgridColumn.Caption = "Cantidad BD";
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
            this.MesgridColumn.VisibleIndex = 0;
            // 
            // RecomendaciongridColumn
            // 
            this.RecomendaciongridColumn.Caption = "Recomendación";
            this.RecomendaciongridColumn.FieldName = "Msj";
            this.RecomendaciongridColumn.Name = "RecomendaciongridColumn";
            this.RecomendaciongridColumn.Visible = true;
            this.RecomendaciongridColumn.VisibleIndex = 4;
            // 
            // ProyectogridColumn
            // 
            this.ProyectogridColumn.Caption = "Proyecto";
            this.ProyectogridColumn.FieldName = "Proyecto";
            this.ProyectogridColumn.Name = "ProyectogridColumn";
            this.ProyectogridColumn.OptionsColumn.AllowEdit = false;
            this.ProyectogridColumn.OptionsColumn.ReadOnly = true;
            this.ProyectogridColumn.Visible = true;
            this.ProyectogridColumn.VisibleIndex = 6;
            // 
            // repositoryItemButtonEdit1
            // 
            this.repositoryItemButtonEdit1.AutoHeight = false;
            this.repositoryItemButtonEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph, "Download", -1, true, true, false, editorButtonImageOptions1, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject1, serializableAppearanceObject2, serializableAppearanceObject3, serializableAppearanceObject4, "", null, null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.repositoryItemButtonEdit1.Name = "repositoryItemButtonEdit1";
            this.repositoryItemButtonEdit1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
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
            this.layoutControl1.Controls.Add(this.MesFinalcomboBoxEdit);
            this.layoutControl1.Controls.Add(this.MesIniciocomboBoxEdit);
            this.layoutControl1.Controls.Add(this.comboBoxEdit2);
            this.layoutControl1.Controls.Add(this.ResumengridControl);
            this.layoutControl1.Controls.Add(this.ProjectsGridControl);
            this.layoutControl1.Controls.Add(this.lblMessage);
            this.layoutControl1.Controls.Add(this.ConsultarsimpleButton);
            this.layoutControl1.Controls.Add(this.AnioIniciocomboBoxEdit);
            this.layoutControl1.Controls.Add(this.AnioFincomboBoxEdit);
            this.layoutControl1.Controls.Add(this.comboBoxEdit1);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.HiddenItems.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem7,
            this.layoutControlItem9,
            this.layoutControlItem6});
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(703, 456, 650, 400);
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 417);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // MesFinalcomboBoxEdit
            // 
            this.MesFinalcomboBoxEdit.Location = new System.Drawing.Point(547, 7);
            this.MesFinalcomboBoxEdit.MenuManager = this.RibbonControl;
            this.MesFinalcomboBoxEdit.Name = "MesFinalcomboBoxEdit";
            this.MesFinalcomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MesFinalcomboBoxEdit.Properties.Items.AddRange(new object[] {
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
            this.MesFinalcomboBoxEdit.Size = new System.Drawing.Size(105, 20);
            this.MesFinalcomboBoxEdit.StyleController = this.layoutControl1;
            this.MesFinalcomboBoxEdit.TabIndex = 19;
            // 
            // MesIniciocomboBoxEdit
            // 
            this.MesIniciocomboBoxEdit.Location = new System.Drawing.Point(225, 7);
            this.MesIniciocomboBoxEdit.MenuManager = this.RibbonControl;
            this.MesIniciocomboBoxEdit.Name = "MesIniciocomboBoxEdit";
            this.MesIniciocomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MesIniciocomboBoxEdit.Properties.Items.AddRange(new object[] {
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
            this.MesIniciocomboBoxEdit.Size = new System.Drawing.Size(105, 20);
            this.MesIniciocomboBoxEdit.StyleController = this.layoutControl1;
            this.MesIniciocomboBoxEdit.TabIndex = 18;
            // 
            // comboBoxEdit2
            // 
            this.comboBoxEdit2.Location = new System.Drawing.Point(108, 454);
            this.comboBoxEdit2.MenuManager = this.RibbonControl;
            this.comboBoxEdit2.Name = "comboBoxEdit2";
            this.comboBoxEdit2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.comboBoxEdit2.Size = new System.Drawing.Size(768, 20);
            this.comboBoxEdit2.StyleController = this.layoutControl1;
            this.comboBoxEdit2.TabIndex = 17;
            // 
            // ProjectsGridControl
            // 
            this.ProjectsGridControl.Location = new System.Drawing.Point(12, 33);
            this.ProjectsGridControl.MainView = this.ProjectsGridView;
            this.ProjectsGridControl.Name = "ProjectsGridControl";
            this.ProjectsGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.RepositoryItemLookUpEdit1,
            this.HelpRepositoryItemLookUpEdit});
            this.ProjectsGridControl.Size = new System.Drawing.Size(766, 199);
            this.ProjectsGridControl.TabIndex = 13;
            this.ProjectsGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ProjectsGridView});
            // 
            // ProjectsGridView
            // 
            this.ProjectsGridView.ActiveFilterEnabled = false;
            this.ProjectsGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdGridColumn,
            this.ProjectNameGridColumn,
            this.CodeGridColumn,
            this.VersionGridColumn});
            this.ProjectsGridView.GridControl = this.ProjectsGridControl;
            this.ProjectsGridView.Name = "ProjectsGridView";
            this.ProjectsGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False;
            this.ProjectsGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False;
            this.ProjectsGridView.OptionsBehavior.Editable = false;
            this.ProjectsGridView.OptionsCustomization.AllowFilter = false;
            this.ProjectsGridView.OptionsCustomization.AllowGroup = false;
            this.ProjectsGridView.OptionsCustomization.AllowSort = false;
            this.ProjectsGridView.OptionsMenu.EnableGroupPanelMenu = false;
            this.ProjectsGridView.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.ProjectsGridView.OptionsView.ShowGroupPanel = false;
            this.ProjectsGridView.OptionsView.ShowViewCaption = true;
            this.ProjectsGridView.ViewCaption = "Seleccione un proyecto";
            // 
            // IdGridColumn
            // 
            this.IdGridColumn.Caption = "Id";
            this.IdGridColumn.FieldName = "Id";
            this.IdGridColumn.Name = "IdGridColumn";
            this.IdGridColumn.OptionsColumn.AllowEdit = false;
            this.IdGridColumn.OptionsColumn.AllowFocus = false;
            this.IdGridColumn.OptionsColumn.ReadOnly = true;
            this.IdGridColumn.Visible = true;
            this.IdGridColumn.VisibleIndex = 0;
            // 
            // ProjectNameGridColumn
            // 
            this.ProjectNameGridColumn.Caption = "Nombre del proyecto";
            this.ProjectNameGridColumn.FieldName = "ConfigurationName";
            this.ProjectNameGridColumn.Name = "ProjectNameGridColumn";
            this.ProjectNameGridColumn.OptionsColumn.AllowEdit = false;
            this.ProjectNameGridColumn.OptionsColumn.AllowFocus = false;
            this.ProjectNameGridColumn.OptionsColumn.ReadOnly = true;
            this.ProjectNameGridColumn.Visible = true;
            this.ProjectNameGridColumn.VisibleIndex = 1;
            this.ProjectNameGridColumn.Width = 250;
            // 
            // CodeGridColumn
            // 
            this.CodeGridColumn.Caption = "Clave";
            this.CodeGridColumn.FieldName = "ProjectKey";
            this.CodeGridColumn.Name = "CodeGridColumn";
            this.CodeGridColumn.Visible = true;
            this.CodeGridColumn.VisibleIndex = 2;
            // 
            // VersionGridColumn
            // 
            this.VersionGridColumn.Caption = "Versión";
            this.VersionGridColumn.FieldName = "Exe_Version";
            this.VersionGridColumn.Name = "VersionGridColumn";
            this.VersionGridColumn.Visible = true;
            this.VersionGridColumn.VisibleIndex = 3;
            // 
            // RepositoryItemLookUpEdit1
            // 
            this.RepositoryItemLookUpEdit1.AllowFocused = false;
            this.RepositoryItemLookUpEdit1.AutoHeight = false;
            this.RepositoryItemLookUpEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.RepositoryItemLookUpEdit1.DisplayMember = "Event";
            this.RepositoryItemLookUpEdit1.Name = "RepositoryItemLookUpEdit1";
            this.RepositoryItemLookUpEdit1.ValueMember = "Id";
            // 
            // HelpRepositoryItemLookUpEdit
            // 
            this.HelpRepositoryItemLookUpEdit.AutoHeight = false;
            this.HelpRepositoryItemLookUpEdit.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.HelpRepositoryItemLookUpEdit.Columns.AddRange(new DevExpress.XtraEditors.Controls.LookUpColumnInfo[] {
            new DevExpress.XtraEditors.Controls.LookUpColumnInfo("id", "Id"),
            new DevExpress.XtraEditors.Controls.LookUpColumnInfo("description", "Descripcion")});
            this.HelpRepositoryItemLookUpEdit.Name = "HelpRepositoryItemLookUpEdit";
            this.HelpRepositoryItemLookUpEdit.NullText = "[Selecciona una ayuda]";
            this.HelpRepositoryItemLookUpEdit.ReadOnly = true;
            // 
            // lblMessage
            // 
            this.lblMessage.Appearance.ForeColor = System.Drawing.SystemColors.ButtonFace;
            this.lblMessage.Appearance.Options.UseForeColor = true;
            this.lblMessage.Location = new System.Drawing.Point(573, 7);
            this.lblMessage.Name = "lblMessage";
            this.lblMessage.Size = new System.Drawing.Size(205, 13);
            this.lblMessage.StyleController = this.layoutControl1;
            this.lblMessage.TabIndex = 9;
            this.lblMessage.Text = "Publicando archivo de Documento Digital...";
            // 
            // ConsultarsimpleButton
            // 
            this.ConsultarsimpleButton.Location = new System.Drawing.Point(656, 7);
            this.ConsultarsimpleButton.Name = "ConsultarsimpleButton";
            this.ConsultarsimpleButton.Size = new System.Drawing.Size(122, 22);
            this.ConsultarsimpleButton.StyleController = this.layoutControl1;
            this.ConsultarsimpleButton.TabIndex = 7;
            this.ConsultarsimpleButton.Text = "Consultar";
            this.ConsultarsimpleButton.Click += new System.EventHandler(this.ConsultarsimpleButton_Click);
            // 
            // AnioIniciocomboBoxEdit
            // 
            this.AnioIniciocomboBoxEdit.Location = new System.Drawing.Point(64, 7);
            this.AnioIniciocomboBoxEdit.Name = "AnioIniciocomboBoxEdit";
            this.AnioIniciocomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AnioIniciocomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.AnioIniciocomboBoxEdit.Size = new System.Drawing.Size(105, 20);
            this.AnioIniciocomboBoxEdit.StyleController = this.layoutControl1;
            this.AnioIniciocomboBoxEdit.TabIndex = 5;
            // 
            // AnioFincomboBoxEdit
            // 
            this.AnioFincomboBoxEdit.Location = new System.Drawing.Point(386, 7);
            this.AnioFincomboBoxEdit.Name = "AnioFincomboBoxEdit";
            this.AnioFincomboBoxEdit.Properties.AutoComplete = false;
            this.AnioFincomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AnioFincomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.AnioFincomboBoxEdit.Size = new System.Drawing.Size(105, 20);
            this.AnioFincomboBoxEdit.StyleController = this.layoutControl1;
            this.AnioFincomboBoxEdit.TabIndex = 5;
            // 
            // comboBoxEdit1
            // 
            this.comboBoxEdit1.Location = new System.Drawing.Point(108, 430);
            this.comboBoxEdit1.Name = "comboBoxEdit1";
            this.comboBoxEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.comboBoxEdit1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.comboBoxEdit1.Size = new System.Drawing.Size(768, 20);
            this.comboBoxEdit1.StyleController = this.layoutControl1;
            this.comboBoxEdit1.TabIndex = 5;
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.comboBoxEdit1;
            this.layoutControlItem7.CustomizationFormText = "Año Inicial";
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 423);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(868, 24);
            this.layoutControlItem7.Text = "Año Inicial";
            this.layoutControlItem7.TextSize = new System.Drawing.Size(93, 13);
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.comboBoxEdit2;
            this.layoutControlItem9.Location = new System.Drawing.Point(0, 447);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(868, 24);
            this.layoutControlItem9.TextSize = new System.Drawing.Size(93, 13);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.layoutControlItem3,
            this.layoutControlItem5,
            this.layoutControlItem4,
            this.layoutControlItem8,
            this.layoutControlItem10});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Padding = new DevExpress.XtraLayout.Utils.Padding(10, 10, 5, 5);
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 417);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ProjectsGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 26);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(770, 203);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.AnioIniciocomboBoxEdit;
            this.layoutControlItem2.CustomizationFormText = "Año Inicial";
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(161, 26);
            this.layoutControlItem2.Text = "Año Inicial";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(49, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.AnioFincomboBoxEdit;
            this.layoutControlItem3.CustomizationFormText = "Año";
            this.layoutControlItem3.Location = new System.Drawing.Point(322, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(161, 26);
            this.layoutControlItem3.Text = "Año Final";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(49, 13);
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.AppearanceItemCaption.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(224)))), ((int)(((byte)(224)))), ((int)(((byte)(224)))));
            this.layoutControlItem6.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem6.Control = this.lblMessage;
            this.layoutControlItem6.Location = new System.Drawing.Point(561, 0);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(209, 26);
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.ResumengridControl;
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 229);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(770, 178);
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.ConsultarsimpleButton;
            this.layoutControlItem4.Location = new System.Drawing.Point(644, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(126, 26);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.MesIniciocomboBoxEdit;
            this.layoutControlItem8.Location = new System.Drawing.Point(161, 0);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(161, 26);
            this.layoutControlItem8.Text = "Mes Inicial";
            this.layoutControlItem8.TextSize = new System.Drawing.Size(49, 13);
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.MesFinalcomboBoxEdit;
            this.layoutControlItem10.Location = new System.Drawing.Point(483, 0);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(161, 26);
            this.layoutControlItem10.Text = "Mes Final";
            this.layoutControlItem10.TextSize = new System.Drawing.Size(49, 13);
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(0, 87);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(40, 26);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.ExportarExcelbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.SettingsBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.SettingSendButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Herramientas";
            // 
            // ExportarExcelbarButtonItem
            // 
            this.ExportarExcelbarButtonItem.Caption = "Exportar Excel";
            this.ExportarExcelbarButtonItem.Id = 10;
            this.ExportarExcelbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExportarExcelbarButtonItem.Name = "ExportarExcelbarButtonItem";
            toolTipTitleItem1.Text = "Exportar Excel";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Exportar a Excel la tabla de las CFDI de las empresas o proyectos seleccionados.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia.";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.ExportarExcelbarButtonItem.SuperTip = superToolTip1;
            this.ExportarExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarExcelbarButtonItem_ItemClick);
            // 
            // SettingsBarButtonItem
            // 
            this.SettingsBarButtonItem.Caption = "Configurar Empresas";
            this.SettingsBarButtonItem.Id = 11;
            this.SettingsBarButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources.mas;
            this.SettingsBarButtonItem.Name = "SettingsBarButtonItem";
            this.SettingsBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.SettingsBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SettingsBarButtonItem_ItemClick_1);
            // 
            // SettingSendButtonItem
            // 
            this.SettingSendButtonItem.Caption = "Configurar Envío";
            this.SettingSendButtonItem.Id = 12;
            this.SettingSendButtonItem.ImageOptions.Image = global::AuditaNET.Properties.Resources.mas;
            this.SettingSendButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.mas;
            this.SettingSendButtonItem.Name = "SettingSendButtonItem";
            this.SettingSendButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.SettingSendButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SettingSendButtonItem_ItemClick);
            // 
            // xANC990010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 578);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "xANC990010";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "CFDI sin descargar Multiempresa";
            this.Load += new System.EventHandler(this.xANC520010_Load);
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
            ((System.ComponentModel.ISupportInitialize)(this.MesFinalcomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesIniciocomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.comboBoxEdit2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemLookUpEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HelpRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioIniciocomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioFincomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.comboBoxEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.SimpleButton ConsultarsimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        internal DevExpress.XtraGrid.GridControl ProjectsGridControl;
        internal DevExpress.XtraGrid.Views.Grid.GridView ProjectsGridView;
        internal DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn ProjectNameGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn CodeGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn VersionGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit RepositoryItemLookUpEdit1;
        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit HelpRepositoryItemLookUpEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.ComboBoxEdit AnioIniciocomboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit AnioFincomboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraEditors.LabelControl lblMessage;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraGrid.GridControl ResumengridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
        private DevExpress.XtraGrid.Columns.GridColumn DEmitidoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DRecibidoSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DEmitidoBDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DERecibidoBDGridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn FechagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn BDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn StatusgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn MesgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RecomendaciongridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit repositoryItemButtonEdit1;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEdit1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraEditors.ComboBoxEdit MesFinalcomboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit MesIniciocomboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEdit2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem9;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraGrid.Columns.GridColumn ProyectogridColumn;
        private DevExpress.XtraBars.BarButtonItem ExportarExcelbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem SettingsBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SettingSendButtonItem;
    }
}
