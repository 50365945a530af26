namespace AuditaNET.Forms.EvveTra
{
    partial class xANC670010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC670010));
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            this.gridView2 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.BaseIvaDETgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteIVADETgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TasaDETgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImpuestoDETgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReportgridControl = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ValorUnitariogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CantidadgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ClavegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FoliogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CombustiblegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.BasegridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteIVAgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TasagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImpuestogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.STATUSgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SearchbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.SearchsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.RFCtextEdit = new DevExpress.XtraEditors.TextEdit();
            this.EnddateEdit = new DevExpress.XtraEditors.DateEdit();
            this.InitialdateEdit = new DevExpress.XtraEditors.DateEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.RazonSocialEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoOperaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ClaveEstaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioOperaciongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ConceptogridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteIEPSgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TasaIEPSgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImpuestoIEPSgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.RFCtextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialdateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialdateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ExcelbarButtonItem,
            this.SearchbarButtonItem});
            this.RibbonControl.MaxItemId = 11;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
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
            // gridView2
            // 
            this.gridView2.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.BaseIvaDETgridColumn,
            this.ImporteIVADETgridColumn,
            this.TasaDETgridColumn,
            this.ImpuestoDETgridColumn});
            this.gridView2.GridControl = this.ReportgridControl;
            this.gridView2.Name = "gridView2";
            // 
            // BaseIvaDETgridColumn
            // 
            this.BaseIvaDETgridColumn.Caption = "Base Iva";
            this.BaseIvaDETgridColumn.DisplayFormat.FormatString = "c2";
            this.BaseIvaDETgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.BaseIvaDETgridColumn.FieldName = "Base";
            this.BaseIvaDETgridColumn.Name = "BaseIvaDETgridColumn";
            this.BaseIvaDETgridColumn.OptionsColumn.AllowEdit = false;
            this.BaseIvaDETgridColumn.OptionsColumn.ReadOnly = true;
            this.BaseIvaDETgridColumn.Visible = true;
            this.BaseIvaDETgridColumn.VisibleIndex = 0;
            // 
            // ImporteIVADETgridColumn
            // 
            this.ImporteIVADETgridColumn.Caption = "Importe IVA";
            this.ImporteIVADETgridColumn.FieldName = "Importe";
            this.ImporteIVADETgridColumn.Name = "ImporteIVADETgridColumn";
            this.ImporteIVADETgridColumn.OptionsColumn.AllowEdit = false;
            this.ImporteIVADETgridColumn.OptionsColumn.ReadOnly = true;
            this.ImporteIVADETgridColumn.Visible = true;
            this.ImporteIVADETgridColumn.VisibleIndex = 1;
            // 
            // TasaDETgridColumn
            // 
            this.TasaDETgridColumn.Caption = "Tasa";
            this.TasaDETgridColumn.DisplayFormat.FormatString = "c2";
            this.TasaDETgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TasaDETgridColumn.FieldName = "TasaOCuota";
            this.TasaDETgridColumn.Name = "TasaDETgridColumn";
            this.TasaDETgridColumn.OptionsColumn.AllowEdit = false;
            this.TasaDETgridColumn.OptionsColumn.ReadOnly = true;
            this.TasaDETgridColumn.Visible = true;
            this.TasaDETgridColumn.VisibleIndex = 2;
            // 
            // ImpuestoDETgridColumn
            // 
            this.ImpuestoDETgridColumn.Caption = "Impuesto";
            this.ImpuestoDETgridColumn.FieldName = "Impuesto";
            this.ImpuestoDETgridColumn.Name = "ImpuestoDETgridColumn";
            this.ImpuestoDETgridColumn.OptionsColumn.AllowEdit = false;
            this.ImpuestoDETgridColumn.OptionsColumn.ReadOnly = true;
            this.ImpuestoDETgridColumn.Visible = true;
            this.ImpuestoDETgridColumn.VisibleIndex = 3;
            // 
            // ReportgridControl
            // 
            gridLevelNode1.LevelTemplate = this.gridView2;
            gridLevelNode1.RelationName = "Impuestos";
            this.ReportgridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.ReportgridControl.Location = new System.Drawing.Point(12, 38);
            this.ReportgridControl.MainView = this.gridView1;
            this.ReportgridControl.MenuManager = this.RibbonControl;
            this.ReportgridControl.Name = "ReportgridControl";
            this.ReportgridControl.Size = new System.Drawing.Size(766, 388);
            this.ReportgridControl.TabIndex = 8;
            this.ReportgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1,
            this.gridView2});
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.FechagridColumn,
            this.RazonSocialEmisorgridColumn,
            this.RFCEmisorgridColumn,
            this.RFCgridColumn,
            this.RazonSocialgridColumn,
            this.TipoOperaciongridColumn,
            this.FolioOperaciongridColumn,
            this.ClaveEstaciongridColumn,
            this.ClavegridColumn,
            this.UUIDgridColumn,
            this.SeriegridColumn,
            this.FoliogridColumn,
            this.ConceptogridColumn,
            this.CombustiblegridColumn,
            this.ImportegridColumn,
            this.ValorUnitariogridColumn,
            this.CantidadgridColumn,
            this.BasegridColumn,
            this.ImporteIVAgridColumn,
            this.TasagridColumn,
            this.ImpuestogridColumn,
            this.ImporteIEPSgridColumn,
            this.TasaIEPSgridColumn,
            this.ImpuestoIEPSgridColumn,
            this.STATUSgridColumn});
            this.gridView1.GridControl = this.ReportgridControl;
            this.gridView1.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Importe", this.ImportegridColumn, "{0:c2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Cantidad", this.CantidadgridColumn, "{0:n2}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ImporteIVA", this.ImporteIVAgridColumn, "{0:c2}")});
            this.gridView1.HorzScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsBehavior.Editable = false;
            this.gridView1.OptionsEditForm.ActionOnModifiedRowChange = DevExpress.XtraGrid.Views.Grid.EditFormModifiedAction.Nothing;
            this.gridView1.OptionsMenu.ShowFooterItem = true;
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.OptionsView.GroupFooterShowMode = DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode.VisibleAlways;
            this.gridView1.OptionsView.ShowFooter = true;
            // 
            // FechagridColumn
            // 
            this.FechagridColumn.Caption = "Fecha";
            this.FechagridColumn.FieldName = "FechaFacturacion";
            this.FechagridColumn.Name = "FechagridColumn";
            this.FechagridColumn.OptionsColumn.AllowEdit = false;
            this.FechagridColumn.OptionsColumn.ReadOnly = true;
            this.FechagridColumn.Visible = true;
            this.FechagridColumn.VisibleIndex = 0;
            this.FechagridColumn.Width = 99;
            // 
            // RFCgridColumn
            // 
            this.RFCgridColumn.Caption = "RFC Receptor";
            this.RFCgridColumn.FieldName = "RFCReceptorSAT";
            this.RFCgridColumn.Name = "RFCgridColumn";
            this.RFCgridColumn.OptionsColumn.AllowEdit = false;
            this.RFCgridColumn.OptionsColumn.ReadOnly = true;
            this.RFCgridColumn.Visible = true;
            this.RFCgridColumn.VisibleIndex = 3;
            this.RFCgridColumn.Width = 101;
            // 
            // RazonSocialgridColumn
            // 
            this.RazonSocialgridColumn.Caption = "Nombre del Receptor";
            this.RazonSocialgridColumn.FieldName = "RazonSocialReceptorSAT";
            this.RazonSocialgridColumn.Name = "RazonSocialgridColumn";
            this.RazonSocialgridColumn.OptionsColumn.AllowEdit = false;
            this.RazonSocialgridColumn.OptionsColumn.ReadOnly = true;
            this.RazonSocialgridColumn.Visible = true;
            this.RazonSocialgridColumn.VisibleIndex = 4;
            this.RazonSocialgridColumn.Width = 128;
            // 
            // ImportegridColumn
            // 
            this.ImportegridColumn.Caption = "Importe";
            this.ImportegridColumn.DisplayFormat.FormatString = "c2";
            this.ImportegridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ImportegridColumn.FieldName = "Importe";
            this.ImportegridColumn.Name = "ImportegridColumn";
            this.ImportegridColumn.OptionsColumn.AllowEdit = false;
            this.ImportegridColumn.OptionsColumn.ReadOnly = true;
            this.ImportegridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Importe", "{0:c2}")});
            this.ImportegridColumn.Visible = true;
            this.ImportegridColumn.VisibleIndex = 14;
            this.ImportegridColumn.Width = 119;
            // 
            // ValorUnitariogridColumn
            // 
            this.ValorUnitariogridColumn.Caption = "Valor Unitario";
            this.ValorUnitariogridColumn.DisplayFormat.FormatString = "c2";
            this.ValorUnitariogridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ValorUnitariogridColumn.FieldName = "ValorUnitario";
            this.ValorUnitariogridColumn.Name = "ValorUnitariogridColumn";
            this.ValorUnitariogridColumn.OptionsColumn.AllowEdit = false;
            this.ValorUnitariogridColumn.OptionsColumn.ReadOnly = true;
            this.ValorUnitariogridColumn.Visible = true;
            this.ValorUnitariogridColumn.VisibleIndex = 15;
            // 
            // CantidadgridColumn
            // 
            this.CantidadgridColumn.Caption = "Cantidad";
            this.CantidadgridColumn.DisplayFormat.FormatString = "n2";
            this.CantidadgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.CantidadgridColumn.FieldName = "Cantidad";
            this.CantidadgridColumn.Name = "CantidadgridColumn";
            this.CantidadgridColumn.OptionsColumn.AllowEdit = false;
            this.CantidadgridColumn.OptionsColumn.ReadOnly = true;
            this.CantidadgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Cantidad", "{0:n2}")});
            this.CantidadgridColumn.Visible = true;
            this.CantidadgridColumn.VisibleIndex = 16;
            this.CantidadgridColumn.Width = 113;
            // 
            // ClavegridColumn
            // 
            this.ClavegridColumn.Caption = "Clave Sat";
            this.ClavegridColumn.FieldName = "ClaveSAT";
            this.ClavegridColumn.Name = "ClavegridColumn";
            this.ClavegridColumn.OptionsColumn.AllowEdit = false;
            this.ClavegridColumn.OptionsColumn.ReadOnly = true;
            this.ClavegridColumn.Visible = true;
            this.ClavegridColumn.VisibleIndex = 8;
            // 
            // UUIDgridColumn
            // 
            this.UUIDgridColumn.Caption = "UUID";
            this.UUIDgridColumn.FieldName = "UUIDSAT";
            this.UUIDgridColumn.Name = "UUIDgridColumn";
            this.UUIDgridColumn.OptionsColumn.AllowEdit = false;
            this.UUIDgridColumn.OptionsColumn.ReadOnly = true;
            this.UUIDgridColumn.Visible = true;
            this.UUIDgridColumn.VisibleIndex = 9;
            // 
            // FoliogridColumn
            // 
            this.FoliogridColumn.Caption = "Folio";
            this.FoliogridColumn.FieldName = "FolioSAT";
            this.FoliogridColumn.Name = "FoliogridColumn";
            this.FoliogridColumn.OptionsColumn.AllowEdit = false;
            this.FoliogridColumn.OptionsColumn.ReadOnly = true;
            this.FoliogridColumn.Visible = true;
            this.FoliogridColumn.VisibleIndex = 11;
            // 
            // SeriegridColumn
            // 
            this.SeriegridColumn.Caption = "Serie";
            this.SeriegridColumn.FieldName = "SerieSAT";
            this.SeriegridColumn.Name = "SeriegridColumn";
            this.SeriegridColumn.OptionsColumn.AllowEdit = false;
            this.SeriegridColumn.OptionsColumn.ReadOnly = true;
            this.SeriegridColumn.Visible = true;
            this.SeriegridColumn.VisibleIndex = 10;
            // 
            // CombustiblegridColumn
            // 
            this.CombustiblegridColumn.Caption = "Nombre Combustible";
            this.CombustiblegridColumn.FieldName = "NombreCombustible";
            this.CombustiblegridColumn.Name = "CombustiblegridColumn";
            this.CombustiblegridColumn.OptionsColumn.AllowEdit = false;
            this.CombustiblegridColumn.OptionsColumn.ReadOnly = true;
            this.CombustiblegridColumn.Visible = true;
            this.CombustiblegridColumn.VisibleIndex = 13;
            this.CombustiblegridColumn.Width = 111;
            // 
            // BasegridColumn
            // 
            this.BasegridColumn.Caption = "Base Iva";
            this.BasegridColumn.DisplayFormat.FormatString = "c2";
            this.BasegridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.BasegridColumn.FieldName = "BaseIva";
            this.BasegridColumn.Name = "BasegridColumn";
            this.BasegridColumn.OptionsColumn.AllowEdit = false;
            this.BasegridColumn.OptionsColumn.ReadOnly = true;
            this.BasegridColumn.Visible = true;
            this.BasegridColumn.VisibleIndex = 17;
            // 
            // ImporteIVAgridColumn
            // 
            this.ImporteIVAgridColumn.Caption = "Importe IVA";
            this.ImporteIVAgridColumn.DisplayFormat.FormatString = "c2";
            this.ImporteIVAgridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ImporteIVAgridColumn.FieldName = "ImporteIVA";
            this.ImporteIVAgridColumn.Name = "ImporteIVAgridColumn";
            this.ImporteIVAgridColumn.OptionsColumn.AllowEdit = false;
            this.ImporteIVAgridColumn.OptionsColumn.ReadOnly = true;
            this.ImporteIVAgridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ImporteIVA", "{0:c2}")});
            this.ImporteIVAgridColumn.Visible = true;
            this.ImporteIVAgridColumn.VisibleIndex = 18;
            this.ImporteIVAgridColumn.Width = 119;
            // 
            // TasagridColumn
            // 
            this.TasagridColumn.Caption = "Tasa";
            this.TasagridColumn.DisplayFormat.FormatString = "c2";
            this.TasagridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TasagridColumn.FieldName = "Tasa";
            this.TasagridColumn.Name = "TasagridColumn";
            this.TasagridColumn.OptionsColumn.AllowEdit = false;
            this.TasagridColumn.OptionsColumn.ReadOnly = true;
            this.TasagridColumn.Visible = true;
            this.TasagridColumn.VisibleIndex = 19;
            // 
            // ImpuestogridColumn
            // 
            this.ImpuestogridColumn.Caption = "Impuesto IVA";
            this.ImpuestogridColumn.FieldName = "Impuesto";
            this.ImpuestogridColumn.Name = "ImpuestogridColumn";
            this.ImpuestogridColumn.OptionsColumn.AllowEdit = false;
            this.ImpuestogridColumn.OptionsColumn.ReadOnly = true;
            this.ImpuestogridColumn.Visible = true;
            this.ImpuestogridColumn.VisibleIndex = 20;
            // 
            // STATUSgridColumn
            // 
            this.STATUSgridColumn.Caption = "STATUS";
            this.STATUSgridColumn.FieldName = "Vigente";
            this.STATUSgridColumn.Name = "STATUSgridColumn";
            this.STATUSgridColumn.OptionsColumn.AllowEdit = false;
            this.STATUSgridColumn.OptionsColumn.ReadOnly = true;
            this.STATUSgridColumn.Visible = true;
            this.STATUSgridColumn.VisibleIndex = 21;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.ExcelbarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.SearchbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Herramientas";
            // 
            // ExcelbarButtonItem
            // 
            this.ExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExcelbarButtonItem.Id = 9;
            this.ExcelbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._2;
            this.ExcelbarButtonItem.Name = "ExcelbarButtonItem";
            toolTipTitleItem1.Text = "Exportar a Excel";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Exporta la tabla actual a un archivo de excel, segun la ruta indicada.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "Fabrikam Soft";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.ExcelbarButtonItem.SuperTip = superToolTip1;
            this.ExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExcelbarButtonItem_ItemClick);
            // 
            // SearchbarButtonItem
            // 
            this.SearchbarButtonItem.Caption = "Buscar";
            this.SearchbarButtonItem.Id = 10;
            this.SearchbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources._4;
            this.SearchbarButtonItem.Name = "SearchbarButtonItem";
            toolTipTitleItem3.Text = "Buscar";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Habre la barra de busqueda.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "Fabrikam Soft";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.SearchbarButtonItem.SuperTip = superToolTip2;
            this.SearchbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SearchbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.ReportgridControl);
            this.layoutControl1.Controls.Add(this.SearchsimpleButton);
            this.layoutControl1.Controls.Add(this.RFCtextEdit);
            this.layoutControl1.Controls.Add(this.EnddateEdit);
            this.layoutControl1.Controls.Add(this.InitialdateEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(279, 425, 650, 400);
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 438);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // SearchsimpleButton
            // 
            this.SearchsimpleButton.Location = new System.Drawing.Point(564, 12);
            this.SearchsimpleButton.Name = "SearchsimpleButton";
            this.SearchsimpleButton.Size = new System.Drawing.Size(108, 22);
            this.SearchsimpleButton.StyleController = this.layoutControl1;
            this.SearchsimpleButton.TabIndex = 7;
            this.SearchsimpleButton.Text = "Buscar";
            this.SearchsimpleButton.Click += new System.EventHandler(this.SearchsimpleButton_Click);
            // 
            // RFCtextEdit
            // 
            this.RFCtextEdit.Location = new System.Drawing.Point(398, 12);
            this.RFCtextEdit.MenuManager = this.RibbonControl;
            this.RFCtextEdit.Name = "RFCtextEdit";
            this.RFCtextEdit.Properties.Mask.BeepOnError = true;
            this.RFCtextEdit.Properties.Mask.EditMask = "[A-Z,Ñ,&]{3,4}[0-9]{2}[0-1][0-9][0-3][0-9][A-Z,0-9]?[A-Z,0-9]?[0-9,A-Z]?";
            this.RFCtextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.RFCtextEdit.Properties.Mask.ShowPlaceHolders = false;
            this.RFCtextEdit.Size = new System.Drawing.Size(162, 20);
            this.RFCtextEdit.StyleController = this.layoutControl1;
            this.RFCtextEdit.TabIndex = 6;
            // 
            // EnddateEdit
            // 
            this.EnddateEdit.EditValue = null;
            this.EnddateEdit.Location = new System.Drawing.Point(244, 12);
            this.EnddateEdit.MenuManager = this.RibbonControl;
            this.EnddateEdit.Name = "EnddateEdit";
            this.EnddateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EnddateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EnddateEdit.Size = new System.Drawing.Size(88, 20);
            this.EnddateEdit.StyleController = this.layoutControl1;
            this.EnddateEdit.TabIndex = 5;
            // 
            // InitialdateEdit
            // 
            this.InitialdateEdit.EditValue = null;
            this.InitialdateEdit.Location = new System.Drawing.Point(74, 12);
            this.InitialdateEdit.MenuManager = this.RibbonControl;
            this.InitialdateEdit.Name = "InitialdateEdit";
            this.InitialdateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InitialdateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InitialdateEdit.Size = new System.Drawing.Size(104, 20);
            this.InitialdateEdit.StyleController = this.layoutControl1;
            this.InitialdateEdit.TabIndex = 4;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.layoutControlItem3,
            this.layoutControlItem4,
            this.layoutControlItem5,
            this.emptySpaceItem2});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 438);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.InitialdateEdit;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(170, 26);
            this.layoutControlItem1.Text = "Fecha Inicial";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(59, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.EnddateEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(170, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(154, 26);
            this.layoutControlItem2.Text = "Fecha Final";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(59, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.RFCtextEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(324, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(228, 26);
            this.layoutControlItem3.Text = "RFC";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(59, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.SearchsimpleButton;
            this.layoutControlItem4.Location = new System.Drawing.Point(552, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(112, 26);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.ReportgridControl;
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 26);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(770, 392);
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextVisible = false;
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(664, 0);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(106, 26);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // RazonSocialEmisorgridColumn
            // 
            this.RazonSocialEmisorgridColumn.Caption = "Nombre del Emisor";
            this.RazonSocialEmisorgridColumn.FieldName = "RazonSocialEmisorSAT";
            this.RazonSocialEmisorgridColumn.Name = "RazonSocialEmisorgridColumn";
            this.RazonSocialEmisorgridColumn.Visible = true;
            this.RazonSocialEmisorgridColumn.VisibleIndex = 1;
            this.RazonSocialEmisorgridColumn.Width = 99;
            // 
            // RFCEmisorgridColumn
            // 
            this.RFCEmisorgridColumn.Caption = "RFC Emisor";
            this.RFCEmisorgridColumn.FieldName = "RFCEmisorSAT";
            this.RFCEmisorgridColumn.Name = "RFCEmisorgridColumn";
            this.RFCEmisorgridColumn.Visible = true;
            this.RFCEmisorgridColumn.VisibleIndex = 2;
            // 
            // TipoOperaciongridColumn
            // 
            this.TipoOperaciongridColumn.Caption = "Tipo de Operacion";
            this.TipoOperaciongridColumn.FieldName = "TipoOperacion";
            this.TipoOperaciongridColumn.Name = "TipoOperaciongridColumn";
            this.TipoOperaciongridColumn.Visible = true;
            this.TipoOperaciongridColumn.VisibleIndex = 5;
            this.TipoOperaciongridColumn.Width = 99;
            // 
            // ClaveEstaciongridColumn
            // 
            this.ClaveEstaciongridColumn.Caption = "Clave de la Estacion";
            this.ClaveEstaciongridColumn.FieldName = "ClaveEstacion";
            this.ClaveEstaciongridColumn.Name = "ClaveEstaciongridColumn";
            this.ClaveEstaciongridColumn.Visible = true;
            this.ClaveEstaciongridColumn.VisibleIndex = 7;
            this.ClaveEstaciongridColumn.Width = 115;
            // 
            // FolioOperaciongridColumn
            // 
            this.FolioOperaciongridColumn.Caption = "Folio de Operacion";
            this.FolioOperaciongridColumn.FieldName = "FolioOperacion";
            this.FolioOperaciongridColumn.Name = "FolioOperaciongridColumn";
            this.FolioOperaciongridColumn.Visible = true;
            this.FolioOperaciongridColumn.VisibleIndex = 6;
            this.FolioOperaciongridColumn.Width = 103;
            // 
            // ConceptogridColumn
            // 
            this.ConceptogridColumn.Caption = "Concepto";
            this.ConceptogridColumn.FieldName = "Concepto";
            this.ConceptogridColumn.Name = "ConceptogridColumn";
            this.ConceptogridColumn.Visible = true;
            this.ConceptogridColumn.VisibleIndex = 12;
            // 
            // ImporteIEPSgridColumn
            // 
            this.ImporteIEPSgridColumn.Caption = "Importe IEPS";
            this.ImporteIEPSgridColumn.Name = "ImporteIEPSgridColumn";
            // 
            // TasaIEPSgridColumn
            // 
            this.TasaIEPSgridColumn.Caption = "Tasa IEPS";
            this.TasaIEPSgridColumn.Name = "TasaIEPSgridColumn";
            // 
            // ImpuestoIEPSgridColumn
            // 
            this.ImpuestoIEPSgridColumn.Caption = "Impuesto IEPS";
            this.ImpuestoIEPSgridColumn.Name = "ImpuestoIEPSgridColumn";
            // 
            // xANC670010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.DescripcionFormulario = "Reporte de Egresos de EvveTra, desglosa los conceptos de los comprobantes egreso asi como el nodo de monedero electronico en caso de existir. ";
            this.FechaCreacionFormulario = new System.DateTime(2019, 7, 25, 0, 0, 0, 0);
            this.KeyPreview = true;
            this.Name = "xANC670010";
            this.ProgramadorAutor = "Autor Ejemplo";
            this.Text = "Reporte Egresos EvveTra";
            this.Load += new System.EventHandler(this.xANC670010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReportgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.RFCtextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EnddateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialdateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialdateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraGrid.GridControl ReportgridControl;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraEditors.SimpleButton SearchsimpleButton;
        private DevExpress.XtraEditors.TextEdit RFCtextEdit;
        private DevExpress.XtraEditors.DateEdit EnddateEdit;
        private DevExpress.XtraEditors.DateEdit InitialdateEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraBars.BarButtonItem ExcelbarButtonItem;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
        private DevExpress.XtraGrid.Columns.GridColumn FechagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ValorUnitariogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CantidadgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ClavegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FoliogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CombustiblegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn BasegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteIVAgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TasagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImpuestogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn STATUSgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn BaseIvaDETgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteIVADETgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TasaDETgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImpuestoDETgridColumn;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraBars.BarButtonItem SearchbarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoOperaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioOperaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ClaveEstaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ConceptogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteIEPSgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TasaIEPSgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImpuestoIEPSgridColumn;
    }
}
