using DevExpress.Data;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Grid;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace AuditaNET.Forms.Paper
{
    public partial class xANP100029
    {
        private IContainer components;
        private BarButtonItem barButtonItemExcel;

        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPageHerramientas;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroupOpciones;
        public DevExpress.XtraGrid.GridControl gridControlDetalles;
        public DevExpress.XtraGrid.Views.Grid.GridView gridViewDetalles;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn CompanyCode;
        private DevExpress.XtraGrid.Columns.GridColumn NumeroProveedor;
        private DevExpress.XtraGrid.Columns.GridColumn RFCProveedor;
        private DevExpress.XtraGrid.Columns.GridColumn Nombre;
        private DevExpress.XtraGrid.Columns.GridColumn Mes;
        private DevExpress.XtraGrid.Columns.GridColumn MetodoDePago;
        private DevExpress.XtraGrid.Columns.GridColumn Moneda;
        private DevExpress.XtraGrid.Columns.GridColumn UUID;
        private DevExpress.XtraGrid.Columns.GridColumn Factura;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPago;
        private DevExpress.XtraGrid.Columns.GridColumn DoctodePago39;
        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoFactura;
        private DevExpress.XtraGrid.Columns.GridColumn MontoMN;
        private DevExpress.XtraGrid.Columns.GridColumn SATFolioFactura;
        private DevExpress.XtraGrid.Columns.GridColumn SATUUIDCompl;
        private DevExpress.XtraGrid.Columns.GridColumn SATEmitido;
        private DevExpress.XtraGrid.Columns.GridColumn SATFechaEmisor;
        private DevExpress.XtraGrid.Columns.GridColumn SATRFCEmisor;
        private DevExpress.XtraGrid.Columns.GridColumn SATNombreEmisor;
        private DevExpress.XtraGrid.Columns.GridColumn SATRFCReceptor;
        private DevExpress.XtraGrid.Columns.GridColumn SATMoneda;
        private DevExpress.XtraGrid.Columns.GridColumn SATMonto;
        private DevExpress.XtraGrid.Columns.GridColumn SATMontoFactura;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn StatusP;
        private DevExpress.XtraGrid.Columns.GridColumn ValidarMonto;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        public DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla1repositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla2repositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla3repositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla4repositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla5repositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Plantilla6repositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox NivelEscalacionrepositoryItemComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox EscalaEnviorepositoryItemComboBox;
        private DevExpress.XtraEditors.Repository.RepositoryItemComboBox repositoryItemComboBox3;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;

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
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANP100029));
            this.ribbonPageHerramientas = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroupOpciones = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItemExcel = new DevExpress.XtraBars.BarButtonItem();
            this.gridControlDetalles = new DevExpress.XtraGrid.GridControl();
            this.gridViewDetalles = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CompanyCode = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NumeroProveedor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCProveedor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Nombre = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaPago = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Mes = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DoctodePago39 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MetodoDePago = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Moneda = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MontoPagoFactura = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MontoMN = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUID = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Factura = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATFolioFactura = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATUUIDCompl = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATEmitido = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATFechaEmisor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATRFCEmisor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATNombreEmisor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATRFCReceptor = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATMoneda = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATMonto = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATMontoFactura = new DevExpress.XtraGrid.Columns.GridColumn();
            this.StatusP = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ValidarMonto = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.repositoryItemCheckEdit2 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.NivelEscalacionrepositoryItemComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.EscalaEnviorepositoryItemComboBox = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.repositoryItemComboBox3 = new DevExpress.XtraEditors.Repository.RepositoryItemComboBox();
            this.Plantilla1repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.Plantilla2repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.Plantilla3repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.Plantilla4repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.Plantilla5repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.Plantilla6repositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlDetalles)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewDetalles)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NivelEscalacionrepositoryItemComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EscalaEnviorepositoryItemComboBox)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla1repositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla2repositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla3repositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla4repositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla5repositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla6repositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItemExcel});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPageHerramientas});
            this.RibbonControl.Size = new System.Drawing.Size(968, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.gridControlDetalles);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(968, 463);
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
            // ribbonPageHerramientas
            // 
            this.ribbonPageHerramientas.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroupOpciones});
            this.ribbonPageHerramientas.Name = "ribbonPageHerramientas";
            this.ribbonPageHerramientas.Text = "Herramientas";
            // 
            // ribbonPageGroupOpciones
            // 
            this.ribbonPageGroupOpciones.ItemLinks.Add(this.barButtonItemExcel);
            this.ribbonPageGroupOpciones.Name = "ribbonPageGroupOpciones";
            this.ribbonPageGroupOpciones.Text = "Opciones";
            // 
            // barButtonItemExcel
            // 
            this.barButtonItemExcel.Caption = "Exportar a Excel";
            this.barButtonItemExcel.Id = 9;
            this.barButtonItemExcel.ImageOptions.LargeImageIndex = 1;
            this.barButtonItemExcel.Name = "barButtonItemExcel";
            this.barButtonItemExcel.RibbonStyle = ((DevExpress.XtraBars.Ribbon.RibbonItemStyles)(DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large));
            toolTipTitleItem1.Text = "Exportar a Excel";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Exporta la vista actual a una hoja de excel";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.barButtonItemExcel.SuperTip = superToolTip1;
            this.barButtonItemExcel.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItemExcel_ItemClick);
            // 
            // gridControlDetalles
            // 
            this.gridControlDetalles.Dock = System.Windows.Forms.DockStyle.Fill;
            this.gridControlDetalles.Location = new System.Drawing.Point(0, 0);
            this.gridControlDetalles.MainView = this.gridViewDetalles;
            this.gridControlDetalles.Name = "gridControlDetalles";
            this.gridControlDetalles.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemCheckEdit1,
            this.repositoryItemCheckEdit2,
            this.NivelEscalacionrepositoryItemComboBox,
            this.EscalaEnviorepositoryItemComboBox,
            this.repositoryItemComboBox3,
            this.Plantilla1repositoryItemCheckEdit,
            this.Plantilla2repositoryItemCheckEdit,
            this.Plantilla3repositoryItemCheckEdit,
            this.Plantilla4repositoryItemCheckEdit,
            this.Plantilla5repositoryItemCheckEdit,
            this.Plantilla6repositoryItemCheckEdit});
            this.gridControlDetalles.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.gridControlDetalles.Size = new System.Drawing.Size(968, 463);
            this.gridControlDetalles.TabIndex = 7;
            this.gridControlDetalles.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridViewDetalles});
            // 
            // gridViewDetalles
            // 
            this.gridViewDetalles.Appearance.GroupRow.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gridViewDetalles.Appearance.GroupRow.ForeColor = System.Drawing.Color.Blue;
            this.gridViewDetalles.Appearance.GroupRow.Options.UseFont = true;
            this.gridViewDetalles.Appearance.GroupRow.Options.UseForeColor = true;
            this.gridViewDetalles.Appearance.HorzLine.BorderColor = System.Drawing.Color.Black;
            this.gridViewDetalles.Appearance.HorzLine.Options.UseBorderColor = true;
            this.gridViewDetalles.Appearance.Row.BorderColor = System.Drawing.Color.Black;
            this.gridViewDetalles.Appearance.Row.Options.UseBorderColor = true;
            this.gridViewDetalles.Appearance.VertLine.BorderColor = System.Drawing.Color.Black;
            this.gridViewDetalles.Appearance.VertLine.Options.UseBorderColor = true;
            this.gridViewDetalles.AppearancePrint.HeaderPanel.BorderColor = System.Drawing.Color.Black;
            this.gridViewDetalles.AppearancePrint.HeaderPanel.Options.UseBorderColor = true;
            this.gridViewDetalles.AppearancePrint.Lines.BorderColor = System.Drawing.Color.Black;
            this.gridViewDetalles.AppearancePrint.Lines.Options.UseBorderColor = true;
            this.gridViewDetalles.AppearancePrint.Row.BorderColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(0)))), ((int)(((byte)(64)))));
            this.gridViewDetalles.AppearancePrint.Row.Options.UseBorderColor = true;
            this.gridViewDetalles.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
            this.gridViewDetalles.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.gridColumn1,
            this.CompanyCode,
            this.NumeroProveedor,
            this.RFCProveedor,
            this.Nombre,
            this.FechaPago,
            this.Mes,
            this.DoctodePago39,
            this.MetodoDePago,
            this.Moneda,
            this.MontoPagoFactura,
            this.MontoMN,
            this.UUID,
            this.Factura,
            this.SATFolioFactura,
            this.SATUUIDCompl,
            this.SATEmitido,
            this.SATFechaEmisor,
            this.SATRFCEmisor,
            this.SATNombreEmisor,
            this.SATRFCReceptor,
            this.SATMoneda,
            this.SATMonto,
            this.SATMontoFactura,
            this.StatusP,
            this.ValidarMonto});
            this.gridViewDetalles.GridControl = this.gridControlDetalles;
            this.gridViewDetalles.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "", null, "Total Pagos: {0}")});
            this.gridViewDetalles.Name = "gridViewDetalles";
            this.gridViewDetalles.OptionsFilter.AllowFilterIncrementalSearch = false;
            this.gridViewDetalles.OptionsFilter.MRUColumnFilterListCount = 0;
            this.gridViewDetalles.OptionsFilter.MRUFilterListCount = 0;
            this.gridViewDetalles.OptionsFilter.MRUFilterListPopupCount = 0;
            this.gridViewDetalles.OptionsPrint.ExpandAllDetails = true;
            this.gridViewDetalles.OptionsView.ColumnAutoWidth = false;
            this.gridViewDetalles.OptionsView.ShowFooter = true;
            this.gridViewDetalles.OptionsView.ShowGroupedColumns = true;
            this.gridViewDetalles.PaintStyleName = "Web";
            this.gridViewDetalles.RowCellStyle += new DevExpress.XtraGrid.Views.Grid.RowCellStyleEventHandler(this.gridViewDetalles_RowCellStyle);
            // 
            // gridColumn1
            // 
            this.gridColumn1.Caption = "Id";
            this.gridColumn1.FieldName = "Id";
            this.gridColumn1.Name = "gridColumn1";
            this.gridColumn1.OptionsColumn.AllowEdit = false;
            // 
            // CompanyCode
            // 
            this.CompanyCode.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.CompanyCode.AppearanceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CompanyCode.AppearanceHeader.Options.UseBackColor = true;
            this.CompanyCode.Caption = "Compañía";
            this.CompanyCode.FieldName = "CompanyCode";
            this.CompanyCode.Name = "CompanyCode";
            this.CompanyCode.OptionsColumn.AllowEdit = false;
            this.CompanyCode.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count)});
            this.CompanyCode.Visible = true;
            this.CompanyCode.VisibleIndex = 1;
            this.CompanyCode.Width = 100;
            // 
            // NumeroProveedor
            // 
            this.NumeroProveedor.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.NumeroProveedor.AppearanceHeader.Options.UseBackColor = true;
            this.NumeroProveedor.Caption = "Numero Proveedor";
            this.NumeroProveedor.FieldName = "NumeroProveedor";
            this.NumeroProveedor.Name = "NumeroProveedor";
            this.NumeroProveedor.OptionsColumn.AllowEdit = false;
            this.NumeroProveedor.Visible = true;
            this.NumeroProveedor.VisibleIndex = 0;
            this.NumeroProveedor.Width = 124;
            // 
            // RFCProveedor
            // 
            this.RFCProveedor.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.RFCProveedor.AppearanceHeader.Options.UseBackColor = true;
            this.RFCProveedor.Caption = "RFC Proveedor";
            this.RFCProveedor.FieldName = "RFCProveedor";
            this.RFCProveedor.Name = "RFCProveedor";
            this.RFCProveedor.OptionsColumn.AllowEdit = false;
            this.RFCProveedor.Visible = true;
            this.RFCProveedor.VisibleIndex = 2;
            this.RFCProveedor.Width = 100;
            // 
            // Nombre
            // 
            this.Nombre.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.Nombre.AppearanceHeader.Options.UseBackColor = true;
            this.Nombre.Caption = "Nombre de Proveedor";
            this.Nombre.FieldName = "Nombre";
            this.Nombre.Name = "Nombre";
            this.Nombre.OptionsColumn.AllowEdit = false;
            this.Nombre.Visible = true;
            this.Nombre.VisibleIndex = 3;
            this.Nombre.Width = 250;
            // 
            // FechaPago
            // 
            this.FechaPago.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.FechaPago.AppearanceHeader.Options.UseBackColor = true;
            this.FechaPago.Caption = "Fecha Pago";
            this.FechaPago.FieldName = "FechaPago";
            this.FechaPago.Name = "FechaPago";
            this.FechaPago.OptionsColumn.AllowEdit = false;
            this.FechaPago.Visible = true;
            this.FechaPago.VisibleIndex = 4;
            this.FechaPago.Width = 80;
            // 
            // Mes
            // 
            this.Mes.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.Mes.AppearanceHeader.Options.UseBackColor = true;
            this.Mes.Caption = "Mes";
            this.Mes.FieldName = "Mes";
            this.Mes.Name = "Mes";
            this.Mes.OptionsColumn.AllowEdit = false;
            this.Mes.Visible = true;
            this.Mes.VisibleIndex = 5;
            this.Mes.Width = 100;
            // 
            // DoctodePago39
            // 
            this.DoctodePago39.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.DoctodePago39.AppearanceHeader.Options.UseBackColor = true;
            this.DoctodePago39.Caption = "Docto de Pago(39)";
            this.DoctodePago39.FieldName = "DoctodePago39";
            this.DoctodePago39.Name = "DoctodePago39";
            this.DoctodePago39.OptionsColumn.AllowEdit = false;
            this.DoctodePago39.Visible = true;
            this.DoctodePago39.VisibleIndex = 6;
            this.DoctodePago39.Width = 140;
            // 
            // MetodoDePago
            // 
            this.MetodoDePago.AppearanceCell.Options.UseTextOptions = true;
            this.MetodoDePago.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near;
            this.MetodoDePago.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.MetodoDePago.AppearanceHeader.Options.UseBackColor = true;
            this.MetodoDePago.Caption = "Metodo de Pago";
            this.MetodoDePago.FieldName = "MetodoDePago";
            this.MetodoDePago.Name = "MetodoDePago";
            this.MetodoDePago.OptionsColumn.AllowEdit = false;
            this.MetodoDePago.Visible = true;
            this.MetodoDePago.VisibleIndex = 7;
            this.MetodoDePago.Width = 77;
            // 
            // Moneda
            // 
            this.Moneda.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.Moneda.AppearanceHeader.Options.UseBackColor = true;
            this.Moneda.Caption = "Moneda";
            this.Moneda.FieldName = "Moneda";
            this.Moneda.Name = "Moneda";
            this.Moneda.OptionsColumn.AllowEdit = false;
            this.Moneda.Visible = true;
            this.Moneda.VisibleIndex = 8;
            this.Moneda.Width = 63;
            // 
            // MontoPagoFactura
            // 
            this.MontoPagoFactura.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.MontoPagoFactura.AppearanceHeader.Options.UseBackColor = true;
            this.MontoPagoFactura.Caption = "Monto Pago";
            this.MontoPagoFactura.DisplayFormat.FormatString = "#.00";
            this.MontoPagoFactura.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoPagoFactura.FieldName = "MontoPagoFactura";
            this.MontoPagoFactura.Name = "MontoPagoFactura";
            this.MontoPagoFactura.OptionsColumn.AllowEdit = false;
            this.MontoPagoFactura.Visible = true;
            this.MontoPagoFactura.VisibleIndex = 9;
            this.MontoPagoFactura.Width = 130;
            // 
            // MontoMN
            // 
            this.MontoMN.AppearanceCell.Options.UseTextOptions = true;
            this.MontoMN.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near;
            this.MontoMN.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.MontoMN.AppearanceHeader.Options.UseBackColor = true;
            this.MontoMN.Caption = "Monto MN";
            this.MontoMN.DisplayFormat.FormatString = "#.00";
            this.MontoMN.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoMN.FieldName = "MontoMN";
            this.MontoMN.Name = "MontoMN";
            this.MontoMN.OptionsColumn.AllowEdit = false;
            this.MontoMN.OptionsColumn.FixedWidth = true;
            this.MontoMN.Visible = true;
            this.MontoMN.VisibleIndex = 10;
            this.MontoMN.Width = 100;
            // 
            // UUID
            // 
            this.UUID.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.UUID.AppearanceHeader.Options.UseBackColor = true;
            this.UUID.Caption = "UUID";
            this.UUID.FieldName = "UUID";
            this.UUID.Name = "UUID";
            this.UUID.OptionsColumn.AllowEdit = false;
            this.UUID.Visible = true;
            this.UUID.VisibleIndex = 11;
            this.UUID.Width = 250;
            // 
            // Factura
            // 
            this.Factura.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(224)))), ((int)(((byte)(192)))));
            this.Factura.AppearanceHeader.Options.UseBackColor = true;
            this.Factura.Caption = "Factura";
            this.Factura.FieldName = "Factura";
            this.Factura.Name = "Factura";
            this.Factura.OptionsColumn.AllowEdit = false;
            this.Factura.Visible = true;
            this.Factura.VisibleIndex = 12;
            this.Factura.Width = 70;
            // 
            // SATFolioFactura
            // 
            this.SATFolioFactura.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATFolioFactura.AppearanceHeader.Options.UseBackColor = true;
            this.SATFolioFactura.Caption = "Factura";
            this.SATFolioFactura.FieldName = "SATFolioFactura";
            this.SATFolioFactura.Name = "SATFolioFactura";
            this.SATFolioFactura.OptionsColumn.AllowEdit = false;
            this.SATFolioFactura.Visible = true;
            this.SATFolioFactura.VisibleIndex = 13;
            this.SATFolioFactura.Width = 100;
            // 
            // SATUUIDCompl
            // 
            this.SATUUIDCompl.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATUUIDCompl.AppearanceHeader.Options.UseBackColor = true;
            this.SATUUIDCompl.Caption = "UUID/Compl";
            this.SATUUIDCompl.FieldName = "SATUUIDCompl";
            this.SATUUIDCompl.Name = "SATUUIDCompl";
            this.SATUUIDCompl.OptionsColumn.AllowEdit = false;
            this.SATUUIDCompl.Visible = true;
            this.SATUUIDCompl.VisibleIndex = 14;
            this.SATUUIDCompl.Width = 300;
            // 
            // SATEmitido
            // 
            this.SATEmitido.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATEmitido.AppearanceHeader.Options.UseBackColor = true;
            this.SATEmitido.Caption = "Emitido";
            this.SATEmitido.FieldName = "SATEmitido";
            this.SATEmitido.Name = "SATEmitido";
            this.SATEmitido.OptionsColumn.AllowEdit = false;
            this.SATEmitido.Visible = true;
            this.SATEmitido.VisibleIndex = 15;
            this.SATEmitido.Width = 100;
            // 
            // SATFechaEmisor
            // 
            this.SATFechaEmisor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATFechaEmisor.AppearanceHeader.Options.UseBackColor = true;
            this.SATFechaEmisor.Caption = "Fecha Emisor";
            this.SATFechaEmisor.FieldName = "SATFechaEmisor";
            this.SATFechaEmisor.Name = "SATFechaEmisor";
            this.SATFechaEmisor.OptionsColumn.AllowEdit = false;
            this.SATFechaEmisor.Visible = true;
            this.SATFechaEmisor.VisibleIndex = 16;
            this.SATFechaEmisor.Width = 100;
            // 
            // SATRFCEmisor
            // 
            this.SATRFCEmisor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATRFCEmisor.AppearanceHeader.Options.UseBackColor = true;
            this.SATRFCEmisor.Caption = "RFC Emisor";
            this.SATRFCEmisor.FieldName = "SATRFCEmisor";
            this.SATRFCEmisor.Name = "SATRFCEmisor";
            this.SATRFCEmisor.OptionsColumn.AllowEdit = false;
            this.SATRFCEmisor.Visible = true;
            this.SATRFCEmisor.VisibleIndex = 17;
            this.SATRFCEmisor.Width = 100;
            // 
            // SATNombreEmisor
            // 
            this.SATNombreEmisor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATNombreEmisor.AppearanceHeader.Options.UseBackColor = true;
            this.SATNombreEmisor.Caption = "Nombre Emisor";
            this.SATNombreEmisor.FieldName = "SATNombreEmisor";
            this.SATNombreEmisor.Name = "SATNombreEmisor";
            this.SATNombreEmisor.OptionsColumn.AllowEdit = false;
            this.SATNombreEmisor.Visible = true;
            this.SATNombreEmisor.VisibleIndex = 18;
            this.SATNombreEmisor.Width = 286;
            // 
            // SATRFCReceptor
            // 
            this.SATRFCReceptor.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATRFCReceptor.AppearanceHeader.Options.UseBackColor = true;
            this.SATRFCReceptor.Caption = "RFC Receptor";
            this.SATRFCReceptor.FieldName = "SATRFCReceptor";
            this.SATRFCReceptor.Name = "SATRFCReceptor";
            this.SATRFCReceptor.OptionsColumn.AllowEdit = false;
            this.SATRFCReceptor.Visible = true;
            this.SATRFCReceptor.VisibleIndex = 19;
            this.SATRFCReceptor.Width = 100;
            // 
            // SATMoneda
            // 
            this.SATMoneda.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATMoneda.AppearanceHeader.Options.UseBackColor = true;
            this.SATMoneda.Caption = "Moneda";
            this.SATMoneda.FieldName = "SATMoneda";
            this.SATMoneda.Name = "SATMoneda";
            this.SATMoneda.OptionsColumn.AllowEdit = false;
            this.SATMoneda.Visible = true;
            this.SATMoneda.VisibleIndex = 20;
            this.SATMoneda.Width = 70;
            // 
            // SATMonto
            // 
            this.SATMonto.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATMonto.AppearanceHeader.Options.UseBackColor = true;
            this.SATMonto.Caption = "Monto";
            this.SATMonto.DisplayFormat.FormatString = "#.00";
            this.SATMonto.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SATMonto.FieldName = "SATMonto";
            this.SATMonto.Name = "SATMonto";
            this.SATMonto.OptionsColumn.AllowEdit = false;
            this.SATMonto.Visible = true;
            this.SATMonto.VisibleIndex = 21;
            this.SATMonto.Width = 100;
            // 
            // SATMontoFactura
            // 
            this.SATMontoFactura.AppearanceHeader.BackColor = System.Drawing.Color.LightGreen;
            this.SATMontoFactura.AppearanceHeader.Options.UseBackColor = true;
            this.SATMontoFactura.Caption = "SATMontoFactura";
            this.SATMontoFactura.DisplayFormat.FormatString = "#.00";
            this.SATMontoFactura.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SATMontoFactura.FieldName = "SATMontoFactura";
            this.SATMontoFactura.Name = "SATMontoFactura";
            this.SATMontoFactura.OptionsColumn.AllowEdit = false;
            this.SATMontoFactura.OptionsColumn.ReadOnly = true;
            this.SATMontoFactura.Visible = true;
            this.SATMontoFactura.VisibleIndex = 22;
            this.SATMontoFactura.Width = 100;
            // 
            // StatusP
            // 
            this.StatusP.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
            this.StatusP.AppearanceHeader.Options.UseBackColor = true;
            this.StatusP.Caption = "Validar Status";
            this.StatusP.FieldName = "StatusP";
            this.StatusP.Name = "StatusP";
            this.StatusP.OptionsColumn.AllowEdit = false;
            this.StatusP.Visible = true;
            this.StatusP.VisibleIndex = 23;
            this.StatusP.Width = 100;
            // 
            // ValidarMonto
            // 
            this.ValidarMonto.AppearanceHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
            this.ValidarMonto.AppearanceHeader.Options.UseBackColor = true;
            this.ValidarMonto.AppearanceHeader.Options.UseTextOptions = true;
            this.ValidarMonto.AppearanceHeader.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap;
            this.ValidarMonto.Caption = "Validar Monto";
            this.ValidarMonto.FieldName = "ValidarMonto";
            this.ValidarMonto.Name = "ValidarMonto";
            this.ValidarMonto.OptionsColumn.AllowEdit = false;
            this.ValidarMonto.Visible = true;
            this.ValidarMonto.VisibleIndex = 24;
            this.ValidarMonto.Width = 100;
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.UserDefined;
            this.repositoryItemCheckEdit1.DisplayValueChecked = "✓";
            this.repositoryItemCheckEdit1.DisplayValueUnchecked = "X";
            this.repositoryItemCheckEdit1.ImageOptions.ImageChecked = global::AuditaNET.Properties.Resources.Symbol_Check;
            this.repositoryItemCheckEdit1.ImageOptions.ImageUnchecked = global::AuditaNET.Properties.Resources.Symbol_Delete_12x12;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // repositoryItemCheckEdit2
            // 
            this.repositoryItemCheckEdit2.AutoHeight = false;
            this.repositoryItemCheckEdit2.DisplayValueChecked = "✓";
            this.repositoryItemCheckEdit2.DisplayValueUnchecked = "X";
            this.repositoryItemCheckEdit2.Name = "repositoryItemCheckEdit2";
            // 
            // NivelEscalacionrepositoryItemComboBox
            // 
            this.NivelEscalacionrepositoryItemComboBox.AutoHeight = false;
            this.NivelEscalacionrepositoryItemComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.NivelEscalacionrepositoryItemComboBox.Items.AddRange(new object[] {
            "0",
            "1",
            "2"});
            this.NivelEscalacionrepositoryItemComboBox.Name = "NivelEscalacionrepositoryItemComboBox";
            this.NivelEscalacionrepositoryItemComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            // 
            // EscalaEnviorepositoryItemComboBox
            // 
            this.EscalaEnviorepositoryItemComboBox.AutoHeight = false;
            this.EscalaEnviorepositoryItemComboBox.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EscalaEnviorepositoryItemComboBox.Items.AddRange(new object[] {
            "Seleccionar Correo",
            "Correo T1",
            "Correo T2",
            "Correo T3",
            "Correo T4",
            "Correo T5",
            "Correo T6"});
            this.EscalaEnviorepositoryItemComboBox.Name = "EscalaEnviorepositoryItemComboBox";
            this.EscalaEnviorepositoryItemComboBox.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            // 
            // repositoryItemComboBox3
            // 
            this.repositoryItemComboBox3.AutoHeight = false;
            this.repositoryItemComboBox3.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemComboBox3.Name = "repositoryItemComboBox3";
            // 
            // Plantilla1repositoryItemCheckEdit
            // 
            this.Plantilla1repositoryItemCheckEdit.AutoHeight = false;
            this.Plantilla1repositoryItemCheckEdit.DisplayValueChecked = "✓";
            this.Plantilla1repositoryItemCheckEdit.DisplayValueUnchecked = "X";
            this.Plantilla1repositoryItemCheckEdit.Name = "Plantilla1repositoryItemCheckEdit";
            // 
            // Plantilla2repositoryItemCheckEdit
            // 
            this.Plantilla2repositoryItemCheckEdit.AutoHeight = false;
            this.Plantilla2repositoryItemCheckEdit.DisplayValueChecked = "✓";
            this.Plantilla2repositoryItemCheckEdit.DisplayValueUnchecked = "X";
            this.Plantilla2repositoryItemCheckEdit.Name = "Plantilla2repositoryItemCheckEdit";
            // 
            // Plantilla3repositoryItemCheckEdit
            // 
            this.Plantilla3repositoryItemCheckEdit.AutoHeight = false;
            this.Plantilla3repositoryItemCheckEdit.DisplayValueChecked = "✓";
            this.Plantilla3repositoryItemCheckEdit.DisplayValueUnchecked = "X";
            this.Plantilla3repositoryItemCheckEdit.Name = "Plantilla3repositoryItemCheckEdit";
            // 
            // Plantilla4repositoryItemCheckEdit
            // 
            this.Plantilla4repositoryItemCheckEdit.AutoHeight = false;
            this.Plantilla4repositoryItemCheckEdit.DisplayValueChecked = "✓";
            this.Plantilla4repositoryItemCheckEdit.DisplayValueUnchecked = "X";
            this.Plantilla4repositoryItemCheckEdit.Name = "Plantilla4repositoryItemCheckEdit";
            // 
            // Plantilla5repositoryItemCheckEdit
            // 
            this.Plantilla5repositoryItemCheckEdit.AutoHeight = false;
            this.Plantilla5repositoryItemCheckEdit.DisplayValueChecked = "✓";
            this.Plantilla5repositoryItemCheckEdit.DisplayValueUnchecked = "X";
            this.Plantilla5repositoryItemCheckEdit.Name = "Plantilla5repositoryItemCheckEdit";
            // 
            // Plantilla6repositoryItemCheckEdit
            // 
            this.Plantilla6repositoryItemCheckEdit.AutoHeight = false;
            this.Plantilla6repositoryItemCheckEdit.DisplayValueChecked = "✓";
            this.Plantilla6repositoryItemCheckEdit.DisplayValueUnchecked = "X";
            this.Plantilla6repositoryItemCheckEdit.Name = "Plantilla6repositoryItemCheckEdit";
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Reports-icon.png");
            this.LargeImageCollection.Images.SetKeyName(1, "excel.png");
            this.LargeImageCollection.Images.SetKeyName(2, "PDF.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Notificar.png");
            // 
            // xANP100029
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(968, 624);
            this.Name = "xANP100029";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Detalle de Complementos de Pagos AP";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.xANP100029_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControlDetalles)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridViewDetalles)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NivelEscalacionrepositoryItemComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EscalaEnviorepositoryItemComboBox)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemComboBox3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla1repositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla2repositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla3repositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla4repositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla5repositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Plantilla6repositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
