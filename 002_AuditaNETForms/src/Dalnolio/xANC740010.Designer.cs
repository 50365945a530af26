namespace AuditaNET.Forms.Dalnolio
{
    partial class xANC740010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC740010));
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SaveButton = new DevExpress.XtraBars.BarButtonItem();
            this.cachedVentas_Producto_80_20_011 = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.CachedVentas_Producto_80_20_01();
            this.SearchButton = new DevExpress.XtraEditors.SimpleButton();
            this.LicenciaTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.ProyectosGridControl = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ProyectosGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ProjectId = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NombreProyecto = new DevExpress.XtraGrid.Columns.GridColumn();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.panelControl3 = new DevExpress.XtraEditors.PanelControl();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.LicenciaTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).BeginInit();
            this.panelControl3.SuspendLayout();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SaveButton});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(492, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(492, 427);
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
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.panelControl3);
            this.panelControl1.Controls.Add(this.panelControl2);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(492, 427);
            this.panelControl1.TabIndex = 0;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Proyectos";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.SaveButton);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // SaveButton
            // 
            this.SaveButton.Caption = "Guardar";
            this.SaveButton.Id = 9;
            this.SaveButton.ImageOptions.Image = global::AuditaNET.Properties.Resources.Save_icon;
            this.SaveButton.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Save_icon;
            this.SaveButton.Name = "SaveButton";
            this.SaveButton.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SaveButton_ItemClick);
            // 
            // SearchButton
            // 
            this.SearchButton.Location = new System.Drawing.Point(310, 23);
            this.SearchButton.Name = "SearchButton";
            this.SearchButton.Size = new System.Drawing.Size(75, 23);
            this.SearchButton.TabIndex = 2;
            this.SearchButton.Text = "Buscar";
            this.SearchButton.Click += new System.EventHandler(this.SearchButton_Click);
            // 
            // LicenciaTextEdit
            // 
            this.LicenciaTextEdit.Location = new System.Drawing.Point(127, 25);
            this.LicenciaTextEdit.MenuManager = this.RibbonControl;
            this.LicenciaTextEdit.Name = "LicenciaTextEdit";
            this.LicenciaTextEdit.Properties.Mask.EditMask = "[0-9A-Z]{4}-[0-9A-Z]{4}-[0-9A-Z]{4}-[0-9A-Z]{4}";
            this.LicenciaTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.LicenciaTextEdit.Size = new System.Drawing.Size(177, 20);
            this.LicenciaTextEdit.TabIndex = 1;
            // 
            // labelControl1
            // 
            this.labelControl1.Appearance.Font = new System.Drawing.Font("Tahoma", 10F, System.Drawing.FontStyle.Bold);
            this.labelControl1.Appearance.ForeColor = System.Drawing.Color.Red;
            this.labelControl1.Appearance.Options.UseFont = true;
            this.labelControl1.Appearance.Options.UseForeColor = true;
            this.labelControl1.Location = new System.Drawing.Point(65, 26);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(56, 16);
            this.labelControl1.TabIndex = 0;
            this.labelControl1.Text = "Licencia:";
            // 
            // ProyectosGridControl
            // 
            this.ProyectosGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ProyectosGridControl.Location = new System.Drawing.Point(2, 2);
            this.ProyectosGridControl.MainView = this.ProyectosGridView;
            this.ProyectosGridControl.MenuManager = this.RibbonControl;
            this.ProyectosGridControl.Name = "ProyectosGridControl";
            this.ProyectosGridControl.Size = new System.Drawing.Size(484, 338);
            this.ProyectosGridControl.TabIndex = 3;
            this.ProyectosGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ProyectosGridView,
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.GridControl = this.ProyectosGridControl;
            this.gridView1.Name = "gridView1";
            // 
            // ProyectosGridView
            // 
            this.ProyectosGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.ProjectId,
            this.NombreProyecto});
            this.ProyectosGridView.GridControl = this.ProyectosGridControl;
            this.ProyectosGridView.Name = "ProyectosGridView";
            this.ProyectosGridView.OptionsSelection.MultiSelect = true;
            this.ProyectosGridView.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect;
            // 
            // ProjectId
            // 
            this.ProjectId.Caption = "Id Proyecto";
            this.ProjectId.FieldName = "ProjectId";
            this.ProjectId.Name = "ProjectId";
            this.ProjectId.Visible = true;
            this.ProjectId.VisibleIndex = 1;
            this.ProjectId.Width = 69;
            // 
            // NombreProyecto
            // 
            this.NombreProyecto.Caption = "Nombre Del Proyecto";
            this.NombreProyecto.FieldName = "NombreProyecto";
            this.NombreProyecto.Name = "NombreProyecto";
            this.NombreProyecto.Visible = true;
            this.NombreProyecto.VisibleIndex = 2;
            this.NombreProyecto.Width = 232;
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.labelControl1);
            this.panelControl2.Controls.Add(this.LicenciaTextEdit);
            this.panelControl2.Controls.Add(this.SearchButton);
            this.panelControl2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl2.Location = new System.Drawing.Point(2, 2);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(488, 74);
            this.panelControl2.TabIndex = 4;
            // 
            // panelControl3
            // 
            this.panelControl3.Controls.Add(this.ProyectosGridControl);
            this.panelControl3.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panelControl3.Location = new System.Drawing.Point(2, 83);
            this.panelControl3.Name = "panelControl3";
            this.panelControl3.Size = new System.Drawing.Size(488, 342);
            this.panelControl3.TabIndex = 5;
            // 
            // xANC740010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(492, 588);
            this.Name = "xANC740010";
            this.Text = "xANC740010";
            this.Load += new System.EventHandler(this.xANC740010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.LicenciaTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProyectosGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            this.panelControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl3)).EndInit();
            this.panelControl3.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraBars.BarButtonItem SaveButton;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.CachedVentas_Producto_80_20_01 cachedVentas_Producto_80_20_011;
        private DevExpress.XtraEditors.PanelControl panelControl3;
        private DevExpress.XtraGrid.GridControl ProyectosGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView ProyectosGridView;
        private DevExpress.XtraGrid.Columns.GridColumn ProjectId;
        private DevExpress.XtraGrid.Columns.GridColumn NombreProyecto;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.TextEdit LicenciaTextEdit;
        private DevExpress.XtraEditors.SimpleButton SearchButton;
    }
}
