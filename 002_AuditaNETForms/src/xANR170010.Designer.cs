using System;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    public class xANR170010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Variable del diseñador necesaria.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private DevExpress.XtraGrid.GridControl ReportegridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn IDGMAESTRAgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ORIGENgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TIPOCOMPROBANTEgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SERIEgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FOLIOgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RAZONSOCIALgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FECHATIMBRADOgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FECHAFACTURACIONgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TOTALgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ESTATUSSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ESTATUSEMPRESAgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ESTATUSINTERNOgridColumn;
        private DevExpress.XtraBars.BarButtonItem ExportarbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.Utils.ImageCollection Largeimage;
        #region Propiedades
        public System.Data.DataTable Dt { get; set; }
        public DevExpress.XtraSplashScreen.SplashScreenManager SP { get; set; }
        #endregion
        public xANR170010()
        {
            InitializeComponent();
        }

        private void xANR170010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;
                if (SP != null && SP.IsSplashFormVisible)
                {
                    SP.CloseWaitForm();
                    this.Cursor = Cursors.Default;
                }
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
                ReportegridControl.DataSource = Dt;
                gridView1.BestFitColumns();
                
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        private void ExportarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(ReportegridControl);
        }
        /// <summary>
        /// Limpiar los recursos que se estén utilizando.
        /// </summary>
        /// <param name="disposing">true si los recursos administrados se deben desechar; false en caso contrario.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Código generado por el Diseñador de Windows Forms

        /// <summary>
        /// Método necesario para admitir el Diseñador. No se puede modificar
        /// el contenido del método con el editor de código.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR170010));
            this.ReportegridControl = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IDGMAESTRAgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ORIGENgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TIPOCOMPROBANTEgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SERIEgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FOLIOgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RAZONSOCIALgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FECHATIMBRADOgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FECHAFACTURACIONgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TOTALgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ESTATUSSATgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ESTATUSEMPRESAgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ESTATUSINTERNOgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExportarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Largeimage = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportegridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ExportarbarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(905, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ReportegridControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(905, 303);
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
            // ReportegridControl
            // 
            this.ReportegridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ReportegridControl.Location = new System.Drawing.Point(0, 0);
            this.ReportegridControl.MainView = this.gridView1;
            this.ReportegridControl.MenuManager = this.RibbonControl;
            this.ReportegridControl.Name = "ReportegridControl";
            this.ReportegridControl.Size = new System.Drawing.Size(905, 303);
            this.ReportegridControl.TabIndex = 0;
            this.ReportegridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IDGMAESTRAgridColumn,
            this.UUIDgridColumn,
            this.ORIGENgridColumn,
            this.TIPOCOMPROBANTEgridColumn,
            this.SERIEgridColumn,
            this.FOLIOgridColumn,
            this.RFCgridColumn,
            this.RAZONSOCIALgridColumn,
            this.FECHATIMBRADOgridColumn,
            this.FECHAFACTURACIONgridColumn,
            this.TOTALgridColumn,
            this.ESTATUSSATgridColumn,
            this.ESTATUSEMPRESAgridColumn,
            this.ESTATUSINTERNOgridColumn});
            this.gridView1.GridControl = this.ReportegridControl;
            this.gridView1.GroupCount = 2;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsView.ShowFooter = true;
            this.gridView1.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.ORIGENgridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.TIPOCOMPROBANTEgridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            // 
            // IDGMAESTRAgridColumn
            // 
            this.IDGMAESTRAgridColumn.Caption = "IDgMaestra";
            this.IDGMAESTRAgridColumn.FieldName = "IDGMAESTRA";
            this.IDGMAESTRAgridColumn.Name = "IDGMAESTRAgridColumn";
            this.IDGMAESTRAgridColumn.OptionsColumn.AllowEdit = false;
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUID";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "UUID", "{0}")});
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 0;
            // 
            // ORIGENgridColumn
            // 
            this.ORIGENgridColumn.Caption = "Origen";
            this.ORIGENgridColumn.FieldName = "ORIGEN";
            this.ORIGENgridColumn.Name = "ORIGENgridColumn";
            this.ORIGENgridColumn.OptionsColumn.AllowEdit = false;
            this.ORIGENgridColumn.Visible = true;
            this.ORIGENgridColumn.VisibleIndex = 1;
            // 
            // TIPOCOMPROBANTEgridColumn
            // 
            this.TIPOCOMPROBANTEgridColumn.Caption = "Tipo de Comprobante";
            this.TIPOCOMPROBANTEgridColumn.FieldName = "TIPOCOMPROBANTE";
            this.TIPOCOMPROBANTEgridColumn.Name = "TIPOCOMPROBANTEgridColumn";
            this.TIPOCOMPROBANTEgridColumn.OptionsColumn.AllowEdit = false;
            this.TIPOCOMPROBANTEgridColumn.Visible = true;
            this.TIPOCOMPROBANTEgridColumn.VisibleIndex = 1;
            // 
            // SERIEgridColumn
            // 
            this.SERIEgridColumn.Caption = "Serie";
            this.SERIEgridColumn.FieldName = "SERIE";
            this.SERIEgridColumn.Name = "SERIEgridColumn";
            this.SERIEgridColumn.OptionsColumn.AllowEdit = false;
            this.SERIEgridColumn.Visible = true;
            this.SERIEgridColumn.VisibleIndex = 3;
            // 
            // FOLIOgridColumn
            // 
            this.FOLIOgridColumn.Caption = "Folio";
            this.FOLIOgridColumn.FieldName = "FOLIO";
            this.FOLIOgridColumn.Name = "FOLIOgridColumn";
            this.FOLIOgridColumn.OptionsColumn.AllowEdit = false;
            this.FOLIOgridColumn.Visible = true;
            this.FOLIOgridColumn.VisibleIndex = 4;
            // 
            // RFCgridColumn
            // 
            this.RFCgridColumn.Caption = "RFC";
            this.RFCgridColumn.FieldName = "RFC";
            this.RFCgridColumn.Name = "RFCgridColumn";
            this.RFCgridColumn.OptionsColumn.AllowEdit = false;
            this.RFCgridColumn.Visible = true;
            this.RFCgridColumn.VisibleIndex = 5;
            // 
            // RAZONSOCIALgridColumn
            // 
            this.RAZONSOCIALgridColumn.Caption = "Razon Social";
            this.RAZONSOCIALgridColumn.FieldName = "RAZONSOCIAL";
            this.RAZONSOCIALgridColumn.Name = "RAZONSOCIALgridColumn";
            this.RAZONSOCIALgridColumn.OptionsColumn.AllowEdit = false;
            this.RAZONSOCIALgridColumn.Visible = true;
            this.RAZONSOCIALgridColumn.VisibleIndex = 6;
            // 
            // FECHATIMBRADOgridColumn
            // 
            this.FECHATIMBRADOgridColumn.Caption = "Fecha Timbrado";
            this.FECHATIMBRADOgridColumn.DisplayFormat.FormatString = "yyyy-MM-dd";
            this.FECHATIMBRADOgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FECHATIMBRADOgridColumn.FieldName = "FECHATIMBRADO";
            this.FECHATIMBRADOgridColumn.Name = "FECHATIMBRADOgridColumn";
            this.FECHATIMBRADOgridColumn.OptionsColumn.AllowEdit = false;
            this.FECHATIMBRADOgridColumn.Visible = true;
            this.FECHATIMBRADOgridColumn.VisibleIndex = 7;
            // 
            // FECHAFACTURACIONgridColumn
            // 
            this.FECHAFACTURACIONgridColumn.Caption = "Fecha Facturación";
            this.FECHAFACTURACIONgridColumn.DisplayFormat.FormatString = "yyyy-MM-dd";
            this.FECHAFACTURACIONgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FECHAFACTURACIONgridColumn.FieldName = "FECHAFACTURACION";
            this.FECHAFACTURACIONgridColumn.Name = "FECHAFACTURACIONgridColumn";
            this.FECHAFACTURACIONgridColumn.OptionsColumn.AllowEdit = false;
            this.FECHAFACTURACIONgridColumn.Visible = true;
            this.FECHAFACTURACIONgridColumn.VisibleIndex = 8;
            // 
            // TOTALgridColumn
            // 
            this.TOTALgridColumn.Caption = "Total";
            this.TOTALgridColumn.DisplayFormat.FormatString = "c2";
            this.TOTALgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TOTALgridColumn.FieldName = "TOTAL";
            this.TOTALgridColumn.Name = "TOTALgridColumn";
            this.TOTALgridColumn.OptionsColumn.AllowEdit = false;
            this.TOTALgridColumn.Visible = true;
            this.TOTALgridColumn.VisibleIndex = 9;
            // 
            // ESTATUSSATgridColumn
            // 
            this.ESTATUSSATgridColumn.Caption = "SAT";
            this.ESTATUSSATgridColumn.FieldName = "ESTATUSSAT";
            this.ESTATUSSATgridColumn.Name = "ESTATUSSATgridColumn";
            this.ESTATUSSATgridColumn.OptionsColumn.AllowEdit = false;
            this.ESTATUSSATgridColumn.Visible = true;
            this.ESTATUSSATgridColumn.VisibleIndex = 10;
            // 
            // ESTATUSEMPRESAgridColumn
            // 
            this.ESTATUSEMPRESAgridColumn.Caption = "Empresa";
            this.ESTATUSEMPRESAgridColumn.FieldName = "ESTATUSEMPRESA";
            this.ESTATUSEMPRESAgridColumn.Name = "ESTATUSEMPRESAgridColumn";
            this.ESTATUSEMPRESAgridColumn.OptionsColumn.AllowEdit = false;
            this.ESTATUSEMPRESAgridColumn.Visible = true;
            this.ESTATUSEMPRESAgridColumn.VisibleIndex = 11;
            // 
            // ESTATUSINTERNOgridColumn
            // 
            this.ESTATUSINTERNOgridColumn.Caption = "Estatus Interno";
            this.ESTATUSINTERNOgridColumn.FieldName = "ESTATUSINTERNO";
            this.ESTATUSINTERNOgridColumn.Name = "ESTATUSINTERNOgridColumn";
            this.ESTATUSINTERNOgridColumn.OptionsColumn.AllowEdit = false;
            this.ESTATUSINTERNOgridColumn.Visible = true;
            this.ESTATUSINTERNOgridColumn.VisibleIndex = 12;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.ExportarbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // ExportarbarButtonItem
            // 
            this.ExportarbarButtonItem.Caption = "Exportar a Excel";
            this.ExportarbarButtonItem.Id = 9;
            this.ExportarbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.ExportarbarButtonItem.Name = "ExportarbarButtonItem";
            this.ExportarbarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            this.ExportarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarbarButtonItem_ItemClick);
            // 
            // Largeimage
            // 
            this.Largeimage.ImageSize = new System.Drawing.Size(32, 32);
            this.Largeimage.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("Largeimage.ImageStream")));
            this.Largeimage.Images.SetKeyName(0, "xml.png");
            this.Largeimage.Images.SetKeyName(1, "document_print_preview.png");
            this.Largeimage.Images.SetKeyName(2, "excel.png");
            this.Largeimage.Images.SetKeyName(3, "search.png");
            this.Largeimage.Images.SetKeyName(4, "messages-icon.png");
            this.Largeimage.Images.SetKeyName(5, "cancel.png");
            this.Largeimage.Images.SetKeyName(6, "document_cancel.png");
            this.Largeimage.Images.SetKeyName(7, "Apps-file-manager-icon.png");
            this.Largeimage.Images.SetKeyName(8, "calendar_month.png");
            this.Largeimage.Images.SetKeyName(9, "report-icon.png");
            this.Largeimage.Images.SetKeyName(10, "Editing-Compare-icon.png");
            this.Largeimage.Images.SetKeyName(11, "download_32x32.png");
            this.Largeimage.Images.SetKeyName(12, "Report Error.png");
            this.Largeimage.Images.SetKeyName(13, "Report Error.png");
            // 
            // xANR170010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(905, 464);
            this.Name = "xANR170010";
            this.Text = "Reporte de Comprobantes Rechazados";
            this.Load += new System.EventHandler(this.xANR170010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportegridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
