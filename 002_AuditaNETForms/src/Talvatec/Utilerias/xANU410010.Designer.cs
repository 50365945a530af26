namespace AuditaNET.Forms.Talvatec.Utilerias
{
    partial class xANU410010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU410010));
            this.GeneralRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.StartProcessBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.NewBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DeleteBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EditBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.IsVerifyCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CancelSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AddSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ProjectSearchLookUpEdit = new DevExpress.XtraEditors.SearchLookUpEdit();
            this.searchLookUpEdit1View = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ProcessComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.FiltersGridControl = new DevExpress.XtraGrid.GridControl();
            this.FiltersGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.NogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProjectIdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProjectGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ProcessGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsVerifyGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.NewFilterLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.timer = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.IsVerifyCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectSearchLookUpEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.searchLookUpEdit1View)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProcessComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FiltersGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FiltersGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NewFilterLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.StartProcessBarButtonItem,
            this.NewBarButtonItem,
            this.DeleteBarButtonItem,
            this.EditBarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 14;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.GeneralRibbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Left;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(973, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            this.RibbonControl.Click += new System.EventHandler(this.RibbonControl_Click);
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(973, 365);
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
            // GeneralRibbonPage
            // 
            this.GeneralRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.GeneralRibbonPage.Name = "GeneralRibbonPage";
            this.GeneralRibbonPage.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.StartProcessBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // StartProcessBarButtonItem
            // 
            this.StartProcessBarButtonItem.Caption = "Iniciar";
            this.StartProcessBarButtonItem.Id = 10;
            this.StartProcessBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.StartProcessBarButtonItem.Name = "StartProcessBarButtonItem";
            this.StartProcessBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StartProcessBarButtonItem_ItemClick);
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.NewBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.DeleteBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.EditBarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "ABC";
            // 
            // NewBarButtonItem
            // 
            this.NewBarButtonItem.Caption = "Agregar";
            this.NewBarButtonItem.Id = 11;
            this.NewBarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.NewBarButtonItem.Name = "NewBarButtonItem";
            this.NewBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.NewBarButtonItem_ItemClick);
            // 
            // DeleteBarButtonItem
            // 
            this.DeleteBarButtonItem.Caption = "Eliminar";
            this.DeleteBarButtonItem.Id = 12;
            this.DeleteBarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.DeleteBarButtonItem.Name = "DeleteBarButtonItem";
            this.DeleteBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DeleteBarButtonItem_ItemClick);
            // 
            // EditBarButtonItem
            // 
            this.EditBarButtonItem.Caption = "Modificar";
            this.EditBarButtonItem.Id = 13;
            this.EditBarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.EditBarButtonItem.Name = "EditBarButtonItem";
            this.EditBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EditBarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.groupControl1);
            this.layoutControl1.Controls.Add(this.FiltersGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(973, 365);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // groupControl1
            // 
            this.groupControl1.CaptionImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("groupControl1.CaptionImageOptions.Image")));
            this.groupControl1.Controls.Add(this.layoutControl2);
            this.groupControl1.GroupStyle = DevExpress.Utils.GroupStyle.Light;
            this.groupControl1.Location = new System.Drawing.Point(12, 12);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(341, 341);
            this.groupControl1.TabIndex = 14;
            this.groupControl1.Text = "Agregar Filtro";
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.IsVerifyCheckEdit);
            this.layoutControl2.Controls.Add(this.CancelSimpleButton);
            this.layoutControl2.Controls.Add(this.AddSimpleButton);
            this.layoutControl2.Controls.Add(this.ProjectSearchLookUpEdit);
            this.layoutControl2.Controls.Add(this.ProcessComboBoxEdit);
            this.layoutControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl2.Location = new System.Drawing.Point(2, 23);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.Root = this.layoutControlGroup2;
            this.layoutControl2.Size = new System.Drawing.Size(337, 316);
            this.layoutControl2.TabIndex = 0;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // IsVerifyCheckEdit
            // 
            this.IsVerifyCheckEdit.Location = new System.Drawing.Point(12, 60);
            this.IsVerifyCheckEdit.MenuManager = this.RibbonControl;
            this.IsVerifyCheckEdit.Name = "IsVerifyCheckEdit";
            this.IsVerifyCheckEdit.Properties.Caption = "Solo verificar";
            this.IsVerifyCheckEdit.Size = new System.Drawing.Size(313, 19);
            this.IsVerifyCheckEdit.StyleController = this.layoutControl2;
            this.IsVerifyCheckEdit.TabIndex = 15;
            // 
            // CancelSimpleButton
            // 
            this.CancelSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("CancelSimpleButton.ImageOptions.Image")));
            this.CancelSimpleButton.Location = new System.Drawing.Point(12, 83);
            this.CancelSimpleButton.Name = "CancelSimpleButton";
            this.CancelSimpleButton.Size = new System.Drawing.Size(154, 22);
            this.CancelSimpleButton.StyleController = this.layoutControl2;
            this.CancelSimpleButton.TabIndex = 14;
            this.CancelSimpleButton.Text = "Cancelar";
            this.CancelSimpleButton.Click += new System.EventHandler(this.CancelSimpleButton_Click);
            // 
            // AddSimpleButton
            // 
            this.AddSimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("AddSimpleButton.ImageOptions.Image")));
            this.AddSimpleButton.Location = new System.Drawing.Point(170, 83);
            this.AddSimpleButton.Name = "AddSimpleButton";
            this.AddSimpleButton.Size = new System.Drawing.Size(155, 22);
            this.AddSimpleButton.StyleController = this.layoutControl2;
            this.AddSimpleButton.TabIndex = 9;
            this.AddSimpleButton.Text = "Agregar";
            this.AddSimpleButton.Click += new System.EventHandler(this.AddSimpleButton_Click);
            // 
            // ProjectSearchLookUpEdit
            // 
            this.ProjectSearchLookUpEdit.Location = new System.Drawing.Point(56, 12);
            this.ProjectSearchLookUpEdit.MenuManager = this.RibbonControl;
            this.ProjectSearchLookUpEdit.Name = "ProjectSearchLookUpEdit";
            this.ProjectSearchLookUpEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ProjectSearchLookUpEdit.Properties.PopupView = this.searchLookUpEdit1View;
            this.ProjectSearchLookUpEdit.Size = new System.Drawing.Size(269, 20);
            this.ProjectSearchLookUpEdit.StyleController = this.layoutControl2;
            this.ProjectSearchLookUpEdit.TabIndex = 4;
            // 
            // searchLookUpEdit1View
            // 
            this.searchLookUpEdit1View.FocusRectStyle = DevExpress.XtraGrid.Views.Grid.DrawFocusRectStyle.RowFocus;
            this.searchLookUpEdit1View.Name = "searchLookUpEdit1View";
            this.searchLookUpEdit1View.OptionsSelection.EnableAppearanceFocusedCell = false;
            this.searchLookUpEdit1View.OptionsView.ShowGroupPanel = false;
            // 
            // ProcessComboBoxEdit
            // 
            this.ProcessComboBoxEdit.Location = new System.Drawing.Point(56, 36);
            this.ProcessComboBoxEdit.MenuManager = this.RibbonControl;
            this.ProcessComboBoxEdit.Name = "ProcessComboBoxEdit";
            this.ProcessComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ProcessComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.ProcessComboBoxEdit.Size = new System.Drawing.Size(269, 20);
            this.ProcessComboBoxEdit.StyleController = this.layoutControl2;
            this.ProcessComboBoxEdit.TabIndex = 2;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup2.GroupBordersVisible = false;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem6,
            this.layoutControlItem4,
            this.layoutControlItem3,
            this.layoutControlItem10,
            this.layoutControlItem2});
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(337, 316);
            this.layoutControlGroup2.TextVisible = false;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItem6.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem6.Control = this.ProjectSearchLookUpEdit;
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(317, 24);
            this.layoutControlItem6.Text = "Empresa";
            this.layoutControlItem6.TextSize = new System.Drawing.Size(41, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.layoutControlItem4.AppearanceItemCaption.Options.UseForeColor = true;
            this.layoutControlItem4.Control = this.ProcessComboBoxEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(317, 24);
            this.layoutControlItem4.Text = "Proceso";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(41, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.AddSimpleButton;
            this.layoutControlItem3.Location = new System.Drawing.Point(158, 71);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(159, 225);
            this.layoutControlItem3.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem3.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.CancelSimpleButton;
            this.layoutControlItem10.Location = new System.Drawing.Point(0, 71);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(158, 225);
            this.layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem10.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.IsVerifyCheckEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(317, 23);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // FiltersGridControl
            // 
            this.FiltersGridControl.Location = new System.Drawing.Point(357, 12);
            this.FiltersGridControl.MainView = this.FiltersGridView;
            this.FiltersGridControl.MenuManager = this.RibbonControl;
            this.FiltersGridControl.Name = "FiltersGridControl";
            this.FiltersGridControl.Size = new System.Drawing.Size(604, 341);
            this.FiltersGridControl.TabIndex = 10;
            this.FiltersGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.FiltersGridView});
            // 
            // FiltersGridView
            // 
            this.FiltersGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.NogridColumn,
            this.ProjectIdGridColumn,
            this.ProjectGridColumn,
            this.ProcessGridColumn,
            this.IsVerifyGridColumn});
            this.FiltersGridView.GridControl = this.FiltersGridControl;
            this.FiltersGridView.GroupCount = 1;
            this.FiltersGridView.Name = "FiltersGridView";
            this.FiltersGridView.OptionsBehavior.Editable = false;
            this.FiltersGridView.OptionsBehavior.ReadOnly = true;
            this.FiltersGridView.OptionsView.AutoCalcPreviewLineCount = true;
            this.FiltersGridView.OptionsView.ShowPreview = true;
            this.FiltersGridView.OptionsView.ShowViewCaption = true;
            this.FiltersGridView.PreviewFieldName = "Message";
            this.FiltersGridView.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.ProjectGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.FiltersGridView.ViewCaption = "Filtros";
            // 
            // NogridColumn
            // 
            this.NogridColumn.Caption = "No";
            this.NogridColumn.FieldName = "No";
            this.NogridColumn.Name = "NogridColumn";
            this.NogridColumn.Visible = true;
            this.NogridColumn.VisibleIndex = 0;
            // 
            // ProjectIdGridColumn
            // 
            this.ProjectIdGridColumn.Caption = "Id del Proyecto";
            this.ProjectIdGridColumn.FieldName = "ProjectId";
            this.ProjectIdGridColumn.Name = "ProjectIdGridColumn";
            // 
            // ProjectGridColumn
            // 
            this.ProjectGridColumn.Caption = "Empresa";
            this.ProjectGridColumn.FieldName = "Project";
            this.ProjectGridColumn.Name = "ProjectGridColumn";
            this.ProjectGridColumn.Visible = true;
            this.ProjectGridColumn.VisibleIndex = 1;
            // 
            // ProcessGridColumn
            // 
            this.ProcessGridColumn.Caption = "Proceso";
            this.ProcessGridColumn.FieldName = "Process";
            this.ProcessGridColumn.Name = "ProcessGridColumn";
            this.ProcessGridColumn.Visible = true;
            this.ProcessGridColumn.VisibleIndex = 1;
            // 
            // IsVerifyGridColumn
            // 
            this.IsVerifyGridColumn.Caption = "Solo verificar";
            this.IsVerifyGridColumn.FieldName = "IsVerify";
            this.IsVerifyGridColumn.Name = "IsVerifyGridColumn";
            this.IsVerifyGridColumn.Visible = true;
            this.IsVerifyGridColumn.VisibleIndex = 2;
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.NewFilterLayoutControlItem});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(973, 365);
            this.Root.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.FiltersGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(345, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(608, 345);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // NewFilterLayoutControlItem
            // 
            this.NewFilterLayoutControlItem.Control = this.groupControl1;
            this.NewFilterLayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.NewFilterLayoutControlItem.MaxSize = new System.Drawing.Size(345, 0);
            this.NewFilterLayoutControlItem.MinSize = new System.Drawing.Size(345, 5);
            this.NewFilterLayoutControlItem.Name = "NewFilterLayoutControlItem";
            this.NewFilterLayoutControlItem.Size = new System.Drawing.Size(345, 345);
            this.NewFilterLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.NewFilterLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.NewFilterLayoutControlItem.TextVisible = false;
            this.NewFilterLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(945, 104);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "add_32x32.png");
            this.LargeImageCollection.Images.SetKeyName(1, "cancel_32x32.png");
            this.LargeImageCollection.Images.SetKeyName(2, "edit_32x32.png");
            // 
            // timer
            // 
            this.timer.Tick += new System.EventHandler(this.timer_Tick);
            // 
            // xANU410010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(973, 528);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU410010.IconOptions.Icon")));
            this.Name = "xANU410010";
            this.Text = "Auditoria";
            this.Load += new System.EventHandler(this.xANR200010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.IsVerifyCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProjectSearchLookUpEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.searchLookUpEdit1View)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProcessComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FiltersGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FiltersGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NewFilterLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem StartProcessBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage GeneralRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraEditors.SimpleButton AddSimpleButton;
        private DevExpress.XtraGrid.GridControl FiltersGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView FiltersGridView;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.SearchLookUpEdit ProjectSearchLookUpEdit;
        private DevExpress.XtraGrid.Views.Grid.GridView searchLookUpEdit1View;
        private DevExpress.XtraEditors.ComboBoxEdit ProcessComboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem NewFilterLayoutControlItem;
        private DevExpress.XtraBars.BarButtonItem NewBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DeleteBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EditBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraEditors.SimpleButton CancelSimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraGrid.Columns.GridColumn ProcessGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ProjectIdGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ProjectGridColumn;
        private System.Windows.Forms.Timer timer;
        private DevExpress.XtraGrid.Columns.GridColumn NogridColumn;
        private DevExpress.XtraEditors.CheckEdit IsVerifyCheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraGrid.Columns.GridColumn IsVerifyGridColumn;
    }
}
