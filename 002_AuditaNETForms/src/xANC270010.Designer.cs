using DevExpress.XtraEditors.Repository;

namespace AuditaNET.Forms
{
    public class xANC270010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        // Required designer variable.
        private System.ComponentModel.IContainer components;
        public DevExpress.XtraBars.BarButtonItem AceptarXMLBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VPreviaBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem BuscarBarButtonItem1;
        private DevExpress.XtraBars.BarButtonItem ExportToExelBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportToPDFBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        internal DevExpress.XtraGrid.GridControl ParamGridControl;
        internal DevExpress.XtraGrid.Views.Grid.GridView ParametrosGridView;
        internal DevExpress.XtraGrid.Columns.GridColumn GC_Parametro;
        internal DevExpress.XtraGrid.Columns.GridColumn GC_Descripcion;
        internal RepositoryItemCheckEdit RepositoryItemCheckEdit1;
        internal DevExpress.XtraEditors.PanelControl PanelControl1;
        internal DevExpress.Utils.ImageCollection LargeImage;
        public xANC270010()
        {
            InitializeComponent();
        }
        public void setDataSource(System.Data.DataTable dt)
        {
            ParamGridControl.DataSource = dt;
        }

        private void xANC270010_Load(object sender, System.EventArgs e)
        {
            FormNameBarStaticItem.Caption = Name;
        }

