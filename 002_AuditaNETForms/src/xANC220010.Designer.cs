namespace AuditaNET.Forms
{
    partial class xANC220010
    {
        private System.ComponentModel.IContainer components;
        private DevExpress.XtraBars.BarButtonItem GuardarBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SelectBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OpcionesRibbonPageGroup;
        internal DevExpress.XtraEditors.GroupControl SucursalesGroupControl;
        internal DevExpress.XtraEditors.CheckedListBoxControl SucursalesCheckedListBoxControl;
        internal DevExpress.XtraEditors.CheckEdit TodosSucursalesCheckEdit;
        internal DevExpress.XtraEditors.GroupControl SeriesGroupControl;
        internal DevExpress.XtraEditors.CheckedListBoxControl SeriesCheckedListBoxControl;
        internal DevExpress.XtraEditors.CheckEdit TodosSeriesCheckEdit;
        internal DevExpress.XtraEditors.GroupControl UsersGroupControl;
        internal DevExpress.XtraEditors.ListBoxControl UsersListBoxControl;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC220010));
            this.OpcionesRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.OpcionesRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SelectBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.GuardarBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.UsersGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.UsersListBoxControl = new DevExpress.XtraEditors.ListBoxControl();
            this.SeriesGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.SeriesCheckedListBoxControl = new DevExpress.XtraEditors.CheckedListBoxControl();
            this.TodosSeriesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SucursalesGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.SucursalesCheckedListBoxControl = new DevExpress.XtraEditors.CheckedListBoxControl();
            this.TodosSucursalesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UsersGroupControl)).BeginInit();
            this.UsersGroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UsersListBoxControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SeriesGroupControl)).BeginInit();
            this.SeriesGroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SeriesCheckedListBoxControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodosSeriesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SucursalesGroupControl)).BeginInit();
            this.SucursalesGroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SucursalesCheckedListBoxControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodosSucursalesCheckEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.GuardarBarButtonItem,
            this.SelectBarButtonItem});
            this.RibbonControl.MaxItemId = 12;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OpcionesRibbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(766, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.SucursalesGroupControl);
            this.ClientPanel.Controls.Add(this.SeriesGroupControl);
            this.ClientPanel.Controls.Add(this.UsersGroupControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(766, 390);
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
            // OpcionesRibbonPage
            // 
            this.OpcionesRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.OpcionesRibbonPageGroup});
            this.OpcionesRibbonPage.Name = "OpcionesRibbonPage";
            this.OpcionesRibbonPage.Text = "Opciones";
            // 
            // OpcionesRibbonPageGroup
            // 
            this.OpcionesRibbonPageGroup.ItemLinks.Add(this.SelectBarButtonItem);
            this.OpcionesRibbonPageGroup.ItemLinks.Add(this.GuardarBarButtonItem);
            this.OpcionesRibbonPageGroup.Name = "OpcionesRibbonPageGroup";
            this.OpcionesRibbonPageGroup.Text = "Opciones";
            // 
            // SelectBarButtonItem
            // 
            this.SelectBarButtonItem.Caption = "Editar";
            this.SelectBarButtonItem.Id = 11;
            this.SelectBarButtonItem.LargeGlyph = global::AuditaNET.Properties.Resources.Document_2_Edit_2;
            this.SelectBarButtonItem.Name = "SelectBarButtonItem";
            this.SelectBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SelectBarButtonItem_ItemClick);
            // 
            // GuardarBarButtonItem
            // 
            this.GuardarBarButtonItem.Caption = "Guardar";
            this.GuardarBarButtonItem.Id = 10;
            this.GuardarBarButtonItem.LargeGlyph = global::AuditaNET.Properties.Resources.Ribbon_Save_32x32;
            this.GuardarBarButtonItem.Name = "GuardarBarButtonItem";
            this.GuardarBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.GuardarBarButtonItem_ItemClick);
            // 
            // UsersGroupControl
            // 
            this.UsersGroupControl.Controls.Add(this.UsersListBoxControl);
            this.UsersGroupControl.Location = new System.Drawing.Point(3, 6);
            this.UsersGroupControl.Name = "UsersGroupControl";
            this.UsersGroupControl.Size = new System.Drawing.Size(200, 378);
            this.UsersGroupControl.TabIndex = 1;
            this.UsersGroupControl.Text = "Usuarios";
            // 
            // UsersListBoxControl
            // 
            this.UsersListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UsersListBoxControl.Location = new System.Drawing.Point(2, 21);
            this.UsersListBoxControl.Name = "UsersListBoxControl";
            this.UsersListBoxControl.Size = new System.Drawing.Size(196, 355);
            this.UsersListBoxControl.TabIndex = 1;
            this.UsersListBoxControl.SelectedIndexChanged += new System.EventHandler(this.UsersListBoxControl_SelectedIndexChanged);
            // 
            // SeriesGroupControl
            // 
            this.SeriesGroupControl.Controls.Add(this.SeriesCheckedListBoxControl);
            this.SeriesGroupControl.Controls.Add(this.TodosSeriesCheckEdit);
            this.SeriesGroupControl.Location = new System.Drawing.Point(209, 6);
            this.SeriesGroupControl.Name = "SeriesGroupControl";
            this.SeriesGroupControl.Size = new System.Drawing.Size(209, 378);
            this.SeriesGroupControl.TabIndex = 2;
            this.SeriesGroupControl.Text = "Series";
            // 
            // SeriesCheckedListBoxControl
            // 
            this.SeriesCheckedListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SeriesCheckedListBoxControl.Location = new System.Drawing.Point(2, 40);
            this.SeriesCheckedListBoxControl.Name = "SeriesCheckedListBoxControl";
            this.SeriesCheckedListBoxControl.Size = new System.Drawing.Size(205, 336);
            this.SeriesCheckedListBoxControl.TabIndex = 3;
            // 
            // TodosSeriesCheckEdit
            // 
            this.TodosSeriesCheckEdit.Dock = System.Windows.Forms.DockStyle.Top;
            this.TodosSeriesCheckEdit.Location = new System.Drawing.Point(2, 21);
            this.TodosSeriesCheckEdit.MenuManager = this.RibbonControl;
            this.TodosSeriesCheckEdit.Name = "TodosSeriesCheckEdit";
            this.TodosSeriesCheckEdit.Properties.Caption = "Selecciona Todo";
            this.TodosSeriesCheckEdit.Size = new System.Drawing.Size(205, 19);
            this.TodosSeriesCheckEdit.TabIndex = 1;
            this.TodosSeriesCheckEdit.CheckedChanged += new System.EventHandler(this.TodosSeriesCheckEdit_CheckedChanged);
            // 
            // SucursalesGroupControl
            // 
            this.SucursalesGroupControl.Controls.Add(this.SucursalesCheckedListBoxControl);
            this.SucursalesGroupControl.Controls.Add(this.TodosSucursalesCheckEdit);
            this.SucursalesGroupControl.Location = new System.Drawing.Point(424, 6);
            this.SucursalesGroupControl.Name = "SucursalesGroupControl";
            this.SucursalesGroupControl.Size = new System.Drawing.Size(339, 378);
            this.SucursalesGroupControl.TabIndex = 3;
            this.SucursalesGroupControl.Text = "Sucursales";
            // 
            // SucursalesCheckedListBoxControl
            // 
            this.SucursalesCheckedListBoxControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SucursalesCheckedListBoxControl.Location = new System.Drawing.Point(2, 40);
            this.SucursalesCheckedListBoxControl.Name = "SucursalesCheckedListBoxControl";
            this.SucursalesCheckedListBoxControl.Size = new System.Drawing.Size(335, 336);
            this.SucursalesCheckedListBoxControl.TabIndex = 3;
            // 
            // TodosSucursalesCheckEdit
            // 
            this.TodosSucursalesCheckEdit.Dock = System.Windows.Forms.DockStyle.Top;
            this.TodosSucursalesCheckEdit.Location = new System.Drawing.Point(2, 21);
            this.TodosSucursalesCheckEdit.MenuManager = this.RibbonControl;
            this.TodosSucursalesCheckEdit.Name = "TodosSucursalesCheckEdit";
            this.TodosSucursalesCheckEdit.Properties.Caption = "Selecciona Todo";
            this.TodosSucursalesCheckEdit.Size = new System.Drawing.Size(335, 19);
            this.TodosSucursalesCheckEdit.TabIndex = 2;
            this.TodosSucursalesCheckEdit.CheckedChanged += new System.EventHandler(this.TodosSucursalesCheckEdit_CheckedChanged);
            // 
            // xANC220010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(766, 552);
            this.Name = "xANC220010";
            this.Text = "Configuración de Usuarios con Series y Sucursales Permitidas";
            this.Load += new System.EventHandler(this.xANC220010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UsersGroupControl)).EndInit();
            this.UsersGroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.UsersListBoxControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SeriesGroupControl)).EndInit();
            this.SeriesGroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SeriesCheckedListBoxControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodosSeriesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SucursalesGroupControl)).EndInit();
            this.SucursalesGroupControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SucursalesCheckedListBoxControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TodosSucursalesCheckEdit.Properties)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
