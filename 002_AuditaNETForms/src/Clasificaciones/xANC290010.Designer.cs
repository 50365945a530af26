namespace AuditaNET.Forms.Clasificaciones
{
    partial class xANC290010
    {
        private System.ComponentModel.IContainer components;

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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC290010));
            this.RibbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.RibbonPageGroup3 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExpandBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CollapseBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.RibbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AddBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EditBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DeleteBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.RibbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.PrintFormatBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ProcessBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.LaregImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.ribbonPage2 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup4 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExpandirbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ContraerbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup5 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AgregarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EditarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EliminarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup6 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AsignarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ReportesbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.TreeList1 = new DevExpress.XtraTreeList.TreeList();
            this.TreeListColumn1 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.TreeListColumn2 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            this.TreeListColumn3 = new DevExpress.XtraTreeList.Columns.TreeListColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LaregImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TreeList1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.AgregarbarButtonItem,
            this.AsignarbarButtonItem,
            this.ContraerbarButtonItem,
            this.EditarbarButtonItem,
            this.EliminarbarButtonItem,
            this.ExpandirbarButtonItem,
            this.ReportesbarButtonItem});
            this.RibbonControl.LargeImages = this.LaregImageCollection;
            this.RibbonControl.MaxItemId = 17;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage2});
            this.RibbonControl.Size = new System.Drawing.Size(778, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.TreeList1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(778, 421);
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
            // RibbonPage1
            // 
            this.RibbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.RibbonPageGroup3,
            this.RibbonPageGroup1,
            this.RibbonPageGroup2});
            this.RibbonPage1.Name = "RibbonPage1";
            this.RibbonPage1.Text = "Clasificaciones";
            // 
            // RibbonPageGroup3
            // 
            this.RibbonPageGroup3.ItemLinks.Add(this.ExpandBarButtonItem);
            this.RibbonPageGroup3.ItemLinks.Add(this.CollapseBarButtonItem);
            this.RibbonPageGroup3.Name = "RibbonPageGroup3";
            this.RibbonPageGroup3.Text = "Lista";
            // 
            // ExpandBarButtonItem
            // 
            this.ExpandBarButtonItem.Caption = "Expandir";
            this.ExpandBarButtonItem.Id = 14;
            this.ExpandBarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.ExpandBarButtonItem.Name = "ExpandBarButtonItem";
            // 
            // CollapseBarButtonItem
            // 
            this.CollapseBarButtonItem.Caption = "Contraer";
            this.CollapseBarButtonItem.Id = 15;
            this.CollapseBarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.CollapseBarButtonItem.Name = "CollapseBarButtonItem";
            // 
            // RibbonPageGroup1
            // 
            this.RibbonPageGroup1.ItemLinks.Add(this.AddBarButtonItem);
            this.RibbonPageGroup1.ItemLinks.Add(this.EditBarButtonItem);
            this.RibbonPageGroup1.ItemLinks.Add(this.DeleteBarButtonItem);
            this.RibbonPageGroup1.Name = "RibbonPageGroup1";
            this.RibbonPageGroup1.Text = "General";
            // 
            // AddBarButtonItem
            // 
            this.AddBarButtonItem.Caption = "Agregar";
            this.AddBarButtonItem.Id = 9;
            this.AddBarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.AddBarButtonItem.Name = "AddBarButtonItem";
            // 
            // EditBarButtonItem
            // 
            this.EditBarButtonItem.Caption = "Editar";
            this.EditBarButtonItem.Id = 10;
            this.EditBarButtonItem.ImageOptions.LargeImageIndex = 4;
            this.EditBarButtonItem.Name = "EditBarButtonItem";
            // 
            // DeleteBarButtonItem
            // 
            this.DeleteBarButtonItem.Caption = "Eliminar";
            this.DeleteBarButtonItem.Id = 11;
            this.DeleteBarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.DeleteBarButtonItem.Name = "DeleteBarButtonItem";
            // 
            // RibbonPageGroup2
            // 
            this.RibbonPageGroup2.ItemLinks.Add(this.PrintFormatBarButtonItem);
            this.RibbonPageGroup2.ItemLinks.Add(this.ProcessBarButtonItem);
            this.RibbonPageGroup2.Name = "RibbonPageGroup2";
            this.RibbonPageGroup2.Text = "Herramientas";
            // 
            // PrintFormatBarButtonItem
            // 
            this.PrintFormatBarButtonItem.Caption = "Asignar Formato";
            this.PrintFormatBarButtonItem.Id = 12;
            this.PrintFormatBarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.PrintFormatBarButtonItem.Name = "PrintFormatBarButtonItem";
            // 
            // ProcessBarButtonItem
            // 
            this.ProcessBarButtonItem.Caption = "Reportes";
            this.ProcessBarButtonItem.Id = 13;
            this.ProcessBarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ProcessBarButtonItem.Name = "ProcessBarButtonItem";
            // 
            // LaregImageCollection
            // 
            this.LaregImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LaregImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LaregImageCollection.ImageStream")));
            this.LaregImageCollection.Images.SetKeyName(0, "arrow-29261_640.png");
            this.LaregImageCollection.Images.SetKeyName(1, "button-29139_640.png");
            this.LaregImageCollection.Images.SetKeyName(2, "1416197557_678092-sign-add-128.png");
            this.LaregImageCollection.Images.SetKeyName(3, "1416197566_678069-sign-error-128.png");
            this.LaregImageCollection.Images.SetKeyName(4, "1416197594_pencil-128.png");
            this.LaregImageCollection.Images.SetKeyName(5, "1416197805_document-print-preview-128.png");
            this.LaregImageCollection.Images.SetKeyName(6, "1416197844_application-x-desktop.png");
            // 
            // ribbonPage2
            // 
            this.ribbonPage2.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup4,
            this.ribbonPageGroup5,
            this.ribbonPageGroup6});
            this.ribbonPage2.Name = "ribbonPage2";
            this.ribbonPage2.Text = "Clasificaciones";
            // 
            // ribbonPageGroup4
            // 
            this.ribbonPageGroup4.ItemLinks.Add(this.ExpandirbarButtonItem);
            this.ribbonPageGroup4.ItemLinks.Add(this.ContraerbarButtonItem);
            this.ribbonPageGroup4.Name = "ribbonPageGroup4";
            this.ribbonPageGroup4.Text = "Lista";
            // 
            // ExpandirbarButtonItem
            // 
            this.ExpandirbarButtonItem.Caption = "Expandir";
            this.ExpandirbarButtonItem.Id = 15;
            this.ExpandirbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.ExpandirbarButtonItem.Name = "ExpandirbarButtonItem";
            this.ExpandirbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExpandirbarButtonItem_ItemClick);
            // 
            // ContraerbarButtonItem
            // 
            this.ContraerbarButtonItem.Caption = "Contraer";
            this.ContraerbarButtonItem.Id = 12;
            this.ContraerbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.ContraerbarButtonItem.Name = "ContraerbarButtonItem";
            this.ContraerbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ContraerbarButtonItem_ItemClick);
            // 
            // ribbonPageGroup5
            // 
            this.ribbonPageGroup5.ItemLinks.Add(this.AgregarbarButtonItem);
            this.ribbonPageGroup5.ItemLinks.Add(this.EditarbarButtonItem);
            this.ribbonPageGroup5.ItemLinks.Add(this.EliminarbarButtonItem);
            this.ribbonPageGroup5.Name = "ribbonPageGroup5";
            this.ribbonPageGroup5.Text = "General";
            // 
            // AgregarbarButtonItem
            // 
            this.AgregarbarButtonItem.Caption = "Agregar";
            this.AgregarbarButtonItem.Id = 10;
            this.AgregarbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.AgregarbarButtonItem.Name = "AgregarbarButtonItem";
            this.AgregarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AgregarbarButtonItem_ItemClick);
            // 
            // EditarbarButtonItem
            // 
            this.EditarbarButtonItem.Caption = "Editar";
            this.EditarbarButtonItem.Id = 13;
            this.EditarbarButtonItem.ImageOptions.LargeImageIndex = 4;
            this.EditarbarButtonItem.Name = "EditarbarButtonItem";
            this.EditarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EditarbarButtonItem_ItemClick);
            // 
            // EliminarbarButtonItem
            // 
            this.EliminarbarButtonItem.Caption = "Eliminar";
            this.EliminarbarButtonItem.Id = 14;
            this.EliminarbarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.EliminarbarButtonItem.Name = "EliminarbarButtonItem";
            this.EliminarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EliminarbarButtonItem_ItemClick);
            // 
            // ribbonPageGroup6
            // 
            this.ribbonPageGroup6.ItemLinks.Add(this.AsignarbarButtonItem);
            this.ribbonPageGroup6.ItemLinks.Add(this.ReportesbarButtonItem);
            this.ribbonPageGroup6.Name = "ribbonPageGroup6";
            this.ribbonPageGroup6.Text = "Herramientas";
            // 
            // AsignarbarButtonItem
            // 
            this.AsignarbarButtonItem.Caption = "Asignar Formato";
            this.AsignarbarButtonItem.Id = 11;
            this.AsignarbarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.AsignarbarButtonItem.Name = "AsignarbarButtonItem";
            this.AsignarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AsignarbarButtonItem_ItemClick);
            // 
            // ReportesbarButtonItem
            // 
            this.ReportesbarButtonItem.Caption = "Reportes";
            this.ReportesbarButtonItem.Id = 16;
            this.ReportesbarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ReportesbarButtonItem.Name = "ReportesbarButtonItem";
            this.ReportesbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ReportesbarButtonItem_ItemClick);
            // 
            // TreeList1
            // 
            this.TreeList1.Columns.AddRange(new DevExpress.XtraTreeList.Columns.TreeListColumn[] {
            this.TreeListColumn1,
            this.TreeListColumn2,
            this.TreeListColumn3});
            this.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TreeList1.KeyFieldName = "Id";
            this.TreeList1.Location = new System.Drawing.Point(0, 0);
            this.TreeList1.Name = "TreeList1";
            this.TreeList1.ParentFieldName = "ParentId";
            this.TreeList1.PreviewFieldName = "Nombre";
            this.TreeList1.Size = new System.Drawing.Size(778, 421);
            this.TreeList1.TabIndex = 2;
            this.TreeList1.FocusedNodeChanged += new DevExpress.XtraTreeList.FocusedNodeChangedEventHandler(this.TreeList1_FocusedNodeChanged);
            // 
            // TreeListColumn1
            // 
            this.TreeListColumn1.AllNodesSummary = true;
            this.TreeListColumn1.Caption = "Clasificaciones";
            this.TreeListColumn1.FieldName = "Nombre";
            this.TreeListColumn1.Name = "TreeListColumn1";
            this.TreeListColumn1.OptionsColumn.AllowEdit = false;
            this.TreeListColumn1.OptionsColumn.ReadOnly = true;
            this.TreeListColumn1.Visible = true;
            this.TreeListColumn1.VisibleIndex = 0;
            this.TreeListColumn1.Width = 195;
            // 
            // TreeListColumn2
            // 
            this.TreeListColumn2.Caption = "Descripcion";
            this.TreeListColumn2.FieldName = "Descripcion";
            this.TreeListColumn2.Name = "TreeListColumn2";
            this.TreeListColumn2.Visible = true;
            this.TreeListColumn2.VisibleIndex = 1;
            this.TreeListColumn2.Width = 194;
            // 
            // TreeListColumn3
            // 
            this.TreeListColumn3.Caption = "Formato de impresión";
            this.TreeListColumn3.FieldName = "PrintFormaName";
            this.TreeListColumn3.Name = "TreeListColumn3";
            this.TreeListColumn3.Visible = true;
            this.TreeListColumn3.VisibleIndex = 2;
            // 
            // xANC290010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(778, 582);
            this.Name = "xANC290010";
            this.Text = "Configuración de clasificaciones SAT";
            this.Load += new System.EventHandler(this.xANC290010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LaregImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TreeList1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        internal DevExpress.XtraBars.Ribbon.RibbonPage RibbonPage1;
        internal DevExpress.XtraBars.Ribbon.RibbonPageGroup RibbonPageGroup3;
        internal DevExpress.XtraBars.BarButtonItem ExpandBarButtonItem;
        internal DevExpress.XtraBars.BarButtonItem CollapseBarButtonItem;
        internal DevExpress.XtraBars.Ribbon.RibbonPageGroup RibbonPageGroup1;
        internal DevExpress.XtraBars.BarButtonItem AddBarButtonItem;
        internal DevExpress.XtraBars.BarButtonItem EditBarButtonItem;
        internal DevExpress.XtraBars.BarButtonItem DeleteBarButtonItem;
        internal DevExpress.XtraBars.Ribbon.RibbonPageGroup RibbonPageGroup2;
        internal DevExpress.XtraBars.BarButtonItem PrintFormatBarButtonItem;
        internal DevExpress.XtraBars.BarButtonItem ProcessBarButtonItem;
        internal DevExpress.Utils.ImageCollection LaregImageCollection;
        private DevExpress.XtraBars.BarButtonItem AgregarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem AsignarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ContraerbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EditarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EliminarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExpandirbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ReportesbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup4;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup5;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup6;
        internal DevExpress.XtraTreeList.TreeList TreeList1;
        internal DevExpress.XtraTreeList.Columns.TreeListColumn TreeListColumn1;
        internal DevExpress.XtraTreeList.Columns.TreeListColumn TreeListColumn2;
        internal DevExpress.XtraTreeList.Columns.TreeListColumn TreeListColumn3;
    }
}
