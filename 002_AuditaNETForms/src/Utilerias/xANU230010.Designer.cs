namespace AuditaNET.Forms.Utilerias
{
    partial class xANU230010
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU230010));
            DevExpress.Utils.SuperToolTip buildSuperToolTip = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem buildToolTipTitleItem = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem buildToolTipItem = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem buildToolTipSeparatorItem = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem buildToolTipFooterItem = new DevExpress.Utils.ToolTipTitleItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.TimertextEdit = new DevExpress.XtraEditors.TextEdit();
            this.OrigenbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.LoadDatasimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.MesbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.AniobuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.ProductsGridControl = new DevExpress.XtraGrid.GridControl();
            this.ProductsGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.AniolayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.MeslayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.OrigenlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.TimerlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuildBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Progresstimer = new System.Windows.Forms.Timer(this.components);
            this.UUIDTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TimertextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniobuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimerlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.BuildBarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionsRibbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(790, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(790, 438);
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
            this.layoutControl1.Controls.Add(this.UUIDTextEdit);
            this.layoutControl1.Controls.Add(this.TimertextEdit);
            this.layoutControl1.Controls.Add(this.OrigenbuttonEdit);
            this.layoutControl1.Controls.Add(this.LoadDatasimpleButton);
            this.layoutControl1.Controls.Add(this.MesbuttonEdit);
            this.layoutControl1.Controls.Add(this.AniobuttonEdit);
            this.layoutControl1.Controls.Add(this.ProductsGridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 438);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // TimertextEdit
            // 
            this.TimertextEdit.Location = new System.Drawing.Point(683, 12);
            this.TimertextEdit.MenuManager = this.RibbonControl;
            this.TimertextEdit.Name = "TimertextEdit";
            this.TimertextEdit.Properties.ReadOnly = true;
            this.TimertextEdit.Size = new System.Drawing.Size(95, 20);
            this.TimertextEdit.StyleController = this.layoutControl1;
            this.TimertextEdit.TabIndex = 9;
            // 
            // OrigenbuttonEdit
            // 
            this.OrigenbuttonEdit.Location = new System.Drawing.Point(373, 12);
            this.OrigenbuttonEdit.MenuManager = this.RibbonControl;
            this.OrigenbuttonEdit.Name = "OrigenbuttonEdit";
            this.OrigenbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.OrigenbuttonEdit.Size = new System.Drawing.Size(129, 20);
            this.OrigenbuttonEdit.StyleController = this.layoutControl1;
            this.OrigenbuttonEdit.TabIndex = 8;
            this.OrigenbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.OrigenbuttonEdit_ButtonClick);
            // 
            // LoadDatasimpleButton
            // 
            this.LoadDatasimpleButton.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("LoadDatasimpleButton.ImageOptions.Image")));
            this.LoadDatasimpleButton.Location = new System.Drawing.Point(506, 12);
            this.LoadDatasimpleButton.Name = "LoadDatasimpleButton";
            this.LoadDatasimpleButton.Size = new System.Drawing.Size(74, 22);
            this.LoadDatasimpleButton.StyleController = this.layoutControl1;
            this.LoadDatasimpleButton.TabIndex = 7;
            this.LoadDatasimpleButton.Text = "Consultar";
            this.LoadDatasimpleButton.Click += new System.EventHandler(this.LoadDatasimpleButton_Click);
            // 
            // MesbuttonEdit
            // 
            this.MesbuttonEdit.Location = new System.Drawing.Point(223, 12);
            this.MesbuttonEdit.MenuManager = this.RibbonControl;
            this.MesbuttonEdit.Name = "MesbuttonEdit";
            this.MesbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.MesbuttonEdit.Size = new System.Drawing.Size(103, 20);
            this.MesbuttonEdit.StyleController = this.layoutControl1;
            this.MesbuttonEdit.TabIndex = 6;
            this.MesbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.MesbuttonEdit_ButtonClick);
            // 
            // AniobuttonEdit
            // 
            this.AniobuttonEdit.Location = new System.Drawing.Point(55, 12);
            this.AniobuttonEdit.MenuManager = this.RibbonControl;
            this.AniobuttonEdit.Name = "AniobuttonEdit";
            this.AniobuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AniobuttonEdit.Size = new System.Drawing.Size(121, 20);
            this.AniobuttonEdit.StyleController = this.layoutControl1;
            this.AniobuttonEdit.TabIndex = 5;
            this.AniobuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.AniobuttonEdit_ButtonClick);
            // 
            // ProductsGridControl
            // 
            this.ProductsGridControl.Location = new System.Drawing.Point(12, 62);
            this.ProductsGridControl.MainView = this.ProductsGridView;
            this.ProductsGridControl.MenuManager = this.RibbonControl;
            this.ProductsGridControl.Name = "ProductsGridControl";
            this.ProductsGridControl.Size = new System.Drawing.Size(766, 364);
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
            this.AniolayoutControlItem,
            this.MeslayoutControlItem,
            this.layoutControlItem2,
            this.emptySpaceItem1,
            this.OrigenlayoutControlItem,
            this.TimerlayoutControlItem,
            this.layoutControlItem3});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 438);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ProductsGridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 50);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(770, 368);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // AniolayoutControlItem
            // 
            this.AniolayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.AniolayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.AniolayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.AniolayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.AniolayoutControlItem.Control = this.AniobuttonEdit;
            this.AniolayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.AniolayoutControlItem.Name = "AniolayoutControlItem";
            this.AniolayoutControlItem.Size = new System.Drawing.Size(168, 26);
            this.AniolayoutControlItem.Text = "Año:";
            this.AniolayoutControlItem.TextSize = new System.Drawing.Size(40, 13);
            // 
            // MeslayoutControlItem
            // 
            this.MeslayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.MeslayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.MeslayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.MeslayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.MeslayoutControlItem.Control = this.MesbuttonEdit;
            this.MeslayoutControlItem.Location = new System.Drawing.Point(168, 0);
            this.MeslayoutControlItem.Name = "MeslayoutControlItem";
            this.MeslayoutControlItem.Size = new System.Drawing.Size(150, 26);
            this.MeslayoutControlItem.Text = "Mes:";
            this.MeslayoutControlItem.TextSize = new System.Drawing.Size(40, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.LoadDatasimpleButton;
            this.layoutControlItem2.Location = new System.Drawing.Point(494, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(78, 26);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(572, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(99, 26);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // OrigenlayoutControlItem
            // 
            this.OrigenlayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.OrigenlayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.OrigenlayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.OrigenlayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.OrigenlayoutControlItem.Control = this.OrigenbuttonEdit;
            this.OrigenlayoutControlItem.Location = new System.Drawing.Point(318, 0);
            this.OrigenlayoutControlItem.Name = "OrigenlayoutControlItem";
            this.OrigenlayoutControlItem.Size = new System.Drawing.Size(176, 26);
            this.OrigenlayoutControlItem.Text = "Origen:";
            this.OrigenlayoutControlItem.TextSize = new System.Drawing.Size(40, 13);
            // 
            // TimerlayoutControlItem
            // 
            this.TimerlayoutControlItem.Control = this.TimertextEdit;
            this.TimerlayoutControlItem.Location = new System.Drawing.Point(671, 0);
            this.TimerlayoutControlItem.Name = "TimerlayoutControlItem";
            this.TimerlayoutControlItem.Size = new System.Drawing.Size(99, 26);
            this.TimerlayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.TimerlayoutControlItem.TextVisible = false;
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
            buildToolTipTitleItem.Text = "Procesar";
            buildToolTipItem.LeftIndent = 6;
            buildToolTipItem.Text = "Ejecuta el proceso de generación de los impuestos x Producto";
            buildToolTipFooterItem.LeftIndent = 6;
            buildToolTipFooterItem.Text = "RalleNia";
            buildSuperToolTip.Items.Add(buildToolTipTitleItem);
            buildSuperToolTip.Items.Add(buildToolTipItem);
            buildSuperToolTip.Items.Add(buildToolTipSeparatorItem);
            buildSuperToolTip.Items.Add(buildToolTipFooterItem);
            this.BuildBarButtonItem.SuperTip = buildSuperToolTip;
            this.BuildBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BuildBarButtonItem_ItemClick);
            // 
            // Progresstimer
            // 
            this.Progresstimer.Interval = 1000;
            this.Progresstimer.Tick += new System.EventHandler(this.Progresstimer_Tick);
            // 
            // UUIDTextEdit
            // 
            this.UUIDTextEdit.EditValue = "";
            this.UUIDTextEdit.Location = new System.Drawing.Point(55, 38);
            this.UUIDTextEdit.MenuManager = this.RibbonControl;
            this.UUIDTextEdit.Name = "UUIDTextEdit";
            this.UUIDTextEdit.Size = new System.Drawing.Size(723, 20);
            this.UUIDTextEdit.StyleController = this.layoutControl1;
            this.UUIDTextEdit.TabIndex = 10;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.UUIDTextEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 26);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(770, 24);
            this.layoutControlItem3.Text = "UUID";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(40, 13);
            // 
            // xANU230010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.Name = "xANU230010";
            this.Text = "Utilería para Verificar Correlación entre XML y Complementos de Pago";
            this.Load += new System.EventHandler(this.xANU230010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.TimertextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MesbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniobuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductsGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniolayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MeslayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OrigenlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimerlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private DevExpress.XtraBars.BarButtonItem BuildBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OptionsRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GeneralRibbonPageGroup;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraGrid.GridControl ProductsGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ProductsGridView;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraEditors.SimpleButton LoadDatasimpleButton;
        private DevExpress.XtraEditors.ButtonEdit MesbuttonEdit;
        private DevExpress.XtraEditors.ButtonEdit AniobuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem AniolayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem MeslayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraEditors.ButtonEdit OrigenbuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem OrigenlayoutControlItem;
        private DevExpress.XtraEditors.TextEdit TimertextEdit;
        private DevExpress.XtraLayout.LayoutControlItem TimerlayoutControlItem;
        private System.Windows.Forms.Timer Progresstimer;
        private DevExpress.XtraEditors.TextEdit UUIDTextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
    }
}
