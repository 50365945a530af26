namespace AuditaNET.Forms.Clasificaciones
{
    partial class xANC320010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC320010));
            this.ReportesGridControl = new DevExpress.XtraGrid.GridControl();
            this.ReportesGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.PromptGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReportNameGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReportNameRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.PrincipalRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ReportesRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AddReportBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.EditBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DeleteBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExecuteRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExecuteReportBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PlantilasRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.PlantillasBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem6 = new DevExpress.XtraBars.BarButtonItem();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportesGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportesGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportNameRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.AddReportBarButtonItem,
            this.EditBarButtonItem,
            this.DeleteBarButtonItem,
            this.ExecuteReportBarButtonItem,
            this.PlantillasBarButtonItem,
            this.barButtonItem6});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.PrincipalRibbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(636, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ReportesGridControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(636, 258);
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
            // ReportesGridControl
            // 
            this.ReportesGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ReportesGridControl.Location = new System.Drawing.Point(0, 0);
            this.ReportesGridControl.MainView = this.ReportesGridView;
            this.ReportesGridControl.MenuManager = this.RibbonControl;
            this.ReportesGridControl.Name = "ReportesGridControl";
            this.ReportesGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.ReportNameRepositoryItemLookUpEdit});
            this.ReportesGridControl.Size = new System.Drawing.Size(636, 258);
            this.ReportesGridControl.TabIndex = 1;
            this.ReportesGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ReportesGridView});
            // 
            // ReportesGridView
            // 
            this.ReportesGridView.Appearance.ViewCaption.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ReportesGridView.Appearance.ViewCaption.Options.UseFont = true;
            this.ReportesGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.PromptGridColumn,
            this.ReportNameGridColumn});
            this.ReportesGridView.GridControl = this.ReportesGridControl;
            this.ReportesGridView.Name = "ReportesGridView";
            this.ReportesGridView.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False;
            this.ReportesGridView.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False;
            this.ReportesGridView.OptionsBehavior.Editable = false;
            this.ReportesGridView.OptionsBehavior.ReadOnly = true;
            this.ReportesGridView.OptionsView.ShowFooter = true;
            this.ReportesGridView.OptionsView.ShowViewCaption = true;
            this.ReportesGridView.ViewCaption = "Reportes del Grupo: ";
            // 
            // PromptGridColumn
            // 
            this.PromptGridColumn.Caption = "Nombre";
            this.PromptGridColumn.FieldName = "Prompt";
            this.PromptGridColumn.Name = "PromptGridColumn";
            this.PromptGridColumn.Visible = true;
            this.PromptGridColumn.VisibleIndex = 0;
            // 
            // ReportNameGridColumn
            // 
            this.ReportNameGridColumn.Caption = "Reporte";
            this.ReportNameGridColumn.ColumnEdit = this.ReportNameRepositoryItemLookUpEdit;
            this.ReportNameGridColumn.FieldName = "OptionTypeId";
            this.ReportNameGridColumn.Name = "ReportNameGridColumn";
            this.ReportNameGridColumn.Visible = true;
            this.ReportNameGridColumn.VisibleIndex = 1;
            // 
            // ReportNameRepositoryItemLookUpEdit
            // 
            this.ReportNameRepositoryItemLookUpEdit.AutoHeight = false;
            this.ReportNameRepositoryItemLookUpEdit.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ReportNameRepositoryItemLookUpEdit.Name = "ReportNameRepositoryItemLookUpEdit";
            // 
            // PrincipalRibbonPage
            // 
            this.PrincipalRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ReportesRibbonPageGroup,
            this.ExecuteRibbonPageGroup,
            this.PlantilasRibbonPageGroup});
            this.PrincipalRibbonPage.Name = "PrincipalRibbonPage";
            this.PrincipalRibbonPage.Text = "Principal";
            // 
            // ReportesRibbonPageGroup
            // 
            this.ReportesRibbonPageGroup.ItemLinks.Add(this.AddReportBarButtonItem);
            this.ReportesRibbonPageGroup.ItemLinks.Add(this.EditBarButtonItem);
            this.ReportesRibbonPageGroup.ItemLinks.Add(this.DeleteBarButtonItem);
            this.ReportesRibbonPageGroup.Name = "ReportesRibbonPageGroup";
            this.ReportesRibbonPageGroup.Text = "ABC";
            // 
            // AddReportBarButtonItem
            // 
            this.AddReportBarButtonItem.Caption = "Agregar";
            this.AddReportBarButtonItem.Id = 9;
            this.AddReportBarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.AddReportBarButtonItem.Name = "AddReportBarButtonItem";
            this.AddReportBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AddReportBarButtonItem_ItemClick);
            // 
            // EditBarButtonItem
            // 
            this.EditBarButtonItem.Caption = "Editar";
            this.EditBarButtonItem.Id = 10;
            this.EditBarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.EditBarButtonItem.Name = "EditBarButtonItem";
            this.EditBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.EditBarButtonItem_ItemClick);
            // 
            // DeleteBarButtonItem
            // 
            this.DeleteBarButtonItem.Caption = "Borrar";
            this.DeleteBarButtonItem.Id = 11;
            this.DeleteBarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.DeleteBarButtonItem.Name = "DeleteBarButtonItem";
            this.DeleteBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DeleteBarButtonItem_ItemClick);
            // 
            // ExecuteRibbonPageGroup
            // 
            this.ExecuteRibbonPageGroup.ItemLinks.Add(this.ExecuteReportBarButtonItem);
            this.ExecuteRibbonPageGroup.Name = "ExecuteRibbonPageGroup";
            this.ExecuteRibbonPageGroup.Text = "Ejecutar";
            // 
            // ExecuteReportBarButtonItem
            // 
            this.ExecuteReportBarButtonItem.Caption = "Ejecutar";
            this.ExecuteReportBarButtonItem.Id = 12;
            this.ExecuteReportBarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.ExecuteReportBarButtonItem.Name = "ExecuteReportBarButtonItem";
            this.ExecuteReportBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExecuteReportBarButtonItem_ItemClick);
            // 
            // PlantilasRibbonPageGroup
            // 
            this.PlantilasRibbonPageGroup.ItemLinks.Add(this.PlantillasBarButtonItem);
            this.PlantilasRibbonPageGroup.Name = "PlantilasRibbonPageGroup";
            this.PlantilasRibbonPageGroup.Text = "Plantillas";
            // 
            // PlantillasBarButtonItem
            // 
            this.PlantillasBarButtonItem.Caption = "Instalar Plantillas polizas";
            this.PlantillasBarButtonItem.Id = 13;
            this.PlantillasBarButtonItem.ImageOptions.LargeImageIndex = 4;
            this.PlantillasBarButtonItem.Name = "PlantillasBarButtonItem";
            this.PlantillasBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PlantillasBarButtonItem_ItemClick);
            // 
            // barButtonItem6
            // 
            this.barButtonItem6.Caption = "barButtonItem6";
            this.barButtonItem6.Id = 14;
            this.barButtonItem6.Name = "barButtonItem6";
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Report Add.png");
            this.LargeImageCollection.Images.SetKeyName(1, "Report Delete.png");
            this.LargeImageCollection.Images.SetKeyName(2, "Report Edit 2.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Report.png");
            this.LargeImageCollection.Images.SetKeyName(4, "1422485593_x-office-spreadsheet-template.png");
            // 
            // xANC320010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(636, 419);
            this.Name = "xANC320010";
            this.Text = "Configuración de Reportes de las Agrupaciones SAT";
            this.Load += new System.EventHandler(this.xANC320010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportesGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportesGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportNameRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        private DevExpress.XtraBars.BarButtonItem AddReportBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem EditBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DeleteBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExecuteReportBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PlantillasBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem6;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraBars.Ribbon.RibbonPage PrincipalRibbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ReportesRibbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ExecuteRibbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup PlantilasRibbonPageGroup;
        internal DevExpress.XtraGrid.GridControl ReportesGridControl;
        internal DevExpress.XtraGrid.Views.Grid.GridView ReportesGridView;
        internal DevExpress.XtraGrid.Columns.GridColumn PromptGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn ReportNameGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit ReportNameRepositoryItemLookUpEdit;
    }
}
