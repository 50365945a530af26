namespace AuditaNET.Forms.Utilerias
{
    partial class xANU260011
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU260011));
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControl2 = new DevExpress.XtraLayout.LayoutControl();
            this.BuscarSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.ResultGridControl = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.MES = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TIPO = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CFDIDIARIO = new DevExpress.XtraGrid.Columns.GridColumn();
            this.XML = new DevExpress.XtraGrid.Columns.GridColumn();
            this.METADATOS = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CFDIDIARIOVSMETADATOS = new DevExpress.XtraGrid.Columns.GridColumn();
            this.XMLVSDIARIO = new DevExpress.XtraGrid.Columns.GridColumn();
            this.XMLVSMETADATOS = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RESULTADO = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FhaFinDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FhaIniDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.FechaInicioLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.FechaFinlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).BeginInit();
            this.layoutControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ResultGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaFinDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaFinDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaIniDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaIniDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicioLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem1,
            this.barButtonItem2});
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(870, 49);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl2);
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Size = new System.Drawing.Size(870, 449);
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
            // barButtonItem2
            // 
            this.barButtonItem2.Id = 12;
            this.barButtonItem2.Name = "barButtonItem2";
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Exportar Reporte";
            this.barButtonItem1.Id = 10;
            this.barButtonItem1.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("barButtonItem1.ImageOptions.Image")));
            this.barButtonItem1.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("barButtonItem1.ImageOptions.LargeImage")));
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(180, 120);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(180, 120);
            this.Root.TextVisible = false;
            // 
            // layoutControl2
            // 
            this.layoutControl2.Controls.Add(this.BuscarSimpleButton);
            this.layoutControl2.Controls.Add(this.ResultGridControl);
            this.layoutControl2.Controls.Add(this.FhaFinDateEdit);
            this.layoutControl2.Controls.Add(this.FhaIniDateEdit);
            this.layoutControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl2.Location = new System.Drawing.Point(0, 0);
            this.layoutControl2.Name = "layoutControl2";
            this.layoutControl2.Root = this.layoutControlGroup1;
            this.layoutControl2.Size = new System.Drawing.Size(870, 449);
            this.layoutControl2.TabIndex = 1;
            this.layoutControl2.Text = "layoutControl2";
            // 
            // BuscarSimpleButton
            // 
            this.BuscarSimpleButton.Location = new System.Drawing.Point(744, 12);
            this.BuscarSimpleButton.Name = "BuscarSimpleButton";
            this.BuscarSimpleButton.Size = new System.Drawing.Size(114, 22);
            this.BuscarSimpleButton.StyleController = this.layoutControl2;
            this.BuscarSimpleButton.TabIndex = 7;
            this.BuscarSimpleButton.Text = "Buscar";
            this.BuscarSimpleButton.Click += new System.EventHandler(this.BuscarSimpleButton_Click);
            // 
            // ResultGridControl
            // 
            this.ResultGridControl.Location = new System.Drawing.Point(12, 38);
            this.ResultGridControl.MainView = this.gridView1;
            this.ResultGridControl.MenuManager = this.RibbonControl;
            this.ResultGridControl.Name = "ResultGridControl";
            this.ResultGridControl.Size = new System.Drawing.Size(846, 399);
            this.ResultGridControl.TabIndex = 6;
            this.ResultGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.MES,
            this.TIPO,
            this.CFDIDIARIO,
            this.XML,
            this.METADATOS,
            this.CFDIDIARIOVSMETADATOS,
            this.XMLVSDIARIO,
            this.XMLVSMETADATOS,
            this.RESULTADO});
            this.gridView1.GridControl = this.ResultGridControl;
            this.gridView1.Name = "gridView1";
            // 
            // MES
            // 
            this.MES.Caption = "MES";
            this.MES.FieldName = "Mes1";
            this.MES.Name = "MES";
            this.MES.Visible = true;
            this.MES.VisibleIndex = 0;
            // 
            // TIPO
            // 
            this.TIPO.Caption = "TIPO";
            this.TIPO.FieldName = "TIPO";
            this.TIPO.Name = "TIPO";
            this.TIPO.Visible = true;
            this.TIPO.VisibleIndex = 1;
            // 
            // CFDIDIARIO
            // 
            this.CFDIDIARIO.Caption = "CfdiDiario";
            this.CFDIDIARIO.FieldName = "CfdiDiario";
            this.CFDIDIARIO.Name = "CFDIDIARIO";
            this.CFDIDIARIO.Visible = true;
            this.CFDIDIARIO.VisibleIndex = 2;
            // 
            // XML
            // 
            this.XML.Caption = "XML";
            this.XML.FieldName = "XML";
            this.XML.Name = "XML";
            this.XML.Visible = true;
            this.XML.VisibleIndex = 3;
            // 
            // METADATOS
            // 
            this.METADATOS.Caption = "METADATOS";
            this.METADATOS.FieldName = "Metadatos";
            this.METADATOS.Name = "METADATOS";
            this.METADATOS.Visible = true;
            this.METADATOS.VisibleIndex = 4;
            // 
            // CFDIDIARIOVSMETADATOS
            // 
            this.CFDIDIARIOVSMETADATOS.Caption = "CFDIDIARIO VS METADATOS";
            this.CFDIDIARIOVSMETADATOS.FieldName = "DIFERENCIAMETADATOS";
            this.CFDIDIARIOVSMETADATOS.Name = "CFDIDIARIOVSMETADATOS";
            this.CFDIDIARIOVSMETADATOS.Visible = true;
            this.CFDIDIARIOVSMETADATOS.VisibleIndex = 5;
            // 
            // XMLVSDIARIO
            // 
            this.XMLVSDIARIO.Caption = "XML VS DIARIO";
            this.XMLVSDIARIO.FieldName = "DIFERECIAXMLDIARIO";
            this.XMLVSDIARIO.Name = "XMLVSDIARIO";
            this.XMLVSDIARIO.Visible = true;
            this.XMLVSDIARIO.VisibleIndex = 6;
            // 
            // XMLVSMETADATOS
            // 
            this.XMLVSMETADATOS.Caption = "XML VS METADATOS";
            this.XMLVSMETADATOS.FieldName = "DIFERECIAXMLMETADATOS";
            this.XMLVSMETADATOS.Name = "XMLVSMETADATOS";
            this.XMLVSMETADATOS.Visible = true;
            this.XMLVSMETADATOS.VisibleIndex = 7;
            // 
            // RESULTADO
            // 
            this.RESULTADO.Caption = "RESULTADO";
            this.RESULTADO.FieldName = "Result";
            this.RESULTADO.Name = "RESULTADO";
            this.RESULTADO.Visible = true;
            this.RESULTADO.VisibleIndex = 8;
            // 
            // FhaFinDateEdit
            // 
            this.FhaFinDateEdit.EditValue = null;
            this.FhaFinDateEdit.Location = new System.Drawing.Point(447, 12);
            this.FhaFinDateEdit.MenuManager = this.RibbonControl;
            this.FhaFinDateEdit.Name = "FhaFinDateEdit";
            this.FhaFinDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaFinDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaFinDateEdit.Size = new System.Drawing.Size(293, 20);
            this.FhaFinDateEdit.StyleController = this.layoutControl2;
            this.FhaFinDateEdit.TabIndex = 5;
            // 
            // FhaIniDateEdit
            // 
            this.FhaIniDateEdit.EditValue = null;
            this.FhaIniDateEdit.Location = new System.Drawing.Point(76, 12);
            this.FhaIniDateEdit.MenuManager = this.RibbonControl;
            this.FhaIniDateEdit.Name = "FhaIniDateEdit";
            this.FhaIniDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaIniDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FhaIniDateEdit.Size = new System.Drawing.Size(303, 20);
            this.FhaIniDateEdit.StyleController = this.layoutControl2;
            this.FhaIniDateEdit.TabIndex = 4;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.FechaInicioLayoutControlItem,
            this.FechaFinlayoutControlItem,
            this.layoutControlItem3,
            this.layoutControlItem1});
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(870, 449);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // FechaInicioLayoutControlItem
            // 
            this.FechaInicioLayoutControlItem.Control = this.FhaIniDateEdit;
            this.FechaInicioLayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.FechaInicioLayoutControlItem.Name = "FechaInicioLayoutControlItem";
            this.FechaInicioLayoutControlItem.Size = new System.Drawing.Size(371, 26);
            this.FechaInicioLayoutControlItem.Text = "Fecha Inicio:";
            this.FechaInicioLayoutControlItem.TextSize = new System.Drawing.Size(61, 13);
            // 
            // FechaFinlayoutControlItem
            // 
            this.FechaFinlayoutControlItem.Control = this.FhaFinDateEdit;
            this.FechaFinlayoutControlItem.Location = new System.Drawing.Point(371, 0);
            this.FechaFinlayoutControlItem.Name = "FechaFinlayoutControlItem";
            this.FechaFinlayoutControlItem.Size = new System.Drawing.Size(361, 26);
            this.FechaFinlayoutControlItem.Text = "Fecha Fin:";
            this.FechaFinlayoutControlItem.TextSize = new System.Drawing.Size(61, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.ResultGridControl;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 26);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(850, 403);
            this.layoutControlItem3.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem3.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.BuscarSimpleButton;
            this.layoutControlItem1.Location = new System.Drawing.Point(732, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(118, 26);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // xANU260011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(870, 529);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU260011.IconOptions.Icon")));
            this.Name = "xANU260011";
            this.Text = "Reporte de Cuadre Triple Check";
            this.Load += new System.EventHandler(this.xANU260011_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl2)).EndInit();
            this.layoutControl2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ResultGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaFinDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaFinDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaIniDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FhaIniDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaInicioLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FechaFinlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraGrid.GridControl ResultGridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraEditors.DateEdit FhaFinDateEdit;
        private DevExpress.XtraEditors.DateEdit FhaIniDateEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem FechaInicioLayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem FechaFinlayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraEditors.SimpleButton BuscarSimpleButton;
        private DevExpress.XtraGrid.Columns.GridColumn MES;
        private DevExpress.XtraGrid.Columns.GridColumn TIPO;
        private DevExpress.XtraGrid.Columns.GridColumn CFDIDIARIO;
        private DevExpress.XtraGrid.Columns.GridColumn XML;
        private DevExpress.XtraGrid.Columns.GridColumn METADATOS;
        private DevExpress.XtraGrid.Columns.GridColumn CFDIDIARIOVSMETADATOS;
        private DevExpress.XtraGrid.Columns.GridColumn XMLVSDIARIO;
        private DevExpress.XtraGrid.Columns.GridColumn XMLVSMETADATOS;
        private DevExpress.XtraGrid.Columns.GridColumn RESULTADO;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
    }
}
