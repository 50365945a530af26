namespace AuditaNET.Forms
{
    partial class xANR190010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR190010));
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            this.DetalleGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.EncabezadoGridControl = new DevExpress.XtraGrid.GridControl();
            this.EncabezadoGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.layoutControl4 = new DevExpress.XtraLayout.LayoutControl();
            this.ProjectsGridLookUpEdit = new DevExpress.XtraEditors.GridLookUpEdit();
            this.gridLookUpEdit1View = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.RFCbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.OriginComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.StartDateDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.UUIDsButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.DateTypeComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.EndDateDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ProjectsLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.DataSplitContainerControl = new DevExpress.XtraEditors.SplitContainerControl();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.clearSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.HideSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.FilterValueTextBox = new System.Windows.Forms.TextBox();
            this.FilterLayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.FilterValuesLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControl3 = new DevExpress.XtraLayout.LayoutControl();
            this.DataLayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.FileUploadBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.FilterBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.XMLBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PDFBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadXMLBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadPDFBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportExcelBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportExcelSolsaraBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SendByMailBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DetalleGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EncabezadoGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EncabezadoGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).BeginInit();
            this.layoutControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsGridLookUpEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridLookUpEdit1View)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OriginComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartDateDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartDateDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DateTypeComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EndDateDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EndDateDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataSplitContainerControl)).BeginInit();
            this.DataSplitContainerControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FilterLayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FilterValuesLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).BeginInit();
            this.layoutControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DataLayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.FilterBarButtonItem,
            this.XMLBarButtonItem,
            this.PDFBarButtonItem,
            this.DownloadXMLBarButtonItem,
            this.DownloadPDFBarButtonItem,
            this.ExportExcelBarButtonItem,
            this.SendByMailBarButtonItem,
            this.FileUploadBarButtonItem,
            this.ExportExcelSolsaraBarButtonItem});
            this.RibbonControl.MaxItemId = 24;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(1200, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(1200, 434);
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
            // DetalleGridView
            // 
            this.DetalleGridView.GridControl = this.EncabezadoGridControl;
            this.DetalleGridView.Name = "DetalleGridView";
            this.DetalleGridView.OptionsBehavior.ReadOnly = true;
            this.DetalleGridView.OptionsPrint.AutoWidth = false;
            this.DetalleGridView.OptionsView.BestFitMode = DevExpress.XtraGrid.Views.Grid.GridBestFitMode.Full;
            this.DetalleGridView.OptionsView.ColumnAutoWidth = false;
            // 
            // EncabezadoGridControl
            // 
            gridLevelNode1.LevelTemplate = this.DetalleGridView;
            gridLevelNode1.RelationName = "Detalles";
            this.EncabezadoGridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.EncabezadoGridControl.Location = new System.Drawing.Point(12, 12);
            this.EncabezadoGridControl.MainView = this.EncabezadoGridView;
            this.EncabezadoGridControl.MenuManager = this.RibbonControl;
            this.EncabezadoGridControl.Name = "EncabezadoGridControl";
            this.EncabezadoGridControl.Size = new System.Drawing.Size(1152, 328);
            this.EncabezadoGridControl.TabIndex = 4;
            this.EncabezadoGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.EncabezadoGridView,
            this.DetalleGridView});
            // 
            // EncabezadoGridView
            // 
            this.EncabezadoGridView.GridControl = this.EncabezadoGridControl;
            this.EncabezadoGridView.Name = "EncabezadoGridView";
            this.EncabezadoGridView.OptionsBehavior.ReadOnly = true;
            this.EncabezadoGridView.OptionsPrint.AutoWidth = false;
            this.EncabezadoGridView.OptionsPrint.ExpandAllDetails = true;
            this.EncabezadoGridView.OptionsPrint.PrintDetails = true;
            this.EncabezadoGridView.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.True;
            this.EncabezadoGridView.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.True;
            this.EncabezadoGridView.OptionsView.ColumnAutoWidth = false;
            this.EncabezadoGridView.OptionsView.ShowErrorPanel = DevExpress.Utils.DefaultBoolean.False;
            this.EncabezadoGridView.OptionsView.ShowFooter = true;
            this.EncabezadoGridView.MasterRowExpanded += new DevExpress.XtraGrid.Views.Grid.CustomMasterRowEventHandler(this.EncabezadoGridView_MasterRowExpanded);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.panelControl2);
            this.layoutControl1.Controls.Add(this.DataSplitContainerControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(1200, 434);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.layoutControl4);
            this.panelControl2.Location = new System.Drawing.Point(12, 12);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(1176, 54);
            this.panelControl2.TabIndex = 12;
            // 
            // layoutControl4
            // 
            this.layoutControl4.Controls.Add(this.ProjectsGridLookUpEdit);
            this.layoutControl4.Controls.Add(this.RFCbuttonEdit);
            this.layoutControl4.Controls.Add(this.SearchSimpleButton);
            this.layoutControl4.Controls.Add(this.OriginComboBoxEdit);
            this.layoutControl4.Controls.Add(this.StartDateDateEdit);
            this.layoutControl4.Controls.Add(this.UUIDsButtonEdit);
            this.layoutControl4.Controls.Add(this.DateTypeComboBoxEdit);
            this.layoutControl4.Controls.Add(this.EndDateDateEdit);
            this.layoutControl4.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl4.Location = new System.Drawing.Point(2, 2);
            this.layoutControl4.Name = "layoutControl4";
            this.layoutControl4.Root = this.layoutControlGroup2;
            this.layoutControl4.Size = new System.Drawing.Size(1172, 50);
            this.layoutControl4.TabIndex = 0;
            this.layoutControl4.Text = "layoutControl4";
            // 
            // ProjectsGridLookUpEdit
            // 
            this.ProjectsGridLookUpEdit.Location = new System.Drawing.Point(53, 28);
            this.ProjectsGridLookUpEdit.MenuManager = this.RibbonControl;
            this.ProjectsGridLookUpEdit.Name = "ProjectsGridLookUpEdit";
            this.ProjectsGridLookUpEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ProjectsGridLookUpEdit.Properties.PopupView = this.gridLookUpEdit1View;
            this.ProjectsGridLookUpEdit.Size = new System.Drawing.Size(530, 20);
            this.ProjectsGridLookUpEdit.StyleController = this.layoutControl4;
            this.ProjectsGridLookUpEdit.TabIndex = 12;
            // 
            // gridLookUpEdit1View
            // 
            this.gridLookUpEdit1View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.gridLookUpEdit1View.Name = "gridLookUpEdit1View";
            this.gridLookUpEdit1View.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.gridLookUpEdit1View.OptionsView.ShowGroupPanel = false;
            // 
            // RFCbuttonEdit
            // 
            this.RFCbuttonEdit.Location = new System.Drawing.Point(742, 2);
            this.RFCbuttonEdit.MenuManager = this.RibbonControl;
            this.RFCbuttonEdit.Name = "RFCbuttonEdit";
            this.RFCbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.RFCbuttonEdit.Properties.ReadOnly = true;
            this.RFCbuttonEdit.Size = new System.Drawing.Size(104, 20);
            this.RFCbuttonEdit.StyleController = this.layoutControl4;
            this.RFCbuttonEdit.TabIndex = 11;
            this.RFCbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.RFCbuttonEdit_ButtonClick);
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.ImageOptions.Image = global::AuditaNET.Properties.Resources.Search;
            this.SearchSimpleButton.Location = new System.Drawing.Point(1039, 2);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(95, 22);
            this.SearchSimpleButton.StyleController = this.layoutControl4;
            this.SearchSimpleButton.TabIndex = 8;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
            // 
            // OriginComboBoxEdit
            // 
            this.OriginComboBoxEdit.EditValue = "Clientes";
            this.OriginComboBoxEdit.Location = new System.Drawing.Point(44, 2);
            this.OriginComboBoxEdit.MenuManager = this.RibbonControl;
            this.OriginComboBoxEdit.Name = "OriginComboBoxEdit";
            this.OriginComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.OriginComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Clientes",
            "Proveedores"});
            this.OriginComboBoxEdit.Size = new System.Drawing.Size(91, 20);
            this.OriginComboBoxEdit.StyleController = this.layoutControl4;
            this.OriginComboBoxEdit.TabIndex = 7;
            // 
            // StartDateDateEdit
            // 
            this.StartDateDateEdit.EditValue = null;
            this.StartDateDateEdit.Location = new System.Drawing.Point(412, 2);
            this.StartDateDateEdit.MenuManager = this.RibbonControl;
            this.StartDateDateEdit.Name = "StartDateDateEdit";
            this.StartDateDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.StartDateDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.StartDateDateEdit.Size = new System.Drawing.Size(99, 20);
            this.StartDateDateEdit.StyleController = this.layoutControl4;
            this.StartDateDateEdit.TabIndex = 5;
            // 
            // UUIDsButtonEdit
            // 
            this.UUIDsButtonEdit.Location = new System.Drawing.Point(901, 2);
            this.UUIDsButtonEdit.MenuManager = this.RibbonControl;
            this.UUIDsButtonEdit.Name = "UUIDsButtonEdit";
            this.UUIDsButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.UUIDsButtonEdit.Properties.ReadOnly = true;
            this.UUIDsButtonEdit.Size = new System.Drawing.Size(134, 20);
            this.UUIDsButtonEdit.StyleController = this.layoutControl4;
            this.UUIDsButtonEdit.TabIndex = 10;
            this.UUIDsButtonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.UUIDsButtonEdit_ButtonClick);
            // 
            // DateTypeComboBoxEdit
            // 
            this.DateTypeComboBoxEdit.EditValue = "";
            this.DateTypeComboBoxEdit.Location = new System.Drawing.Point(221, 2);
            this.DateTypeComboBoxEdit.MenuManager = this.RibbonControl;
            this.DateTypeComboBoxEdit.Name = "DateTypeComboBoxEdit";
            this.DateTypeComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DateTypeComboBoxEdit.Size = new System.Drawing.Size(115, 20);
            this.DateTypeComboBoxEdit.StyleController = this.layoutControl4;
            this.DateTypeComboBoxEdit.TabIndex = 9;
            this.DateTypeComboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.DateTypeComboBoxEdit_SelectedIndexChanged);
            // 
            // EndDateDateEdit
            // 
            this.EndDateDateEdit.EditValue = null;
            this.EndDateDateEdit.Location = new System.Drawing.Point(572, 2);
            this.EndDateDateEdit.MenuManager = this.RibbonControl;
            this.EndDateDateEdit.Name = "EndDateDateEdit";
            this.EndDateDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EndDateDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EndDateDateEdit.Size = new System.Drawing.Size(115, 20);
            this.EndDateDateEdit.StyleController = this.layoutControl4;
            this.EndDateDateEdit.TabIndex = 6;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup2.GroupBordersVisible = false;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem6,
            this.layoutControlItem7,
            this.layoutControlItem5,
            this.layoutControlItem8,
            this.layoutControlItem11,
            this.layoutControlItem4,
            this.emptySpaceItem1,
            this.layoutControlItem13,
            this.ProjectsLayoutControlItem});
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.layoutControlGroup2.Size = new System.Drawing.Size(1172, 50);
            this.layoutControlGroup2.TextVisible = false;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem6.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
            this.layoutControlItem6.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem6.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem6.Control = this.OriginComboBoxEdit;
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem6.MaxSize = new System.Drawing.Size(137, 26);
            this.layoutControlItem6.MinSize = new System.Drawing.Size(137, 26);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(137, 26);
            this.layoutControlItem6.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem6.Text = "Origen";
            this.layoutControlItem6.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.layoutControlItem6.TextSize = new System.Drawing.Size(37, 13);
            this.layoutControlItem6.TextToControlDistance = 5;
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem7.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
            this.layoutControlItem7.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem7.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem7.Control = this.DateTypeComboBoxEdit;
            this.layoutControlItem7.Location = new System.Drawing.Point(137, 0);
            this.layoutControlItem7.MaxSize = new System.Drawing.Size(201, 26);
            this.layoutControlItem7.MinSize = new System.Drawing.Size(201, 26);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(201, 26);
            this.layoutControlItem7.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem7.Text = "Tipo de Fecha";
            this.layoutControlItem7.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.layoutControlItem7.TextSize = new System.Drawing.Size(77, 13);
            this.layoutControlItem7.TextToControlDistance = 5;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem5.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
            this.layoutControlItem5.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem5.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem5.Control = this.EndDateDateEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(513, 0);
            this.layoutControlItem5.MaxSize = new System.Drawing.Size(176, 26);
            this.layoutControlItem5.MinSize = new System.Drawing.Size(176, 26);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(176, 26);
            this.layoutControlItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem5.Text = "Fecha Fin";
            this.layoutControlItem5.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.layoutControlItem5.TextSize = new System.Drawing.Size(52, 13);
            this.layoutControlItem5.TextToControlDistance = 5;
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem8.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem8.Control = this.UUIDsButtonEdit;
            this.layoutControlItem8.Location = new System.Drawing.Point(848, 0);
            this.layoutControlItem8.MaxSize = new System.Drawing.Size(189, 24);
            this.layoutControlItem8.MinSize = new System.Drawing.Size(189, 24);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(189, 26);
            this.layoutControlItem8.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem8.Text = "UUID";
            this.layoutControlItem8.TextSize = new System.Drawing.Size(48, 13);
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.SearchSimpleButton;
            this.layoutControlItem11.Location = new System.Drawing.Point(1037, 0);
            this.layoutControlItem11.MaxSize = new System.Drawing.Size(99, 26);
            this.layoutControlItem11.MinSize = new System.Drawing.Size(99, 26);
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.Size = new System.Drawing.Size(99, 26);
            this.layoutControlItem11.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem11.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem11.TextToControlDistance = 0;
            this.layoutControlItem11.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
            this.layoutControlItem4.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem4.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem4.Control = this.StartDateDateEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(338, 0);
            this.layoutControlItem4.MaxSize = new System.Drawing.Size(175, 26);
            this.layoutControlItem4.MinSize = new System.Drawing.Size(175, 26);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(175, 26);
            this.layoutControlItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem4.Text = "Fecha Inicio";
            this.layoutControlItem4.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.AutoSize;
            this.layoutControlItem4.TextSize = new System.Drawing.Size(67, 13);
            this.layoutControlItem4.TextToControlDistance = 5;
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(1136, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(36, 26);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem13
            // 
            this.layoutControlItem13.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.layoutControlItem13.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem13.Control = this.RFCbuttonEdit;
            this.layoutControlItem13.Location = new System.Drawing.Point(689, 0);
            this.layoutControlItem13.MaxSize = new System.Drawing.Size(159, 26);
            this.layoutControlItem13.MinSize = new System.Drawing.Size(159, 26);
            this.layoutControlItem13.Name = "layoutControlItem13";
            this.layoutControlItem13.Size = new System.Drawing.Size(159, 26);
            this.layoutControlItem13.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem13.Text = "RFC";
            this.layoutControlItem13.TextSize = new System.Drawing.Size(48, 13);
            // 
            // ProjectsLayoutControlItem
            // 
            this.ProjectsLayoutControlItem.Control = this.ProjectsGridLookUpEdit;
            this.ProjectsLayoutControlItem.Location = new System.Drawing.Point(0, 26);
            this.ProjectsLayoutControlItem.MaxSize = new System.Drawing.Size(585, 24);
            this.ProjectsLayoutControlItem.MinSize = new System.Drawing.Size(585, 24);
            this.ProjectsLayoutControlItem.Name = "ProjectsLayoutControlItem";
            this.ProjectsLayoutControlItem.Size = new System.Drawing.Size(1172, 24);
            this.ProjectsLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.ProjectsLayoutControlItem.Text = "Proyectos";
            this.ProjectsLayoutControlItem.TextSize = new System.Drawing.Size(48, 13);
            // 
            // DataSplitContainerControl
            // 
            this.DataSplitContainerControl.Collapsed = true;
            this.DataSplitContainerControl.CollapsePanel = DevExpress.XtraEditors.SplitCollapsePanel.Panel1;
            this.DataSplitContainerControl.Location = new System.Drawing.Point(12, 70);
            this.DataSplitContainerControl.Name = "DataSplitContainerControl";
            this.DataSplitContainerControl.Panel1.Controls.Add(this.layoutControl2);
            this.DataSplitContainerControl.Panel1.Text = "Filtro";
            this.DataSplitContainerControl.Panel2.Controls.Add(this.layoutControl3);
            this.DataSplitContainerControl.Panel2.Text = "Datos";
            this.DataSplitContainerControl.Size = new System.Drawing.Size(1176, 352);
            this.DataSplitContainerControl.SplitterPosition = 279;
            this.DataSplitContainerControl.TabIndex = 4;
            this.DataSplitContainerControl.Text = "splitContainerControl1";
            // 
            // layoutControl2
            // 
            this.layoutControl2.BackColor = System.Drawing.SystemColors.ControlLight;
            this.layoutControl2.Controls.Add(this.clearSimpleButton);
            this.layoutControl2.Controls.Add(this.HideSimpleButton);
            this.layoutControl2.Controls.Add(this.FilterValueTextBox);
            this.layoutControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl2.Location = new System.Drawing.Point(0, 0);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.Root = this.FilterLayoutControlGroup;
            this.layoutControl2.Size = new System.Drawing.Size(0, 0);
            this.layoutControl2.TabIndex = 0;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // clearSimpleButton
            // 
            this.clearSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("clearSimpleButton.ImageOptions.Image")));
            this.clearSimpleButton.Location = new System.Drawing.Point(77, 12);
            this.clearSimpleButton.Name = "clearSimpleButton";
            this.clearSimpleButton.Size = new System.Drawing.Size(59, 22);
            this.clearSimpleButton.StyleController = this.layoutControl2;
            this.clearSimpleButton.TabIndex = 6;
            this.clearSimpleButton.Text = "Limpiar";
            this.clearSimpleButton.Click += new System.EventHandler(this.clearSimpleButton_Click);
            // 
            // HideSimpleButton
            // 
            this.HideSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("HideSimpleButton.ImageOptions.Image")));
            this.HideSimpleButton.Location = new System.Drawing.Point(12, 12);
            this.HideSimpleButton.Name = "HideSimpleButton";
            this.HideSimpleButton.Size = new System.Drawing.Size(61, 22);
            this.HideSimpleButton.StyleController = this.layoutControl2;
            this.HideSimpleButton.TabIndex = 5;
            this.HideSimpleButton.Text = "Ocultar";
            this.HideSimpleButton.Visible = false;
            this.HideSimpleButton.Click += new System.EventHandler(this.HideSimpleButton_Click);
            // 
            // FilterValueTextBox
            // 
            this.FilterValueTextBox.Location = new System.Drawing.Point(12, 54);
            this.FilterValueTextBox.Multiline = true;
            this.FilterValueTextBox.Name = "FilterValueTextBox";
            this.FilterValueTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.FilterValueTextBox.Size = new System.Drawing.Size(124, 20);
            this.FilterValueTextBox.TabIndex = 4;
            this.FilterValueTextBox.TextChanged += new System.EventHandler(this.UUIDTextBox_TextChanged);
            // 
            // FilterLayoutControlGroup
            // 
            this.FilterLayoutControlGroup.AppearanceGroup.BackColor = System.Drawing.Color.Gainsboro;
            this.FilterLayoutControlGroup.AppearanceGroup.Options.UseBackColor = true;
            this.FilterLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.FilterLayoutControlGroup.GroupBordersVisible = false;
            this.FilterLayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.FilterValuesLayoutControlItem,
            this.layoutControlItem12,
            this.layoutControlItem9});
            this.FilterLayoutControlGroup.Name = "FilterLayoutControlGroup";
            this.FilterLayoutControlGroup.Size = new System.Drawing.Size(148, 86);
            this.FilterLayoutControlGroup.TextVisible = false;
            // 
            // FilterValuesLayoutControlItem
            // 
            this.FilterValuesLayoutControlItem.AppearanceItemCaption.BackColor = System.Drawing.Color.Transparent;
            this.FilterValuesLayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.FilterValuesLayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Black;
            this.FilterValuesLayoutControlItem.AppearanceItemCaption.Options.UseBackColor = true;
            this.FilterValuesLayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.FilterValuesLayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.FilterValuesLayoutControlItem.Control = this.FilterValueTextBox;
            this.FilterValuesLayoutControlItem.Location = new System.Drawing.Point(0, 26);
            this.FilterValuesLayoutControlItem.Name = "FilterValuesLayoutControlItem";
            this.FilterValuesLayoutControlItem.Size = new System.Drawing.Size(128, 40);
            this.FilterValuesLayoutControlItem.Text = "Lista de UUID";
            this.FilterValuesLayoutControlItem.TextLocation = DevExpress.Utils.Locations.Top;
            this.FilterValuesLayoutControlItem.TextSize = new System.Drawing.Size(76, 13);
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.HideSimpleButton;
            this.layoutControlItem12.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.Size = new System.Drawing.Size(65, 26);
            this.layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem12.TextVisible = false;
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.clearSimpleButton;
            this.layoutControlItem9.Location = new System.Drawing.Point(65, 0);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(63, 26);
            this.layoutControlItem9.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem9.TextVisible = false;
            // 
            // layoutControl3
            // 
            this.layoutControl3.Controls.Add(this.EncabezadoGridControl);
            this.layoutControl3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl3.Location = new System.Drawing.Point(0, 0);
            this.layoutControl3.Name = "layoutControl3";
            this.layoutControl3.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(919, 277, 650, 400);
            this.layoutControl3.Root = this.DataLayoutControlGroup;
            this.layoutControl3.Size = new System.Drawing.Size(1166, 352);
            this.layoutControl3.TabIndex = 0;
            this.layoutControl3.Text = "layoutControl3";
            // 
            // DataLayoutControlGroup
            // 
            this.DataLayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.DataLayoutControlGroup.GroupBordersVisible = false;
            this.DataLayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem3});
            this.DataLayoutControlGroup.Name = "Root";
            this.DataLayoutControlGroup.Padding = new DevExpress.XtraLayout.Utils.Padding(10, 0, 10, 10);
            this.DataLayoutControlGroup.Size = new System.Drawing.Size(1166, 352);
            this.DataLayoutControlGroup.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.EncabezadoGridControl;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(1156, 332);
            this.layoutControlItem3.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem3.TextVisible = false;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem10});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(1200, 434);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.DataSplitContainerControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 58);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(1180, 356);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.panelControl2;
            this.layoutControlItem10.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem10.MaxSize = new System.Drawing.Size(0, 58);
            this.layoutControlItem10.MinSize = new System.Drawing.Size(1154, 58);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(1180, 58);
            this.layoutControlItem10.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem10.TextVisible = false;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.FileUploadBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.FilterBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "General";
            // 
            // FileUploadBarButtonItem
            // 
            this.FileUploadBarButtonItem.Caption = "Cargar Archivo";
            this.FileUploadBarButtonItem.Id = 17;
            this.FileUploadBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.subtotalspivottable_32x32;
            this.FileUploadBarButtonItem.Name = "FileUploadBarButtonItem";
            this.FileUploadBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.FileUploadBarButtonItem_ItemClick);
            // 
            // FilterBarButtonItem
            // 
            this.FilterBarButtonItem.Caption = "Filtro";
            this.FilterBarButtonItem.Id = 10;
            this.FilterBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("FilterBarButtonItem.ImageOptions.Image")));
            this.FilterBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("FilterBarButtonItem.ImageOptions.LargeImage")));
            this.FilterBarButtonItem.Name = "FilterBarButtonItem";
            this.FilterBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.FilterBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.FilterBarButtonItem_ItemClick);
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.XMLBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.PDFBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.DownloadXMLBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.DownloadPDFBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.ExportExcelBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.ExportExcelSolsaraBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.SendByMailBarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Herramientas";
            // 
            // XMLBarButtonItem
            // 
            this.XMLBarButtonItem.Caption = "Ver XML";
            this.XMLBarButtonItem.Id = 11;
            this.XMLBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._5;
            this.XMLBarButtonItem.Name = "XMLBarButtonItem";
            this.XMLBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.XMLBarButtonItem_ItemClick);
            // 
            // PDFBarButtonItem
            // 
            this.PDFBarButtonItem.Caption = "Visualizar";
            this.PDFBarButtonItem.Id = 12;
            this.PDFBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._22;
            this.PDFBarButtonItem.Name = "PDFBarButtonItem";
            this.PDFBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PDFBarButtonItem_ItemClick);
            // 
            // DownloadXMLBarButtonItem
            // 
            this.DownloadXMLBarButtonItem.Caption = "Descargar XML";
            this.DownloadXMLBarButtonItem.Id = 13;
            this.DownloadXMLBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("DownloadXMLBarButtonItem.ImageOptions.Image")));
            this.DownloadXMLBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("DownloadXMLBarButtonItem.ImageOptions.LargeImage")));
            this.DownloadXMLBarButtonItem.Name = "DownloadXMLBarButtonItem";
            this.DownloadXMLBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadXMLBarButtonItem_ItemClick);
            // 
            // DownloadPDFBarButtonItem
            // 
            this.DownloadPDFBarButtonItem.Caption = "Descargar PDF";
            this.DownloadPDFBarButtonItem.Id = 14;
            this.DownloadPDFBarButtonItem.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("DownloadPDFBarButtonItem.ImageOptions.Image")));
            this.DownloadPDFBarButtonItem.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("DownloadPDFBarButtonItem.ImageOptions.LargeImage")));
            this.DownloadPDFBarButtonItem.Name = "DownloadPDFBarButtonItem";
            this.DownloadPDFBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadPDFBarButtonItem_ItemClick);
            // 
            // ExportExcelBarButtonItem
            // 
            this.ExportExcelBarButtonItem.Caption = "Exportar";
            this.ExportExcelBarButtonItem.Id = 15;
            this.ExportExcelBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExportExcelBarButtonItem.Name = "ExportExcelBarButtonItem";
            this.ExportExcelBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportExcelBarButtonItem_ItemClick);
            // 
            // ExportExcelSolsaraBarButtonItem
            // 
            this.ExportExcelSolsaraBarButtonItem.Caption = "Exportar";
            this.ExportExcelSolsaraBarButtonItem.Id = 23;
            this.ExportExcelSolsaraBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExportExcelSolsaraBarButtonItem.Name = "ExportExcelSolsaraBarButtonItem";
            this.ExportExcelSolsaraBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportExcelSolsaraBarButtonItem_ItemClick);
            // 
            // SendByMailBarButtonItem
            // 
            this.SendByMailBarButtonItem.Caption = "Enviar por Correo";
            this.SendByMailBarButtonItem.Id = 16;
            this.SendByMailBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Email_Send;
            this.SendByMailBarButtonItem.Name = "SendByMailBarButtonItem";
            this.SendByMailBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SendByMailBarButtonItem_ItemClick);
            // 
            // xANR190010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1200, 599);
            this.DescripcionFormulario = "Permite buscar comprobantes por fecha, origen y UUIDs";
            this.FechaCreacionFormulario = new System.DateTime(2020, 11, 2, 16, 14, 7, 0);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANR190010.IconOptions.Icon")));
            this.KeyPreview = true;
            this.Name = "xANR190010";
            this.ProgramadorAutor = "Ing Desarrollador Ejemplo";
            this.Text = "Comprobantes SAT";
            this.Load += new System.EventHandler(this.xANR190010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DetalleGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EncabezadoGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EncabezadoGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).EndInit();
            this.layoutControl4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsGridLookUpEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridLookUpEdit1View)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RFCbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OriginComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartDateDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartDateDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDsButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DateTypeComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EndDateDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EndDateDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectsLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DataSplitContainerControl)).EndInit();
            this.DataSplitContainerControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.FilterLayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FilterValuesLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl3)).EndInit();
            this.layoutControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.DataLayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraEditors.SplitContainerControl DataSplitContainerControl;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraLayout.LayoutControlGroup FilterLayoutControlGroup;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraBars.BarButtonItem FilterBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private System.Windows.Forms.TextBox FilterValueTextBox;
        private DevExpress.XtraLayout.LayoutControlItem FilterValuesLayoutControlItem;
        private DevExpress.XtraLayout.LayoutControl layoutControl3;
        private DevExpress.XtraGrid.GridControl EncabezadoGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView EncabezadoGridView;
        private DevExpress.XtraLayout.LayoutControlGroup DataLayoutControlGroup;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        private DevExpress.XtraEditors.ComboBoxEdit OriginComboBoxEdit;
        private DevExpress.XtraEditors.DateEdit EndDateDateEdit;
        private DevExpress.XtraEditors.DateEdit StartDateDateEdit;
        private DevExpress.XtraBars.BarButtonItem XMLBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PDFBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadXMLBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadPDFBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.BarButtonItem ExportExcelBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SendByMailBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem FileUploadBarButtonItem;
        private DevExpress.XtraEditors.ComboBoxEdit DateTypeComboBoxEdit;
        private DevExpress.XtraEditors.ButtonEdit UUIDsButtonEdit;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private DevExpress.XtraLayout.LayoutControl layoutControl4;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraEditors.SimpleButton HideSimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;
        private DevExpress.XtraEditors.SimpleButton clearSimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem9;
        private DevExpress.XtraGrid.Views.Grid.GridView DetalleGridView;
        private DevExpress.XtraEditors.ButtonEdit RFCbuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem13;
        private DevExpress.XtraBars.BarButtonItem ExportExcelSolsaraBarButtonItem;
        private DevExpress.XtraEditors.GridLookUpEdit ProjectsGridLookUpEdit;
        private DevExpress.XtraGrid.Views.Grid.GridView gridLookUpEdit1View;
        private DevExpress.XtraLayout.LayoutControlItem ProjectsLayoutControlItem;
    }
}