        private void AceptarXMLBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            Close();
        }

        private void VPreviaBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ParamGridControl.ShowPrintPreview();
        }

        private void BuscarBarButtonItem1_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (ParametrosGridView.IsFindPanelVisible)
                ParametrosGridView.OptionsFind.AlwaysVisible = false;
            else
                ParametrosGridView.OptionsFind.AlwaysVisible = true;
        }

        private void ExportToExelBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (System.Windows.Forms.SaveFileDialog _sfd = new System.Windows.Forms.SaveFileDialog())
            {
                _sfd.Filter = "Exel (2010) (.xlsx)|*.xlsx";
                if (_sfd.ShowDialog() != System.Windows.Forms.DialogResult.Cancel)
                {
                    ExportToExceltoPdf(_sfd.FileName, ParametrosGridView, ParamGridControl, true);
                }
            }
        }

        private void ExportToPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            using (System.Windows.Forms.SaveFileDialog _sfd = new System.Windows.Forms.SaveFileDialog())
            {
                _sfd.Filter = "PDF (.pdf)|*.pdf";
                if (_sfd.ShowDialog() != System.Windows.Forms.DialogResult.Cancel)
                {
                    ExportToExceltoPdf(_sfd.FileName, ParametrosGridView, ParamGridControl, true);
                }
            }
        }
        private void ExportToExceltoPdf(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, DevExpress.XtraGrid.GridControl GridC, bool AutoSize)
        {
            string extension = new System.IO.FileInfo(FileName).Extension.ToLowerInvariant();

            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;

            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            DataView.BestFitColumns();

            var xlsxExportOptions = new DevExpress.XtraPrinting.XlsxExportOptions(DevExpress.XtraPrinting.TextExportMode.Text);
            xlsxExportOptions.ExportMode = DevExpress.XtraPrinting.XlsxExportMode.SingleFile;



            try
            {
            switch (extension)
            {
                case ".xls":
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":
                    GridC.ExportToXlsx(FileName, xlsxExportOptions);
                    break;
                case ".pdf":
                    GridC.ExportToPdf(FileName);
                    break;
                default:
                    break;
            }
            }
            catch (System.IO.IOException)
            {
                System.Windows.Forms.MessageBox.Show("El archivo no se pudo guardar." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName,
                    "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                return;
            }





            if (System.IO.File.Exists(FileName))
            {
                try
                {
                    System.Diagnostics.Process.Start(FileName);
                }
                catch (System.Exception)
                {
                    System.Windows.Forms.MessageBox.Show("El archivo no se pudo abrir." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName,
                        "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                }
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("El archivo no se pudo guardar." + System.Environment.NewLine + System.Environment.NewLine + "Path: " + FileName,
                    "Error!", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
                return;
            }

            System.Windows.Forms.MessageBox.Show("Exportación Terminada", "Exportación",
                System.Windows.Forms.MessageBoxButtons.OK);
        }
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC270010));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AceptarXMLBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VPreviaBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.BuscarBarButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ExportToExelBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportToPDFBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PanelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.ParamGridControl = new DevExpress.XtraGrid.GridControl();
            this.ParametrosGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.GC_Parametro = new DevExpress.XtraGrid.Columns.GridColumn();
            this.GC_Descripcion = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepositoryItemCheckEdit1 = new RepositoryItemCheckEdit();
            this.LargeImage = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PanelControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParametrosGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.AceptarXMLBarButtonItem,
            this.VPreviaBarButtonItem,
            this.BuscarBarButtonItem1,
            this.ExportToExelBarButtonItem,
            this.ExportToPDFBarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImage;
            this.RibbonControl.MaxItemId = 17;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(457, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ParamGridControl);
            this.ClientPanel.Controls.Add(this.PanelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(457, 417);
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
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1,
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Parametros";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.AceptarXMLBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.VPreviaBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // AceptarXMLBarButtonItem
            // 
            this.AceptarXMLBarButtonItem.Caption = "Aceptar";
            this.AceptarXMLBarButtonItem.Id = 11;
            this.AceptarXMLBarButtonItem.LargeImageIndex = 4;
            this.AceptarXMLBarButtonItem.Name = "AceptarXMLBarButtonItem";
            this.AceptarXMLBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AceptarXMLBarButtonItem_ItemClick);
            // 
            // VPreviaBarButtonItem
            // 
            this.VPreviaBarButtonItem.Caption = "Vista Previa";
            this.VPreviaBarButtonItem.Id = 12;
            this.VPreviaBarButtonItem.LargeImageIndex = 0;
            this.VPreviaBarButtonItem.Name = "VPreviaBarButtonItem";
            this.VPreviaBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VPreviaBarButtonItem_ItemClick);
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.BuscarBarButtonItem1);
            this.ribbonPageGroup2.ItemLinks.Add(this.ExportToExelBarButtonItem);
            this.ribbonPageGroup2.ItemLinks.Add(this.ExportToPDFBarButtonItem);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Herramientas";
            // 
            // BuscarBarButtonItem1
            // 
            this.BuscarBarButtonItem1.Caption = "Buscar";
            this.BuscarBarButtonItem1.Id = 13;
            this.BuscarBarButtonItem1.LargeImageIndex = 23;
            this.BuscarBarButtonItem1.Name = "BuscarBarButtonItem1";
            this.BuscarBarButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.BuscarBarButtonItem1_ItemClick);
            // 
            // ExportToExelBarButtonItem
            // 
            this.ExportToExelBarButtonItem.Caption = "Exportar a Exel";
            this.ExportToExelBarButtonItem.Id = 14;
            this.ExportToExelBarButtonItem.LargeImageIndex = 17;
            this.ExportToExelBarButtonItem.Name = "ExportToExelBarButtonItem";
            this.ExportToExelBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportToExelBarButtonItem_ItemClick);
            // 
            // ExportToPDFBarButtonItem
            // 
            this.ExportToPDFBarButtonItem.Caption = "Exportar PDF";
            this.ExportToPDFBarButtonItem.Id = 15;
            this.ExportToPDFBarButtonItem.LargeImageIndex = 22;
            this.ExportToPDFBarButtonItem.Name = "ExportToPDFBarButtonItem";
            this.ExportToPDFBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportToPDFBarButtonItem_ItemClick);
            // 
            // PanelControl1
            // 
            this.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.PanelControl1.Location = new System.Drawing.Point(0, 0);
            this.PanelControl1.Name = "PanelControl1";
            this.PanelControl1.Size = new System.Drawing.Size(457, 28);
            this.PanelControl1.TabIndex = 1;
            // 
            // ParamGridControl
            // 
            this.ParamGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ParamGridControl.Location = new System.Drawing.Point(0, 28);
            this.ParamGridControl.MainView = this.ParametrosGridView;
            this.ParamGridControl.Name = "ParamGridControl";
            this.ParamGridControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.RepositoryItemCheckEdit1});
            this.ParamGridControl.Size = new System.Drawing.Size(457, 389);
            this.ParamGridControl.TabIndex = 2;
            this.ParamGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ParametrosGridView});
            // 
            // ParametrosGridView
            // 
            this.ParametrosGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.GC_Parametro,
            this.GC_Descripcion});
            this.ParametrosGridView.GridControl = this.ParamGridControl;
            this.ParametrosGridView.Name = "ParametrosGridView";
            this.ParametrosGridView.OptionsBehavior.Editable = false;
            this.ParametrosGridView.OptionsBehavior.ReadOnly = true;
            this.ParametrosGridView.OptionsPrint.AutoWidth = false;
            this.ParametrosGridView.OptionsView.ShowFooter = true;
            this.ParametrosGridView.OptionsView.ShowViewCaption = true;
            this.ParametrosGridView.ViewCaption = " ";
            // 
            // GC_Parametro
            // 
            this.GC_Parametro.Caption = "Parámetro";
            this.GC_Parametro.FieldName = "Parameter";
            this.GC_Parametro.Name = "GC_Parametro";
            this.GC_Parametro.Visible = true;
            this.GC_Parametro.VisibleIndex = 0;
            // 
            // GC_Descripcion
            // 
            this.GC_Descripcion.Caption = "Descripción";
            this.GC_Descripcion.FieldName = "Description";
            this.GC_Descripcion.Name = "GC_Descripcion";
            this.GC_Descripcion.Visible = true;
            this.GC_Descripcion.VisibleIndex = 1;
            // 
            // RepositoryItemCheckEdit1
            // 
            this.RepositoryItemCheckEdit1.AutoHeight = false;
            this.RepositoryItemCheckEdit1.Name = "RepositoryItemCheckEdit1";
            // 
            // LargeImage
            // 
            this.LargeImage.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImage.ImageStream")));
            this.LargeImage.Images.SetKeyName(0, "Documents Search_32x32.png");
            this.LargeImage.Images.SetKeyName(1, "Documents Delete_32x32.png");
            this.LargeImage.Images.SetKeyName(2, "Mail Send Recieve 2_32x32.png");
            this.LargeImage.Images.SetKeyName(3, "SpreadSheet Progress_32x32.png");
            this.LargeImage.Images.SetKeyName(4, "Symbol Check_32x32.png");
            this.LargeImage.Images.SetKeyName(5, "Symbol Up 2.png");
            this.LargeImage.Images.SetKeyName(6, "XML Data 1_32x32.png");
            this.LargeImage.Images.SetKeyName(7, "Copy.png");
            this.LargeImage.Images.SetKeyName(8, "Table Row Add Before.png");
            this.LargeImage.Images.SetKeyName(9, "iconoxml.jpg");
            this.LargeImage.Images.SetKeyName(10, "exit_32_hot.png");
            this.LargeImage.Images.SetKeyName(11, "Help.png");
            this.LargeImage.Images.SetKeyName(12, "Printing-and-Publishing.png");
            this.LargeImage.Images.SetKeyName(13, "Filter.png");
            this.LargeImage.Images.SetKeyName(14, "Printer 2.png");
            this.LargeImage.Images.SetKeyName(15, "1373486328_Microsoft Office 2007 Word.png");
            this.LargeImage.Images.SetKeyName(16, "Calender New.png");
            this.LargeImage.Images.SetKeyName(17, "Excel.png");
            this.LargeImage.Images.SetKeyName(18, "Printer.png");
            this.LargeImage.Images.SetKeyName(19, "Search.png");
            this.LargeImage.Images.SetKeyName(20, "1383960032_Word_alt_1.png");
            this.LargeImage.Images.SetKeyName(21, "1383959910_application-xml.png");
            this.LargeImage.Images.SetKeyName(22, "1383959951_ACP_PDF 2_file_document.png");
            this.LargeImage.Images.SetKeyName(23, "1372127946_xmag.png");
            this.LargeImage.Images.SetKeyName(24, "1372119855_interact.png");
            this.LargeImage.Images.SetKeyName(25, "Excel.png");
            this.LargeImage.Images.SetKeyName(26, "Printer.png");
            this.LargeImage.Images.SetKeyName(27, "Search.png");
            this.LargeImage.Images.SetKeyName(28, "guardata-01.png");
            this.LargeImage.Images.SetKeyName(29, "ShowCancelled.png");
            // 
            // xANC270010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(457, 579);
            this.Name = "xANC270010";
            this.Text = "Parametros AuditaNET";
            this.Load += new System.EventHandler(this.xANC270010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PanelControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParamGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParametrosGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImage)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
