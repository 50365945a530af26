namespace AuditaNET.Forms.Dalnolio
{
    partial class xANC730010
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC730010));
            DevExpress.XtraPivotGrid.PivotGridFormatRule pivotGridFormatRule1 = new DevExpress.XtraPivotGrid.PivotGridFormatRule();
            DevExpress.XtraEditors.FormatConditionRuleValue formatConditionRuleValue1 = new DevExpress.XtraEditors.FormatConditionRuleValue();
            DevExpress.XtraPivotGrid.FormatRuleTotalTypeSettings formatRuleTotalTypeSettings1 = new DevExpress.XtraPivotGrid.FormatRuleTotalTypeSettings();
            DevExpress.XtraPivotGrid.PivotGridGroup pivotGridGroup1 = new DevExpress.XtraPivotGrid.PivotGridGroup();
            this.Importe_Pagado = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Semaforo = new DevExpress.XtraPivotGrid.PivotGridField();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.TabControl = new DevExpress.XtraTab.XtraTabControl();
            this.NoDocumentoPagoTab = new DevExpress.XtraTab.XtraTabPage();
            this.pivotGridControl1 = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.Rfc_Receptor = new DevExpress.XtraPivotGrid.PivotGridField();
            this.No_Documento = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Serie_Pago = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Folio_Pago = new DevExpress.XtraPivotGrid.PivotGridField();
            this.UUID_Pago = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Rfc = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MontoPago = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MontoPagoSAT = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Importe_Pagado_SAT = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Recomendacion = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MesPago = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Diferencia = new DevExpress.XtraPivotGrid.PivotGridField();
            this.IsLayout = new DevExpress.XtraPivotGrid.PivotGridField();
            this.AnioPago = new DevExpress.XtraPivotGrid.PivotGridField();
            this.gridControl1 = new DevExpress.XtraGrid.GridControl();
            this.gridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.Rfc_ReceptorGC = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SATOLayout = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Semaforos = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ANIOPAGOLayout = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MESPAGOLayout = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NumeroDocumentoPago = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SeriePago = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioPago = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDPAGO = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEMISOR = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RECOMENDACIONES = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MontoPagoLayout = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportePagadoLayout = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SAT_MontoPago = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SAT_Importe_Pagado = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Diferencias = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ResumenGeneralTab = new DevExpress.XtraTab.XtraTabPage();
            this.pivotGridControl2 = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.Rfc_Empresa = new DevExpress.XtraPivotGrid.PivotGridField();
            this.SemaforoGeneral = new DevExpress.XtraPivotGrid.PivotGridField();
            this.NumeroDocumentos = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Porcentaje_Documentos = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ImportePagadoGeneral = new DevExpress.XtraPivotGrid.PivotGridField();
            this.PorcentajeMNImportado = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ImportePagadoSATGeneral = new DevExpress.XtraPivotGrid.PivotGridField();
            this.DiferenciaGeneral = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Empresa_O_SAT = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MesGeneral = new DevExpress.XtraPivotGrid.PivotGridField();
            this.AnioGeneral = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MontoPagoGeneral = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MontoPagoGeneralSAT = new DevExpress.XtraPivotGrid.PivotGridField();
            this.xtraTabPage2 = new DevExpress.XtraTab.XtraTabPage();
            this.pivotGridControl3 = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.Origen = new DevExpress.XtraPivotGrid.PivotGridField();
            this.RFCOrigen = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Mes = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Anio = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MontoPagoAnual = new DevExpress.XtraPivotGrid.PivotGridField();
            this.Cantidad = new DevExpress.XtraPivotGrid.PivotGridField();
            this.SemaforoAnual = new DevExpress.XtraPivotGrid.PivotGridField();
            this.panelControl2 = new DevExpress.XtraEditors.PanelControl();
            this.SearchButton = new DevExpress.XtraEditors.SimpleButton();
            this.dateEdit2 = new DevExpress.XtraEditors.DateEdit();
            this.label2 = new System.Windows.Forms.Label();
            this.dateEdit1 = new DevExpress.XtraEditors.DateEdit();
            this.label1 = new System.Windows.Forms.Label();
            this.aniolabel = new DevExpress.XtraEditors.LabelControl();
            this.aniotextedit = new DevExpress.XtraEditors.TextEdit();
            this.searchaniobutton = new DevExpress.XtraEditors.SimpleButton();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.CollapseBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
            this.gridControl2 = new DevExpress.XtraGrid.GridControl();
            this.gridView2 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.SemaforoGeneralEmpresa = new DevExpress.XtraGrid.Columns.GridColumn();
            this.NoDocumentoGeneral = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Porcentajes_Documentos_General = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImportesPagadosGeneral = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PorcentajeMNImportadoGeneral = new DevExpress.XtraGrid.Columns.GridColumn();
            this.Importe_Pagado_SAT_GENERAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DIFERENCIA_GENERAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EMPRESAOSAT = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MES_GENERAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ANIO_GENERAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MONTO_PAGO_GENERAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MONTO_PAGO_GENERAL_SAT = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFC_EMPRESA_General = new DevExpress.XtraGrid.Columns.GridColumn();
            this.gridControl3 = new DevExpress.XtraGrid.GridControl();
            this.gridView3 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.ORIGEN_ANUAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ANIO_Resumen = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MES_RESUMEN = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFC_ORIGEN = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SEMAFORO_ANUAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.CANTIDAD_ANUAL = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MONTO_PAGO_ANUAL = new DevExpress.XtraGrid.Columns.GridColumn();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.TabControl)).BeginInit();
            this.TabControl.SuspendLayout();
            this.NoDocumentoPagoTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pivotGridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).BeginInit();
            this.ResumenGeneralTab.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pivotGridControl2)).BeginInit();
            this.xtraTabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pivotGridControl3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).BeginInit();
            this.panelControl2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit2.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit1.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.aniotextedit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView3)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.CollapseBarButtonItem,
            this.barButtonItem1,
            this.barButtonItem2,
            this.barButtonItem3});
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(1342, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(1342, 894);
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
            // Importe_Pagado
            // 
            this.Importe_Pagado.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.Importe_Pagado.AreaIndex = 1;
            this.Importe_Pagado.CellFormat.FormatString = "C0";
            this.Importe_Pagado.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.Importe_Pagado.FieldName = "IMPORTE_PAGADO";
            this.Importe_Pagado.Name = "Importe_Pagado";
            this.Importe_Pagado.Width = 140;
            // 
            // Semaforo
            // 
            this.Semaforo.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Semaforo.AreaIndex = 2;
            this.Semaforo.FieldName = "SEMAFORO";
            this.Semaforo.Name = "Semaforo";
            this.Semaforo.SortBySummaryInfo.SummaryType = DevExpress.Data.PivotGrid.PivotSummaryType.Count;
            this.Semaforo.Width = 150;
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.TabControl);
            this.panelControl1.Controls.Add(this.panelControl2);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(1342, 894);
            this.panelControl1.TabIndex = 0;
            // 
            // TabControl
            // 
            this.TabControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TabControl.Location = new System.Drawing.Point(2, 39);
            this.TabControl.Name = "TabControl";
            this.TabControl.SelectedTabPage = this.NoDocumentoPagoTab;
            this.TabControl.Size = new System.Drawing.Size(1338, 853);
            this.TabControl.TabIndex = 1;
            this.TabControl.TabPages.AddRange(new DevExpress.XtraTab.XtraTabPage[] {
            this.NoDocumentoPagoTab,
            this.ResumenGeneralTab,
            this.xtraTabPage2});
            // 
            // NoDocumentoPagoTab
            // 
            this.NoDocumentoPagoTab.Controls.Add(this.pivotGridControl1);
            this.NoDocumentoPagoTab.Controls.Add(this.gridControl1);
            this.NoDocumentoPagoTab.Name = "NoDocumentoPagoTab";
            this.NoDocumentoPagoTab.Size = new System.Drawing.Size(1332, 825);
            this.NoDocumentoPagoTab.Text = "No Documento Pago";
            // 
            // pivotGridControl1
            // 
            this.pivotGridControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pivotGridControl1.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.Rfc_Receptor,
            this.No_Documento,
            this.Serie_Pago,
            this.Folio_Pago,
            this.UUID_Pago,
            this.Rfc,
            this.MontoPago,
            this.Importe_Pagado,
            this.MontoPagoSAT,
            this.Importe_Pagado_SAT,
            this.Semaforo,
            this.Recomendacion,
            this.MesPago,
            this.Diferencia,
            this.IsLayout,
            this.AnioPago});
            pivotGridFormatRule1.Measure = this.Importe_Pagado;
            pivotGridFormatRule1.Name = "Format0";
            formatConditionRuleValue1.Appearance.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
            formatConditionRuleValue1.Appearance.BackColor2 = System.Drawing.Color.FromArgb(((int)(((byte)(0)))), ((int)(((byte)(192)))), ((int)(((byte)(0)))));
            formatConditionRuleValue1.Appearance.Options.UseBackColor = true;
            formatConditionRuleValue1.Condition = DevExpress.XtraEditors.FormatCondition.Equal;
            formatConditionRuleValue1.Value1 = "VERDE / CONCILIADOS";
            pivotGridFormatRule1.Rule = formatConditionRuleValue1;
            pivotGridFormatRule1.Settings = formatRuleTotalTypeSettings1;
            this.pivotGridControl1.FormatRules.Add(pivotGridFormatRule1);
            pivotGridGroup1.Fields.Add(this.Semaforo);
            pivotGridGroup1.Hierarchy = null;
            pivotGridGroup1.ShowNewValues = true;
            this.pivotGridControl1.Groups.AddRange(new DevExpress.XtraPivotGrid.PivotGridGroup[] {
            pivotGridGroup1});
            this.pivotGridControl1.Location = new System.Drawing.Point(0, 0);
            this.pivotGridControl1.Name = "pivotGridControl1";
            this.pivotGridControl1.OptionsChartDataSource.FieldValuesProvideMode = DevExpress.XtraPivotGrid.PivotChartFieldValuesProvideMode.DisplayText;
            this.pivotGridControl1.OptionsOLAP.SortByCustomFieldValueDisplayText = true;
            this.pivotGridControl1.Size = new System.Drawing.Size(1332, 825);
            this.pivotGridControl1.TabIndex = 0;
            this.pivotGridControl1.FieldValueDisplayText += new DevExpress.XtraPivotGrid.PivotFieldDisplayTextEventHandler(this.pivotGridControl1_FieldValueDisplayText);
            // 
            // Rfc_Receptor
            // 
            this.Rfc_Receptor.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Rfc_Receptor.AreaIndex = 0;
            this.Rfc_Receptor.FieldName = "EMPRESA";
            this.Rfc_Receptor.Name = "Rfc_Receptor";
            // 
            // No_Documento
            // 
            this.No_Documento.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.No_Documento.AreaIndex = 5;
            this.No_Documento.FieldName = "NO_DOCUMENTO";
            this.No_Documento.Name = "No_Documento";
            this.No_Documento.SummaryDisplayType = DevExpress.Data.PivotGrid.PivotSummaryDisplayType.Index;
            this.No_Documento.SummaryType = DevExpress.Data.PivotGrid.PivotSummaryType.Count;
            this.No_Documento.Width = 125;
            // 
            // Serie_Pago
            // 
            this.Serie_Pago.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Serie_Pago.AreaIndex = 6;
            this.Serie_Pago.FieldName = "SERIE_PAGO";
            this.Serie_Pago.Name = "Serie_Pago";
            this.Serie_Pago.Visible = false;
            this.Serie_Pago.Width = 110;
            // 
            // Folio_Pago
            // 
            this.Folio_Pago.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Folio_Pago.AreaIndex = 6;
            this.Folio_Pago.FieldName = "FOLIO_PAGO";
            this.Folio_Pago.Name = "Folio_Pago";
            this.Folio_Pago.Visible = false;
            this.Folio_Pago.Width = 110;
            // 
            // UUID_Pago
            // 
            this.UUID_Pago.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.UUID_Pago.AreaIndex = 6;
            this.UUID_Pago.FieldName = "UUID_PAGO";
            this.UUID_Pago.Name = "UUID_Pago";
            // 
            // Rfc
            // 
            this.Rfc.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Rfc.AreaIndex = 7;
            this.Rfc.FieldName = "RFC";
            this.Rfc.Name = "Rfc";
            // 
            // MontoPago
            // 
            this.MontoPago.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.MontoPago.AreaIndex = 0;
            this.MontoPago.CellFormat.FormatString = "C0";
            this.MontoPago.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoPago.FieldName = "MONTOPAGO";
            this.MontoPago.Name = "MontoPago";
            // 
            // MontoPagoSAT
            // 
            this.MontoPagoSAT.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.MontoPagoSAT.AreaIndex = 2;
            this.MontoPagoSAT.CellFormat.FormatString = "C0";
            this.MontoPagoSAT.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoPagoSAT.FieldName = "MONTOPAGOSAT";
            this.MontoPagoSAT.Name = "MontoPagoSAT";
            // 
            // Importe_Pagado_SAT
            // 
            this.Importe_Pagado_SAT.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.Importe_Pagado_SAT.AreaIndex = 3;
            this.Importe_Pagado_SAT.CellFormat.FormatString = "C0";
            this.Importe_Pagado_SAT.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.Importe_Pagado_SAT.FieldName = "IMPORTE_PAGADOSAT";
            this.Importe_Pagado_SAT.Name = "Importe_Pagado_SAT";
            this.Importe_Pagado_SAT.Width = 140;
            // 
            // Recomendacion
            // 
            this.Recomendacion.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Recomendacion.AreaIndex = 8;
            this.Recomendacion.FieldName = "RECOMENDACION";
            this.Recomendacion.Name = "Recomendacion";
            // 
            // MesPago
            // 
            this.MesPago.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MesPago.AreaIndex = 4;
            this.MesPago.FieldName = "MES_PAGO";
            this.MesPago.Name = "MesPago";
            // 
            // Diferencia
            // 
            this.Diferencia.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.Diferencia.AreaIndex = 4;
            this.Diferencia.CellFormat.FormatString = "C0";
            this.Diferencia.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.Diferencia.FieldName = "DIFERENCIA";
            this.Diferencia.Name = "Diferencia";
            this.Diferencia.Width = 120;
            // 
            // IsLayout
            // 
            this.IsLayout.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.IsLayout.AreaIndex = 1;
            this.IsLayout.FieldName = "IS_LAYOUT";
            this.IsLayout.Name = "IsLayout";
            // 
            // AnioPago
            // 
            this.AnioPago.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.AnioPago.AreaIndex = 3;
            this.AnioPago.FieldName = "ANIOPAGO";
            this.AnioPago.Name = "AnioPago";
            // 
            // gridControl1
            // 
            this.gridControl1.Location = new System.Drawing.Point(996, 3);
            this.gridControl1.MainView = this.gridView1;
            this.gridControl1.MenuManager = this.RibbonControl;
            this.gridControl1.Name = "gridControl1";
            this.gridControl1.Size = new System.Drawing.Size(331, 194);
            this.gridControl1.TabIndex = 1;
            this.gridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView1});
            this.gridControl1.Visible = false;
            // 
            // gridView1
            // 
            this.gridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.Rfc_ReceptorGC,
            this.SATOLayout,
            this.Semaforos,
            this.ANIOPAGOLayout,
            this.MESPAGOLayout,
            this.NumeroDocumentoPago,
            this.SeriePago,
            this.FolioPago,
            this.UUIDPAGO,
            this.RFCEMISOR,
            this.RECOMENDACIONES,
            this.MontoPagoLayout,
            this.ImportePagadoLayout,
            this.SAT_MontoPago,
            this.SAT_Importe_Pagado,
            this.Diferencias});
            this.gridView1.GridControl = this.gridControl1;
            this.gridView1.Name = "gridView1";
            this.gridView1.OptionsPrint.ExpandAllDetails = true;
            this.gridView1.OptionsPrint.PrintDetails = true;
            this.gridView1.OptionsPrint.PrintFilterInfo = true;
            this.gridView1.OptionsPrint.PrintFooter = false;
            this.gridView1.OptionsPrint.PrintGroupFooter = false;
            this.gridView1.OptionsPrint.PrintPreview = true;
            this.gridView1.OptionsPrint.UsePrintStyles = false;
            this.gridView1.OptionsView.BestFitMode = DevExpress.XtraGrid.Views.Grid.GridBestFitMode.Fast;
            this.gridView1.OptionsView.ColumnAutoWidth = false;
            this.gridView1.OptionsView.EnableAppearanceEvenRow = true;
            this.gridView1.OptionsView.EnableAppearanceOddRow = true;
            this.gridView1.OptionsView.ShowFooter = true;
            // 
            // Rfc_ReceptorGC
            // 
            this.Rfc_ReceptorGC.Caption = "EMPRESA";
            this.Rfc_ReceptorGC.FieldName = "EMPRESA";
            this.Rfc_ReceptorGC.Name = "Rfc_ReceptorGC";
            this.Rfc_ReceptorGC.Visible = true;
            this.Rfc_ReceptorGC.VisibleIndex = 1;
            // 
            // SATOLayout
            // 
            this.SATOLayout.Caption = "IS_LAYOUT";
            this.SATOLayout.FieldName = "IS_LAYOUT";
            this.SATOLayout.Name = "SATOLayout";
            this.SATOLayout.Visible = true;
            this.SATOLayout.VisibleIndex = 2;
            // 
            // Semaforos
            // 
            this.Semaforos.Caption = "SEMAFORO";
            this.Semaforos.FieldName = "SEMAFORO";
            this.Semaforos.Name = "Semaforos";
            this.Semaforos.Visible = true;
            this.Semaforos.VisibleIndex = 3;
            // 
            // ANIOPAGOLayout
            // 
            this.ANIOPAGOLayout.Caption = "ANIOPAGO";
            this.ANIOPAGOLayout.FieldName = "ANIOPAGO";
            this.ANIOPAGOLayout.Name = "ANIOPAGOLayout";
            this.ANIOPAGOLayout.Visible = true;
            this.ANIOPAGOLayout.VisibleIndex = 4;
            // 
            // MESPAGOLayout
            // 
            this.MESPAGOLayout.Caption = "MES_PAGO";
            this.MESPAGOLayout.FieldName = "MES_PAGO";
            this.MESPAGOLayout.Name = "MESPAGOLayout";
            this.MESPAGOLayout.Visible = true;
            this.MESPAGOLayout.VisibleIndex = 5;
            // 
            // NumeroDocumentoPago
            // 
            this.NumeroDocumentoPago.Caption = "NO_DOCUMENTO";
            this.NumeroDocumentoPago.FieldName = "NO_DOCUMENTO";
            this.NumeroDocumentoPago.Name = "NumeroDocumentoPago";
            this.NumeroDocumentoPago.Visible = true;
            this.NumeroDocumentoPago.VisibleIndex = 6;
            // 
            // SeriePago
            // 
            this.SeriePago.Caption = "SERIE_PAGO";
            this.SeriePago.FieldName = "SERIE_PAGO";
            this.SeriePago.Name = "SeriePago";
            this.SeriePago.Visible = true;
            this.SeriePago.VisibleIndex = 7;
            // 
            // FolioPago
            // 
            this.FolioPago.Caption = "FOLIO_PAGO";
            this.FolioPago.FieldName = "FOLIO_PAGO";
            this.FolioPago.Name = "FolioPago";
            this.FolioPago.Visible = true;
            this.FolioPago.VisibleIndex = 8;
            // 
            // UUIDPAGO
            // 
            this.UUIDPAGO.Caption = "UUID_PAGO";
            this.UUIDPAGO.FieldName = "UUID_PAGO";
            this.UUIDPAGO.Name = "UUIDPAGO";
            this.UUIDPAGO.Visible = true;
            this.UUIDPAGO.VisibleIndex = 9;
            // 
            // RFCEMISOR
            // 
            this.RFCEMISOR.Caption = "RFC";
            this.RFCEMISOR.FieldName = "RFC";
            this.RFCEMISOR.Name = "RFCEMISOR";
            this.RFCEMISOR.Visible = true;
            this.RFCEMISOR.VisibleIndex = 10;
            // 
            // RECOMENDACIONES
            // 
            this.RECOMENDACIONES.Caption = "RECOMENDACION";
            this.RECOMENDACIONES.FieldName = "RECOMENDACION";
            this.RECOMENDACIONES.Name = "RECOMENDACIONES";
            this.RECOMENDACIONES.Visible = true;
            this.RECOMENDACIONES.VisibleIndex = 11;
            // 
            // MontoPagoLayout
            // 
            this.MontoPagoLayout.Caption = "MONTOPAGO";
            this.MontoPagoLayout.DisplayFormat.FormatString = "C0";
            this.MontoPagoLayout.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoPagoLayout.FieldName = "MONTOPAGO";
            this.MontoPagoLayout.Name = "MontoPagoLayout";
            this.MontoPagoLayout.Visible = true;
            this.MontoPagoLayout.VisibleIndex = 12;
            // 
            // ImportePagadoLayout
            // 
            this.ImportePagadoLayout.Caption = "IMPORTE_PAGADO";
            this.ImportePagadoLayout.DisplayFormat.FormatString = "C0";
            this.ImportePagadoLayout.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ImportePagadoLayout.FieldName = "IMPORTE_PAGADO";
            this.ImportePagadoLayout.Name = "ImportePagadoLayout";
            this.ImportePagadoLayout.Visible = true;
            this.ImportePagadoLayout.VisibleIndex = 13;
            // 
            // SAT_MontoPago
            // 
            this.SAT_MontoPago.Caption = "MONTOPAGOSAT";
            this.SAT_MontoPago.DisplayFormat.FormatString = "C0";
            this.SAT_MontoPago.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SAT_MontoPago.FieldName = "MONTOPAGOSAT";
            this.SAT_MontoPago.Name = "SAT_MontoPago";
            this.SAT_MontoPago.Visible = true;
            this.SAT_MontoPago.VisibleIndex = 14;
            // 
            // SAT_Importe_Pagado
            // 
            this.SAT_Importe_Pagado.Caption = "IMPORTE_PAGADOSAT";
            this.SAT_Importe_Pagado.DisplayFormat.FormatString = "C0";
            this.SAT_Importe_Pagado.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SAT_Importe_Pagado.FieldName = "IMPORTE_PAGADOSAT";
            this.SAT_Importe_Pagado.Name = "SAT_Importe_Pagado";
            this.SAT_Importe_Pagado.Visible = true;
            this.SAT_Importe_Pagado.VisibleIndex = 15;
            // 
            // Diferencias
            // 
            this.Diferencias.Caption = "DIFERENCIA";
            this.Diferencias.DisplayFormat.FormatString = "C0";
            this.Diferencias.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.Diferencias.FieldName = "DIFERENCIA";
            this.Diferencias.Name = "Diferencias";
            this.Diferencias.Visible = true;
            this.Diferencias.VisibleIndex = 16;
            // 
            // ResumenGeneralTab
            // 
            this.ResumenGeneralTab.Controls.Add(this.pivotGridControl2);
            this.ResumenGeneralTab.Controls.Add(this.gridControl2);
            this.ResumenGeneralTab.Name = "ResumenGeneralTab";
            this.ResumenGeneralTab.Size = new System.Drawing.Size(1332, 825);
            this.ResumenGeneralTab.Text = "Resumen General";
            // 
            // pivotGridControl2
            // 
            this.pivotGridControl2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pivotGridControl2.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.Rfc_Empresa,
            this.SemaforoGeneral,
            this.NumeroDocumentos,
            this.Porcentaje_Documentos,
            this.ImportePagadoGeneral,
            this.PorcentajeMNImportado,
            this.ImportePagadoSATGeneral,
            this.DiferenciaGeneral,
            this.Empresa_O_SAT,
            this.MesGeneral,
            this.AnioGeneral,
            this.MontoPagoGeneral,
            this.MontoPagoGeneralSAT});
            this.pivotGridControl2.Location = new System.Drawing.Point(0, 0);
            this.pivotGridControl2.Name = "pivotGridControl2";
            this.pivotGridControl2.Size = new System.Drawing.Size(1332, 825);
            this.pivotGridControl2.TabIndex = 0;
            // 
            // Rfc_Empresa
            // 
            this.Rfc_Empresa.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Rfc_Empresa.AreaIndex = 0;
            this.Rfc_Empresa.FieldName = "EMPRESA";
            this.Rfc_Empresa.Name = "Rfc_Empresa";
            // 
            // SemaforoGeneral
            // 
            this.SemaforoGeneral.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.SemaforoGeneral.AreaIndex = 4;
            this.SemaforoGeneral.FieldName = "SEMAFORO_GENERAL";
            this.SemaforoGeneral.Name = "SemaforoGeneral";
            this.SemaforoGeneral.Width = 225;
            // 
            // NumeroDocumentos
            // 
            this.NumeroDocumentos.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.NumeroDocumentos.AreaIndex = 0;
            this.NumeroDocumentos.FieldName = "NUMERO_DOCUMENTOS";
            this.NumeroDocumentos.Name = "NumeroDocumentos";
            this.NumeroDocumentos.Width = 131;
            // 
            // Porcentaje_Documentos
            // 
            this.Porcentaje_Documentos.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.Porcentaje_Documentos.AreaIndex = 1;
            this.Porcentaje_Documentos.CellFormat.FormatString = "P0";
            this.Porcentaje_Documentos.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.Porcentaje_Documentos.FieldName = "%_DOCUMENTOS";
            this.Porcentaje_Documentos.Name = "Porcentaje_Documentos";
            this.Porcentaje_Documentos.Width = 115;
            // 
            // ImportePagadoGeneral
            // 
            this.ImportePagadoGeneral.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.ImportePagadoGeneral.AreaIndex = 3;
            this.ImportePagadoGeneral.CellFormat.FormatString = "C0";
            this.ImportePagadoGeneral.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ImportePagadoGeneral.FieldName = "IMPORTE_PAGADO_MN_GENERAL";
            this.ImportePagadoGeneral.Name = "ImportePagadoGeneral";
            this.ImportePagadoGeneral.Width = 182;
            // 
            // PorcentajeMNImportado
            // 
            this.PorcentajeMNImportado.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.PorcentajeMNImportado.AreaIndex = 4;
            this.PorcentajeMNImportado.CellFormat.FormatString = "P0";
            this.PorcentajeMNImportado.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.PorcentajeMNImportado.FieldName = "%_IMPORTE_MN";
            this.PorcentajeMNImportado.Name = "PorcentajeMNImportado";
            // 
            // ImportePagadoSATGeneral
            // 
            this.ImportePagadoSATGeneral.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.ImportePagadoSATGeneral.AreaIndex = 6;
            this.ImportePagadoSATGeneral.CellFormat.FormatString = "C0";
            this.ImportePagadoSATGeneral.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ImportePagadoSATGeneral.FieldName = "IMPORTE_PAGADO_SAT_MN_GENERAL";
            this.ImportePagadoSATGeneral.Name = "ImportePagadoSATGeneral";
            this.ImportePagadoSATGeneral.Width = 204;
            // 
            // DiferenciaGeneral
            // 
            this.DiferenciaGeneral.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.DiferenciaGeneral.AreaIndex = 7;
            this.DiferenciaGeneral.CellFormat.FormatString = "C0";
            this.DiferenciaGeneral.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.DiferenciaGeneral.FieldName = "DIFERENCIA_GENERAL";
            this.DiferenciaGeneral.Name = "DiferenciaGeneral";
            this.DiferenciaGeneral.Width = 156;
            // 
            // Empresa_O_SAT
            // 
            this.Empresa_O_SAT.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Empresa_O_SAT.AreaIndex = 1;
            this.Empresa_O_SAT.FieldName = "ISLAYOUT";
            this.Empresa_O_SAT.Name = "Empresa_O_SAT";
            // 
            // MesGeneral
            // 
            this.MesGeneral.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MesGeneral.AreaIndex = 3;
            this.MesGeneral.FieldName = "MES";
            this.MesGeneral.Name = "MesGeneral";
            // 
            // AnioGeneral
            // 
            this.AnioGeneral.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.AnioGeneral.AreaIndex = 2;
            this.AnioGeneral.FieldName = "ANIO";
            this.AnioGeneral.Name = "AnioGeneral";
            // 
            // MontoPagoGeneral
            // 
            this.MontoPagoGeneral.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.MontoPagoGeneral.AreaIndex = 2;
            this.MontoPagoGeneral.CellFormat.FormatString = "C0";
            this.MontoPagoGeneral.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoPagoGeneral.FieldName = "MONTO_PAGO_GENERAL";
            this.MontoPagoGeneral.Name = "MontoPagoGeneral";
            this.MontoPagoGeneral.Width = 137;
            // 
            // MontoPagoGeneralSAT
            // 
            this.MontoPagoGeneralSAT.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.MontoPagoGeneralSAT.AreaIndex = 5;
            this.MontoPagoGeneralSAT.CellFormat.FormatString = "C0";
            this.MontoPagoGeneralSAT.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoPagoGeneralSAT.FieldName = "MONTO_PAGO_GENERAL_SAT";
            this.MontoPagoGeneralSAT.Name = "MontoPagoGeneralSAT";
            this.MontoPagoGeneralSAT.Width = 162;
            // 
            // xtraTabPage2
            // 
            this.xtraTabPage2.Controls.Add(this.pivotGridControl3);
            this.xtraTabPage2.Controls.Add(this.gridControl3);
            this.xtraTabPage2.Name = "xtraTabPage2";
            this.xtraTabPage2.Size = new System.Drawing.Size(1332, 825);
            this.xtraTabPage2.Text = "Resumen Anual Pagos";
            // 
            // pivotGridControl3
            // 
            this.pivotGridControl3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pivotGridControl3.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.Origen,
            this.RFCOrigen,
            this.Mes,
            this.Anio,
            this.MontoPagoAnual,
            this.Cantidad,
            this.SemaforoAnual});
            this.pivotGridControl3.Location = new System.Drawing.Point(0, 0);
            this.pivotGridControl3.Name = "pivotGridControl3";
            this.pivotGridControl3.OptionsView.ShowColumnGrandTotalHeader = false;
            this.pivotGridControl3.OptionsView.ShowColumnGrandTotals = false;
            this.pivotGridControl3.OptionsView.ShowColumnTotals = false;
            this.pivotGridControl3.Size = new System.Drawing.Size(1332, 825);
            this.pivotGridControl3.TabIndex = 0;
            // 
            // Origen
            // 
            this.Origen.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.Origen.AreaIndex = 1;
            this.Origen.FieldName = "ORIGEN";
            this.Origen.Name = "Origen";
            // 
            // RFCOrigen
            // 
            this.RFCOrigen.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.RFCOrigen.AreaIndex = 0;
            this.RFCOrigen.FieldName = "RFC";
            this.RFCOrigen.Name = "RFCOrigen";
            // 
            // Mes
            // 
            this.Mes.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.Mes.AreaIndex = 1;
            this.Mes.FieldName = "MES";
            this.Mes.Name = "Mes";
            // 
            // Anio
            // 
            this.Anio.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.Anio.AreaIndex = 0;
            this.Anio.FieldName = "ANIO";
            this.Anio.Name = "Anio";
            // 
            // MontoPagoAnual
            // 
            this.MontoPagoAnual.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.MontoPagoAnual.AreaIndex = 1;
            this.MontoPagoAnual.CellFormat.FormatString = "C0";
            this.MontoPagoAnual.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MontoPagoAnual.FieldName = "MONTOPAGO";
            this.MontoPagoAnual.Name = "MontoPagoAnual";
            // 
            // Cantidad
            // 
            this.Cantidad.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.Cantidad.AreaIndex = 0;
            this.Cantidad.FieldName = "CANTIDAD";
            this.Cantidad.Name = "Cantidad";
            // 
            // SemaforoAnual
            // 
            this.SemaforoAnual.Area = DevExpress.XtraPivotGrid.PivotArea.ColumnArea;
            this.SemaforoAnual.AreaIndex = 2;
            this.SemaforoAnual.FieldName = "SEMAFOROANUAL";
            this.SemaforoAnual.Name = "SemaforoAnual";
            // 
            // panelControl2
            // 
            this.panelControl2.Controls.Add(this.SearchButton);
            this.panelControl2.Controls.Add(this.dateEdit2);
            this.panelControl2.Controls.Add(this.label2);
            this.panelControl2.Controls.Add(this.dateEdit1);
            this.panelControl2.Controls.Add(this.label1);
            this.panelControl2.Controls.Add(this.aniolabel);
            this.panelControl2.Controls.Add(this.aniotextedit);
            this.panelControl2.Controls.Add(this.searchaniobutton);
            this.panelControl2.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl2.Location = new System.Drawing.Point(2, 2);
            this.panelControl2.Name = "panelControl2";
            this.panelControl2.Size = new System.Drawing.Size(1338, 37);
            this.panelControl2.TabIndex = 0;
            // 
            // SearchButton
            // 
            this.SearchButton.Location = new System.Drawing.Point(450, 5);
            this.SearchButton.Name = "SearchButton";
            this.SearchButton.Size = new System.Drawing.Size(94, 23);
            this.SearchButton.TabIndex = 4;
            this.SearchButton.Text = "Buscar";
            this.SearchButton.Click += new System.EventHandler(this.SearchButton_Click);
            // 
            // dateEdit2
            // 
            this.dateEdit2.EditValue = null;
            this.dateEdit2.Location = new System.Drawing.Point(306, 7);
            this.dateEdit2.MenuManager = this.RibbonControl;
            this.dateEdit2.Name = "dateEdit2";
            this.dateEdit2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.dateEdit2.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.dateEdit2.Size = new System.Drawing.Size(125, 20);
            this.dateEdit2.TabIndex = 3;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(239, 10);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(61, 13);
            this.label2.TabIndex = 2;
            this.label2.Text = "Fecha Final";
            // 
            // dateEdit1
            // 
            this.dateEdit1.EditValue = null;
            this.dateEdit1.Location = new System.Drawing.Point(77, 7);
            this.dateEdit1.MenuManager = this.RibbonControl;
            this.dateEdit1.Name = "dateEdit1";
            this.dateEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.dateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.dateEdit1.Size = new System.Drawing.Size(125, 20);
            this.dateEdit1.TabIndex = 1;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(5, 10);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(66, 13);
            this.label1.TabIndex = 0;
            this.label1.Text = "Fecha Inicial";
            // 
            // aniolabel
            // 
            this.aniolabel.Location = new System.Drawing.Point(10, 10);
            this.aniolabel.Name = "aniolabel";
            this.aniolabel.Size = new System.Drawing.Size(22, 13);
            this.aniolabel.TabIndex = 5;
            this.aniolabel.Text = "AÑO";
            this.aniolabel.Visible = false;
            // 
            // aniotextedit
            // 
            this.aniotextedit.Location = new System.Drawing.Point(38, 7);
            this.aniotextedit.MenuManager = this.RibbonControl;
            this.aniotextedit.Name = "aniotextedit";
            this.aniotextedit.Size = new System.Drawing.Size(100, 20);
            this.aniotextedit.TabIndex = 6;
            this.aniotextedit.Visible = false;
            // 
            // searchaniobutton
            // 
            this.searchaniobutton.Location = new System.Drawing.Point(158, 5);
            this.searchaniobutton.Name = "searchaniobutton";
            this.searchaniobutton.Size = new System.Drawing.Size(75, 23);
            this.searchaniobutton.TabIndex = 7;
            this.searchaniobutton.Text = "Buscar";
            this.searchaniobutton.Visible = false;
            this.searchaniobutton.Click += new System.EventHandler(this.searchaniobutton_Click);
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Cubo de Datos";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.CollapseBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem2);
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem3);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Principal";
            // 
            // CollapseBarButtonItem
            // 
            this.CollapseBarButtonItem.Caption = "Colapsar";
            this.CollapseBarButtonItem.Id = 9;
            this.CollapseBarButtonItem.ImageOptions.ImageUri.Uri = "Squeeze";
            this.CollapseBarButtonItem.Name = "CollapseBarButtonItem";
            this.CollapseBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CollapseBarButtonItem_ItemClick);
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "Expandir";
            this.barButtonItem1.Id = 10;
            this.barButtonItem1.ImageOptions.ImageUri.Uri = "Stretch";
            this.barButtonItem1.Name = "barButtonItem1";
            this.barButtonItem1.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem1_ItemClick);
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Exportar a Excel";
            this.barButtonItem2.Id = 11;
            this.barButtonItem2.ImageOptions.ImageUri.Uri = "SendXLS";
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem2_ItemClick);
            // 
            // barButtonItem3
            // 
            this.barButtonItem3.Caption = "Exportacion Lineal";
            this.barButtonItem3.Id = 12;
            this.barButtonItem3.ImageOptions.ImageUri.Uri = "ExportToXLS";
            this.barButtonItem3.Name = "barButtonItem3";
            this.barButtonItem3.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem3_ItemClick);
            // 
            // gridControl2
            // 
            this.gridControl2.Location = new System.Drawing.Point(929, 3);
            this.gridControl2.MainView = this.gridView2;
            this.gridControl2.MenuManager = this.RibbonControl;
            this.gridControl2.Name = "gridControl2";
            this.gridControl2.Size = new System.Drawing.Size(400, 200);
            this.gridControl2.TabIndex = 1;
            this.gridControl2.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView2});
            this.gridControl2.Visible = false;
            // 
            // gridView2
            // 
            this.gridView2.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.RFC_EMPRESA_General,
            this.EMPRESAOSAT,
            this.ANIO_GENERAL,
            this.MES_GENERAL,
            this.SemaforoGeneralEmpresa,
            this.NoDocumentoGeneral,
            this.Porcentajes_Documentos_General,
            this.MONTO_PAGO_GENERAL,
            this.ImportesPagadosGeneral,
            this.PorcentajeMNImportadoGeneral,
            this.MONTO_PAGO_GENERAL_SAT,
            this.Importe_Pagado_SAT_GENERAL,
            this.DIFERENCIA_GENERAL});
            this.gridView2.GridControl = this.gridControl2;
            this.gridView2.Name = "gridView2";
            this.gridView2.OptionsPrint.ExpandAllDetails = true;
            this.gridView2.OptionsPrint.PrintDetails = true;
            this.gridView2.OptionsPrint.PrintFooter = false;
            this.gridView2.OptionsPrint.PrintGroupFooter = false;
            this.gridView2.OptionsPrint.PrintPreview = true;
            this.gridView2.OptionsPrint.UsePrintStyles = false;
            this.gridView2.OptionsView.BestFitMode = DevExpress.XtraGrid.Views.Grid.GridBestFitMode.Fast;
            this.gridView2.OptionsView.ColumnAutoWidth = false;
            this.gridView2.OptionsView.EnableAppearanceEvenRow = true;
            this.gridView2.OptionsView.EnableAppearanceOddRow = true;
            this.gridView2.OptionsView.ShowFooter = true;
            // 
            // SemaforoGeneralEmpresa
            // 
            this.SemaforoGeneralEmpresa.Caption = "SEMAFORO_GENERAL";
            this.SemaforoGeneralEmpresa.FieldName = "SEMAFORO_GENERAL";
            this.SemaforoGeneralEmpresa.Name = "SemaforoGeneralEmpresa";
            this.SemaforoGeneralEmpresa.Visible = true;
            this.SemaforoGeneralEmpresa.VisibleIndex = 5;
            // 
            // NoDocumentoGeneral
            // 
            this.NoDocumentoGeneral.Caption = "NUMEROS_DOCUMENTOS";
            this.NoDocumentoGeneral.FieldName = "NUMERO_DOCUMENTOS";
            this.NoDocumentoGeneral.Name = "NoDocumentoGeneral";
            this.NoDocumentoGeneral.Visible = true;
            this.NoDocumentoGeneral.VisibleIndex = 6;
            // 
            // Porcentajes_Documentos_General
            // 
            this.Porcentajes_Documentos_General.Caption = "%_DOCUMENTOS";
            this.Porcentajes_Documentos_General.FieldName = "%_DOCUMENTOS";
            this.Porcentajes_Documentos_General.Name = "Porcentajes_Documentos_General";
            this.Porcentajes_Documentos_General.Visible = true;
            this.Porcentajes_Documentos_General.VisibleIndex = 7;
            // 
            // ImportesPagadosGeneral
            // 
            this.ImportesPagadosGeneral.Caption = "IMPORTE_PAGADO_MN_GENERAL";
            this.ImportesPagadosGeneral.DisplayFormat.FormatString = "C0";
            this.ImportesPagadosGeneral.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ImportesPagadosGeneral.FieldName = "IMPORTE_PAGADO_MN_GENERAL";
            this.ImportesPagadosGeneral.Name = "ImportesPagadosGeneral";
            this.ImportesPagadosGeneral.Visible = true;
            this.ImportesPagadosGeneral.VisibleIndex = 9;
            // 
            // PorcentajeMNImportadoGeneral
            // 
            this.PorcentajeMNImportadoGeneral.Caption = "%_IMPORTE_MN";
            this.PorcentajeMNImportadoGeneral.FieldName = "%_IMPORTE_MN";
            this.PorcentajeMNImportadoGeneral.Name = "PorcentajeMNImportadoGeneral";
            this.PorcentajeMNImportadoGeneral.Visible = true;
            this.PorcentajeMNImportadoGeneral.VisibleIndex = 10;
            // 
            // Importe_Pagado_SAT_GENERAL
            // 
            this.Importe_Pagado_SAT_GENERAL.Caption = "IMPORTE_PAGADO_SAT_MN_GENERAL";
            this.Importe_Pagado_SAT_GENERAL.DisplayFormat.FormatString = "C0";
            this.Importe_Pagado_SAT_GENERAL.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.Importe_Pagado_SAT_GENERAL.FieldName = "IMPORTE_PAGADO_SAT_MN_GENERAL";
            this.Importe_Pagado_SAT_GENERAL.Name = "Importe_Pagado_SAT_GENERAL";
            this.Importe_Pagado_SAT_GENERAL.Visible = true;
            this.Importe_Pagado_SAT_GENERAL.VisibleIndex = 12;
            // 
            // DIFERENCIA_GENERAL
            // 
            this.DIFERENCIA_GENERAL.Caption = "DIFERENCIA_GENERAL";
            this.DIFERENCIA_GENERAL.DisplayFormat.FormatString = "C0";
            this.DIFERENCIA_GENERAL.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.DIFERENCIA_GENERAL.FieldName = "DIFERENCIA_GENERAL";
            this.DIFERENCIA_GENERAL.Name = "DIFERENCIA_GENERAL";
            this.DIFERENCIA_GENERAL.Visible = true;
            this.DIFERENCIA_GENERAL.VisibleIndex = 13;
            // 
            // EMPRESAOSAT
            // 
            this.EMPRESAOSAT.Caption = "ISLAYOUT";
            this.EMPRESAOSAT.FieldName = "ISLAYOUT";
            this.EMPRESAOSAT.Name = "EMPRESAOSAT";
            this.EMPRESAOSAT.Visible = true;
            this.EMPRESAOSAT.VisibleIndex = 2;
            // 
            // MES_GENERAL
            // 
            this.MES_GENERAL.Caption = "MES";
            this.MES_GENERAL.FieldName = "MES";
            this.MES_GENERAL.Name = "MES_GENERAL";
            this.MES_GENERAL.Visible = true;
            this.MES_GENERAL.VisibleIndex = 4;
            // 
            // ANIO_GENERAL
            // 
            this.ANIO_GENERAL.Caption = "ANIO";
            this.ANIO_GENERAL.FieldName = "ANIO";
            this.ANIO_GENERAL.Name = "ANIO_GENERAL";
            this.ANIO_GENERAL.Visible = true;
            this.ANIO_GENERAL.VisibleIndex = 3;
            // 
            // MONTO_PAGO_GENERAL
            // 
            this.MONTO_PAGO_GENERAL.Caption = "MONTO_PAGO_GENERAL";
            this.MONTO_PAGO_GENERAL.DisplayFormat.FormatString = "C0";
            this.MONTO_PAGO_GENERAL.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MONTO_PAGO_GENERAL.FieldName = "MONTO_PAGO_GENERAL";
            this.MONTO_PAGO_GENERAL.Name = "MONTO_PAGO_GENERAL";
            this.MONTO_PAGO_GENERAL.Visible = true;
            this.MONTO_PAGO_GENERAL.VisibleIndex = 8;
            // 
            // MONTO_PAGO_GENERAL_SAT
            // 
            this.MONTO_PAGO_GENERAL_SAT.Caption = "MONTO_PAGO_GENERAL_SAT";
            this.MONTO_PAGO_GENERAL_SAT.DisplayFormat.FormatString = "C0";
            this.MONTO_PAGO_GENERAL_SAT.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MONTO_PAGO_GENERAL_SAT.FieldName = "MONTO_PAGO_GENERAL_SAT";
            this.MONTO_PAGO_GENERAL_SAT.Name = "MONTO_PAGO_GENERAL_SAT";
            this.MONTO_PAGO_GENERAL_SAT.Visible = true;
            this.MONTO_PAGO_GENERAL_SAT.VisibleIndex = 11;
            // 
            // RFC_EMPRESA_General
            // 
            this.RFC_EMPRESA_General.Caption = "EMPRESA";
            this.RFC_EMPRESA_General.FieldName = "EMPRESA";
            this.RFC_EMPRESA_General.Name = "RFC_EMPRESA_General";
            this.RFC_EMPRESA_General.Visible = true;
            this.RFC_EMPRESA_General.VisibleIndex = 1;
            // 
            // gridControl3
            // 
            this.gridControl3.Location = new System.Drawing.Point(929, 3);
            this.gridControl3.MainView = this.gridView3;
            this.gridControl3.MenuManager = this.RibbonControl;
            this.gridControl3.Name = "gridControl3";
            this.gridControl3.Size = new System.Drawing.Size(400, 200);
            this.gridControl3.TabIndex = 1;
            this.gridControl3.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView3});
            this.gridControl3.Visible = false;
            // 
            // gridView3
            // 
            this.gridView3.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.RFC_ORIGEN,
            this.ANIO_Resumen,
            this.MES_RESUMEN,
            this.ORIGEN_ANUAL,
            this.SEMAFORO_ANUAL,
            this.CANTIDAD_ANUAL,
            this.MONTO_PAGO_ANUAL});
            this.gridView3.GridControl = this.gridControl3;
            this.gridView3.Name = "gridView3";
            this.gridView3.OptionsPrint.ExpandAllDetails = true;
            this.gridView3.OptionsPrint.PrintDetails = true;
            this.gridView3.OptionsPrint.PrintFooter = false;
            this.gridView3.OptionsPrint.PrintGroupFooter = false;
            this.gridView3.OptionsPrint.UsePrintStyles = false;
            this.gridView3.OptionsView.BestFitMode = DevExpress.XtraGrid.Views.Grid.GridBestFitMode.Fast;
            this.gridView3.OptionsView.ColumnAutoWidth = false;
            // 
            // ORIGEN_ANUAL
            // 
            this.ORIGEN_ANUAL.Caption = "ORIGEN";
            this.ORIGEN_ANUAL.FieldName = "ORIGEN";
            this.ORIGEN_ANUAL.Name = "ORIGEN_ANUAL";
            this.ORIGEN_ANUAL.Visible = true;
            this.ORIGEN_ANUAL.VisibleIndex = 0;
            // 
            // ANIO_Resumen
            // 
            this.ANIO_Resumen.Caption = "ANIO";
            this.ANIO_Resumen.FieldName = "ANIO";
            this.ANIO_Resumen.Name = "ANIO_Resumen";
            this.ANIO_Resumen.Visible = true;
            this.ANIO_Resumen.VisibleIndex = 2;
            // 
            // MES_RESUMEN
            // 
            this.MES_RESUMEN.Caption = "MES";
            this.MES_RESUMEN.FieldName = "MES";
            this.MES_RESUMEN.Name = "MES_RESUMEN";
            this.MES_RESUMEN.Visible = true;
            this.MES_RESUMEN.VisibleIndex = 3;
            // 
            // RFC_ORIGEN
            // 
            this.RFC_ORIGEN.Caption = "RFC";
            this.RFC_ORIGEN.FieldName = "RFC";
            this.RFC_ORIGEN.Name = "RFC_ORIGEN";
            this.RFC_ORIGEN.Visible = true;
            this.RFC_ORIGEN.VisibleIndex = 1;
            // 
            // SEMAFORO_ANUAL
            // 
            this.SEMAFORO_ANUAL.Caption = "SEMAFOROANUAL";
            this.SEMAFORO_ANUAL.FieldName = "SEMAFOROANUAL";
            this.SEMAFORO_ANUAL.Name = "SEMAFORO_ANUAL";
            this.SEMAFORO_ANUAL.Visible = true;
            this.SEMAFORO_ANUAL.VisibleIndex = 4;
            // 
            // CANTIDAD_ANUAL
            // 
            this.CANTIDAD_ANUAL.Caption = "CANTIDAD";
            this.CANTIDAD_ANUAL.FieldName = "CANTIDAD";
            this.CANTIDAD_ANUAL.Name = "CANTIDAD_ANUAL";
            this.CANTIDAD_ANUAL.Visible = true;
            this.CANTIDAD_ANUAL.VisibleIndex = 5;
            // 
            // MONTO_PAGO_ANUAL
            // 
            this.MONTO_PAGO_ANUAL.Caption = "MONTOPAGO";
            this.MONTO_PAGO_ANUAL.DisplayFormat.FormatString = "C0";
            this.MONTO_PAGO_ANUAL.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MONTO_PAGO_ANUAL.FieldName = "MONTOPAGO";
            this.MONTO_PAGO_ANUAL.Name = "MONTO_PAGO_ANUAL";
            this.MONTO_PAGO_ANUAL.Visible = true;
            this.MONTO_PAGO_ANUAL.VisibleIndex = 6;
            // 
            // xANC730010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1342, 1055);
            this.IsMdiContainer = true;
            this.Name = "xANC730010";
            this.Text = " ";
            this.Load += new System.EventHandler(this.xANC730010_Load);
            this.Controls.SetChildIndex(this.RibbonControl, 0);
            this.Controls.SetChildIndex(this.ClientPanel, 0);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.TabControl)).EndInit();
            this.TabControl.ResumeLayout(false);
            this.NoDocumentoPagoTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pivotGridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView1)).EndInit();
            this.ResumenGeneralTab.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pivotGridControl2)).EndInit();
            this.xtraTabPage2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pivotGridControl3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl2)).EndInit();
            this.panelControl2.ResumeLayout(false);
            this.panelControl2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit2.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit1.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dateEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.aniotextedit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView3)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraTab.XtraTabControl TabControl;
        private DevExpress.XtraTab.XtraTabPage NoDocumentoPagoTab;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private System.Windows.Forms.Label label1;
        private DevExpress.XtraEditors.DateEdit dateEdit2;
        private System.Windows.Forms.Label label2;
        private DevExpress.XtraEditors.DateEdit dateEdit1;
        private DevExpress.XtraEditors.SimpleButton SearchButton;
        private DevExpress.XtraPivotGrid.PivotGridControl pivotGridControl1;
        private DevExpress.XtraPivotGrid.PivotGridField No_Documento;
        private DevExpress.XtraPivotGrid.PivotGridField Serie_Pago;
        private DevExpress.XtraPivotGrid.PivotGridField Folio_Pago;
        private DevExpress.XtraPivotGrid.PivotGridField UUID_Pago;
        private DevExpress.XtraPivotGrid.PivotGridField Rfc;
        private DevExpress.XtraPivotGrid.PivotGridField Importe_Pagado;
        private DevExpress.XtraPivotGrid.PivotGridField Importe_Pagado_SAT;
        private DevExpress.XtraPivotGrid.PivotGridField Semaforo;
        private DevExpress.XtraPivotGrid.PivotGridField Recomendacion;
        private DevExpress.XtraPivotGrid.PivotGridField MesPago;
        private DevExpress.XtraTab.XtraTabPage ResumenGeneralTab;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage2;
        private DevExpress.XtraPivotGrid.PivotGridControl pivotGridControl2;
        private DevExpress.XtraPivotGrid.PivotGridField SemaforoGeneral;
        private DevExpress.XtraPivotGrid.PivotGridField ImportePagadoGeneral;
        private DevExpress.XtraPivotGrid.PivotGridField ImportePagadoSATGeneral;
        private DevExpress.XtraPivotGrid.PivotGridField DiferenciaGeneral;
        private DevExpress.XtraPivotGrid.PivotGridField Diferencia;
        private DevExpress.XtraPivotGrid.PivotGridField NumeroDocumentos;
        private DevExpress.XtraPivotGrid.PivotGridField Porcentaje_Documentos;
        private DevExpress.XtraPivotGrid.PivotGridField PorcentajeMNImportado;
        private DevExpress.XtraEditors.SimpleButton searchaniobutton;
        private DevExpress.XtraEditors.LabelControl aniolabel;
        private DevExpress.XtraEditors.TextEdit aniotextedit;
        private DevExpress.XtraPivotGrid.PivotGridControl pivotGridControl3;
        private DevExpress.XtraPivotGrid.PivotGridField Origen;
        private DevExpress.XtraPivotGrid.PivotGridField RFCOrigen;
        private DevExpress.XtraPivotGrid.PivotGridField Mes;
        private DevExpress.XtraPivotGrid.PivotGridField Anio;
        private DevExpress.XtraPivotGrid.PivotGridField MontoPagoAnual;
        private DevExpress.XtraPivotGrid.PivotGridField Cantidad;
        private DevExpress.XtraBars.BarButtonItem CollapseBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraPivotGrid.PivotGridField IsLayout;
        private DevExpress.XtraPivotGrid.PivotGridField Empresa_O_SAT;
        private DevExpress.XtraPivotGrid.PivotGridField Rfc_Receptor;
        private DevExpress.XtraPivotGrid.PivotGridField Rfc_Empresa;
        private DevExpress.XtraPivotGrid.PivotGridField SemaforoAnual;
        private DevExpress.XtraPivotGrid.PivotGridField MontoPago;
        private DevExpress.XtraPivotGrid.PivotGridField MontoPagoSAT;
        private DevExpress.XtraPivotGrid.PivotGridField AnioPago;
        private DevExpress.XtraPivotGrid.PivotGridField MesGeneral;
        private DevExpress.XtraPivotGrid.PivotGridField AnioGeneral;
        private DevExpress.XtraPivotGrid.PivotGridField MontoPagoGeneral;
        private DevExpress.XtraPivotGrid.PivotGridField MontoPagoGeneralSAT;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraGrid.Columns.GridColumn Rfc_ReceptorGC;
        private DevExpress.XtraGrid.Columns.GridColumn SATOLayout;
        private DevExpress.XtraGrid.Columns.GridColumn Semaforos;
        private DevExpress.XtraGrid.Columns.GridColumn ANIOPAGOLayout;
        private DevExpress.XtraGrid.Columns.GridColumn MESPAGOLayout;
        private DevExpress.XtraGrid.Columns.GridColumn NumeroDocumentoPago;
        private DevExpress.XtraGrid.Columns.GridColumn SeriePago;
        private DevExpress.XtraGrid.Columns.GridColumn FolioPago;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDPAGO;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEMISOR;
        private DevExpress.XtraGrid.Columns.GridColumn RECOMENDACIONES;
        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoLayout;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagadoLayout;
        private DevExpress.XtraGrid.Columns.GridColumn SAT_MontoPago;
        private DevExpress.XtraGrid.Columns.GridColumn SAT_Importe_Pagado;
        private DevExpress.XtraGrid.Columns.GridColumn Diferencias;
        private DevExpress.XtraBars.BarButtonItem barButtonItem3;
        private DevExpress.XtraGrid.GridControl gridControl2;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
        private DevExpress.XtraGrid.Columns.GridColumn RFC_EMPRESA_General;
        private DevExpress.XtraGrid.Columns.GridColumn SemaforoGeneralEmpresa;
        private DevExpress.XtraGrid.Columns.GridColumn NoDocumentoGeneral;
        private DevExpress.XtraGrid.Columns.GridColumn Porcentajes_Documentos_General;
        private DevExpress.XtraGrid.Columns.GridColumn ImportesPagadosGeneral;
        private DevExpress.XtraGrid.Columns.GridColumn PorcentajeMNImportadoGeneral;
        private DevExpress.XtraGrid.Columns.GridColumn Importe_Pagado_SAT_GENERAL;
        private DevExpress.XtraGrid.Columns.GridColumn DIFERENCIA_GENERAL;
        private DevExpress.XtraGrid.Columns.GridColumn EMPRESAOSAT;
        private DevExpress.XtraGrid.Columns.GridColumn MES_GENERAL;
        private DevExpress.XtraGrid.Columns.GridColumn ANIO_GENERAL;
        private DevExpress.XtraGrid.Columns.GridColumn MONTO_PAGO_GENERAL;
        private DevExpress.XtraGrid.Columns.GridColumn MONTO_PAGO_GENERAL_SAT;
        private DevExpress.XtraGrid.GridControl gridControl3;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView3;
        private DevExpress.XtraGrid.Columns.GridColumn RFC_ORIGEN;
        private DevExpress.XtraGrid.Columns.GridColumn ANIO_Resumen;
        private DevExpress.XtraGrid.Columns.GridColumn MES_RESUMEN;
        private DevExpress.XtraGrid.Columns.GridColumn ORIGEN_ANUAL;
        private DevExpress.XtraGrid.Columns.GridColumn SEMAFORO_ANUAL;
        private DevExpress.XtraGrid.Columns.GridColumn CANTIDAD_ANUAL;
        private DevExpress.XtraGrid.Columns.GridColumn MONTO_PAGO_ANUAL;
    }
}
