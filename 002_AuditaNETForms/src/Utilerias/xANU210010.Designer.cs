namespace AuditaNET.Forms.Utilerias
{
    partial class xANU210010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU210010));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.FhaFindateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FhaInidateEdit = new DevExpress.XtraEditors.DateEdit();
            this.BuffertextEdit = new DevExpress.XtraEditors.TextEdit();
            this.TimertextEdit = new DevExpress.XtraEditors.TextEdit();
            this.OrigenbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.LoadDatasimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ProductsGridControl = new DevExpress.XtraGrid.GridControl();
            this.ProductsGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.OrigenlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.TimerlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.BufferlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuildBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Progresstimer = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.FhaFindateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaFindateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaInidateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaInidateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BuffertextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimertextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimerlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BufferlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.BuildBarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionsRibbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(790, 141);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 141);
            this.ClientPanel.Size = new System.Drawing.Size(790, 434);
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
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.FhaFindateEdit);
            this.layoutControl1.Controls.Add(this.FhaInidateEdit);
            this.layoutControl1.Controls.Add(this.BuffertextEdit);
            this.layoutControl1.Controls.Add(this.TimertextEdit);
            this.layoutControl1.Controls.Add(this.OrigenbuttonEdit);
            this.layoutControl1.Controls.Add(this.LoadDatasimpleButton);
            this.layoutControl1.Controls.Add(this.ProductsGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 434);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // FhaFindateEdit
            // 
            this.FhaFindateEdit.EditValue = null;
            this.FhaFindateEdit.Location = new System.Drawing.Point(285, 12);
            this.FhaFindateEdit.MenuManager = this.RibbonControl;
            this.FhaFindateEdit.Name = "FhaFindateEdit";
            this.FhaFindateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaFindateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaFindateEdit.Size = new System.Drawing.Size(159, 20);
            this.FhaFindateEdit.StyleController = this.layoutControl1;
            this.FhaFindateEdit.TabIndex = 12;
            // 
            // FhaInidateEdit
            // 
            this.FhaInidateEdit.EditValue = null;
            this.FhaInidateEdit.Location = new System.Drawing.Point(72, 12);
            this.FhaInidateEdit.MenuManager = this.RibbonControl;
            this.FhaInidateEdit.Name = "FhaInidateEdit";
            this.FhaInidateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaInidateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaInidateEdit.Size = new System.Drawing.Size(149, 20);
            this.FhaInidateEdit.StyleController = this.layoutControl1;
            this.FhaInidateEdit.TabIndex = 11;
            // 
            // BuffertextEdit
            // 
            this.BuffertextEdit.EditValue = "300";
            this.BuffertextEdit.Location = new System.Drawing.Point(674, 12);
            this.BuffertextEdit.MenuManager = this.RibbonControl;
            this.BuffertextEdit.Name = "BuffertextEdit";
            this.BuffertextEdit.Size = new System.Drawing.Size(50, 20);
            this.BuffertextEdit.StyleController = this.layoutControl1;
            this.BuffertextEdit.TabIndex = 10;
            // 
            // TimertextEdit
            // 
            this.TimertextEdit.Location = new System.Drawing.Point(728, 12);
            this.TimertextEdit.MenuManager = this.RibbonControl;
            this.TimertextEdit.Name = "TimertextEdit";
            this.TimertextEdit.Properties.ReadOnly = true;
            this.TimertextEdit.Size = new System.Drawing.Size(50, 20);
            this.TimertextEdit.StyleController = this.layoutControl1;
            this.TimertextEdit.TabIndex = 9;
            // 
            // OrigenbuttonEdit
            // 
            this.OrigenbuttonEdit.Location = new System.Drawing.Point(508, 12);
            this.OrigenbuttonEdit.MenuManager = this.RibbonControl;
            this.OrigenbuttonEdit.Name = "OrigenbuttonEdit";
            this.OrigenbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.OrigenbuttonEdit.Size = new System.Drawing.Size(76, 20);
            this.OrigenbuttonEdit.StyleController = this.layoutControl1;
            this.OrigenbuttonEdit.TabIndex = 8;
            this.OrigenbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.OrigenbuttonEdit_ButtonClick);
            // 
            // LoadDatasimpleButton
            // 
            this.LoadDatasimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("LoadDatasimpleButton.ImageOptions.Image")));
            this.LoadDatasimpleButton.Location = new System.Drawing.Point(588, 12);
            this.LoadDatasimpleButton.Name = "LoadDatasimpleButton";
            this.LoadDatasimpleButton.Size = new System.Drawing.Size(72, 22);
            this.LoadDatasimpleButton.StyleController = this.layoutControl1;
            this.LoadDatasimpleButton.TabIndex = 7;
            this.LoadDatasimpleButton.Text = "Consultar";
            this.LoadDatasimpleButton.Click += new System.EventHandler(this.LoadDatasimpleButton_Click);
            // 
            // ProductsGridControl
            // 
            this.ProductsGridControl.Location = new System.Drawing.Point(12, 38);
            this.ProductsGridControl.MainView = this.ProductsGridView;
            this.ProductsGridControl.MenuManager = this.RibbonControl;
            this.ProductsGridControl.Name = "ProductsGridControl";
            this.ProductsGridControl.Size = new System.Drawing.Size(766, 384);
            this.ProductsGridControl.TabIndex = 4;
            this.ProductsGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ProductsGridView});
            // 
            // ProductsGridView
            // 
            this.ProductsGridView.GridControl = this.ProductsGridControl;
            this.ProductsGridView.Name = "ProductsGridView";
            this.ProductsGridView.OptionsView.ShowFooter = true;
            this.ProductsGridView.OptionsView.ShowViewCaption = true;
            this.ProductsGridView.ViewCaption = "Detalle de Documentos";
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.emptySpaceItem1,
            this.OrigenlayoutControlItem,
            this.TimerlayoutControlItem,
            this.BufferlayoutControlItem,
            this.layoutControlItem3,
            this.layoutControlItem4});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 434);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ProductsGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 26);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(770, 388);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.LoadDatasimpleButton;
            this.layoutControlItem2.Location = new System.Drawing.Point(576, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(76, 26);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(652, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(10, 26);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // OrigenlayoutControlItem
            // 
            this.OrigenlayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.OrigenlayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.OrigenlayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.OrigenlayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.OrigenlayoutControlItem.Control = this.OrigenbuttonEdit;
            this.OrigenlayoutControlItem.Location = new System.Drawing.Point(436, 0);
            this.OrigenlayoutControlItem.Name = "OrigenlayoutControlItem";
            this.OrigenlayoutControlItem.Size = new System.Drawing.Size(140, 26);
            this.OrigenlayoutControlItem.Text = "Origen:";
            this.OrigenlayoutControlItem.TextSize = new System.Drawing.Size(57, 13);
            // 
            // TimerlayoutControlItem
            // 
            this.TimerlayoutControlItem.Control = this.TimertextEdit;
            this.TimerlayoutControlItem.Location = new System.Drawing.Point(716, 0);
            this.TimerlayoutControlItem.Name = "TimerlayoutControlItem";
            this.TimerlayoutControlItem.Size = new System.Drawing.Size(54, 26);
            this.TimerlayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.TimerlayoutControlItem.TextVisible = false;
            // 
            // BufferlayoutControlItem
            // 
            this.BufferlayoutControlItem.Control = this.BuffertextEdit;
            this.BufferlayoutControlItem.Location = new System.Drawing.Point(662, 0);
            this.BufferlayoutControlItem.Name = "BufferlayoutControlItem";
            this.BufferlayoutControlItem.Size = new System.Drawing.Size(54, 26);
            this.BufferlayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.BufferlayoutControlItem.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.FhaInidateEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(213, 26);
            this.layoutControlItem3.Text = "Fecha Inicio";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(57, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.FhaFindateEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(213, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(223, 26);
            this.layoutControlItem4.Text = "Fecha Final";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(57, 13);
            // 
            // OptionsRibbonPage
            // 
            this.OptionsRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.GeneralRibbonPageGroup});
            this.OptionsRibbonPage.Name = "OptionsRibbonPage";
            this.OptionsRibbonPage.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup
            // 
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.BuildBarButtonItem);
            this.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup";
            this.GeneralRibbonPageGroup.Text = "General";
            // 
            // BuildBarButtonItem
            // 
            this.BuildBarButtonItem.Caption = "Procesar";
            this.BuildBarButtonItem.Id = 9;
            this.BuildBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._28;
            this.BuildBarButtonItem.Name = "BuildBarButtonItem";
            this.BuildBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem1.Text = "Procesar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Ejecuta el proceso de generación de los impuestos x Producto";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "Northwind Labs";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.BuildBarButtonItem.SuperTip = superToolTip1;
            this.BuildBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BuildBarButtonItem_ItemClick);
            // 
            // Progresstimer
            // 
            this.Progresstimer.Interval = 1000;
            this.Progresstimer.Tick += new System.EventHandler(this.Progresstimer_Tick);
            // 
            // xANU210010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU210010.IconOptions.Icon")));
            this.Name = "xANU210010";
            this.Text = "Utilería para Generación de Impuestos x Producto";
            this.Load += new System.EventHandler(this.xANU200010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.FhaFindateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaFindateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaInidateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaInidateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BuffertextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimertextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimerlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BufferlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem BuildBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OptionsRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraGrid.GridControl ProductsGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ProductsGridView;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.SimpleButton LoadDatasimpleButton;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraEditors.ButtonEdit OrigenbuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem OrigenlayoutControlItem;
        private DevExpress.XtraEditors.TextEdit TimertextEdit;
        private DevExpress.XtraLayout.LayoutControlItem TimerlayoutControlItem;
        private System.Windows.Forms.Timer Progresstimer;
        private DevExpress.XtraEditors.TextEdit BuffertextEdit;
        private DevExpress.XtraLayout.LayoutControlItem BufferlayoutControlItem;
        private DevExpress.XtraEditors.DateEdit FhaFindateEdit;
        private DevExpress.XtraEditors.DateEdit FhaInidateEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
    }
}
