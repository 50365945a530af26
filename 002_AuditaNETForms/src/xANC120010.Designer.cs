namespace AuditaNET.Forms
{
    partial class xANC120010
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
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC120010));
            this.ReportesribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GridControl1 = new DevExpress.XtraGrid.GridControl();
            this.GridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.GridColumnId = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumnDescripcion = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GridColumnFileName = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepositoryItemButtonEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit();
            this.GridColumnPreview = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepositoryItemComboBox1 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemButtonEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemComboBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ReportesribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(629, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.GridControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(629, 209);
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
            // ReportesribbonPage
            // 
            this.ReportesribbonPage.Name = "ReportesribbonPage";
            this.ReportesribbonPage.Text = "Reportes";
            // 
            // GridControl1
            // 
            this.GridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GridControl1.Location = new System.Drawing.Point(0, 0);
            this.GridControl1.MainView = this.GridView1;
            this.GridControl1.Name = "GridControl1";
            this.GridControl1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.RepositoryItemComboBox1,
            this.RepositoryItemButtonEdit1});
            this.GridControl1.Size = new System.Drawing.Size(629, 209);
            this.GridControl1.TabIndex = 2;
            this.GridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.GridView1});
            // 
            // GridView1
            // 
            this.GridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.GridColumnId,
            this.GridColumnDescripcion,
            this.GridColumnFileName,
            this.GridColumnPreview});
            this.GridView1.GridControl = this.GridControl1;
            this.GridView1.GroupCount = 1;
            this.GridView1.Name = "GridView1";
            this.GridView1.ShowButtonMode = DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum.ShowAlways;
            this.GridView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.GridColumnPreview, DevExpress.Data.ColumnSortOrder.Ascending)});
            // 
            // GridColumnId
            // 
            this.GridColumnId.Caption = "Id";
            this.GridColumnId.FieldName = "Id";
            this.GridColumnId.Name = "GridColumnId";
            this.GridColumnId.OptionsColumn.AllowEdit = false;
            this.GridColumnId.OptionsColumn.ReadOnly = true;
            this.GridColumnId.Visible = true;
            this.GridColumnId.VisibleIndex = 0;
            this.GridColumnId.Width = 49;
            // 
            // GridColumnDescripcion
            // 
            this.GridColumnDescripcion.Caption = "Nombre";
            this.GridColumnDescripcion.FieldName = "Nombre";
            this.GridColumnDescripcion.Name = "GridColumnDescripcion";
            this.GridColumnDescripcion.OptionsColumn.AllowEdit = false;
            this.GridColumnDescripcion.OptionsColumn.ReadOnly = true;
            this.GridColumnDescripcion.Visible = true;
            this.GridColumnDescripcion.VisibleIndex = 1;
            this.GridColumnDescripcion.Width = 191;
            // 
            // GridColumnFileName
            // 
            this.GridColumnFileName.Caption = "Plantilla";
            this.GridColumnFileName.ColumnEdit = this.RepositoryItemButtonEdit1;
            this.GridColumnFileName.FieldName = "PrintFormaName";
            this.GridColumnFileName.Name = "GridColumnFileName";
            this.GridColumnFileName.Visible = true;
            this.GridColumnFileName.VisibleIndex = 2;
            this.GridColumnFileName.Width = 235;
            // 
            // RepositoryItemButtonEdit1
            // 
            this.RepositoryItemButtonEdit1.AutoHeight = false;
            this.RepositoryItemButtonEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.RepositoryItemButtonEdit1.Name = "RepositoryItemButtonEdit1";
            this.RepositoryItemButtonEdit1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
            // 
            // GridColumnPreview
            // 
            this.GridColumnPreview.Caption = "Origen";
            this.GridColumnPreview.FieldName = "Origen";
            this.GridColumnPreview.Name = "GridColumnPreview";
            this.GridColumnPreview.Visible = true;
            this.GridColumnPreview.VisibleIndex = 2;
            this.GridColumnPreview.Width = 99;
            // 
            // RepositoryItemComboBox1
            // 
            this.RepositoryItemComboBox1.AutoHeight = false;
            this.RepositoryItemComboBox1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.RepositoryItemComboBox1.Items.AddRange(new object[] {
            "Rpt"});
            this.RepositoryItemComboBox1.Name = "RepositoryItemComboBox1";
            this.RepositoryItemComboBox1.NullText = "[Seleccione un elemento]";
            this.RepositoryItemComboBox1.NullValuePromptShowForEmptyValue = true;
            this.RepositoryItemComboBox1.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor;
            // 
            // xANC120010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(629, 371);
            this.Name = "xANC120010";
            this.Text = "Asignación de formatos";
            this.Load += new System.EventHandler(this.xANC120010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemButtonEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemComboBox1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        #region Controls
        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ReportesribbonPage;
        internal DevExpress.XtraGrid.GridControl GridControl1;
        internal DevExpress.XtraGrid.Views.Grid.GridView GridView1;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumnId;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumnDescripcion;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumnFileName;
        internal DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit RepositoryItemButtonEdit1;
        internal DevExpress.XtraGrid.Columns.GridColumn GridColumnPreview;
        internal DevExpress.XtraEditors.Repository.RepositoryItemComboBox RepositoryItemComboBox1;
    }
}
