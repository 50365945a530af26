namespace AuditaNET.Forms.SATWSProcess
{
    partial class xANC340112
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC340112));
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
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.XtraGrid.GridLevelNode gridLevelNode1 = new DevExpress.XtraGrid.GridLevelNode();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem9 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem11 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem10 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem22 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip12 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem23 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem12 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem11 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem24 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip13 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem25 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem13 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem12 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem26 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip14 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem27 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem14 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem13 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem28 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip15 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem29 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem15 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem14 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem30 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip16 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem31 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem16 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem15 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem32 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip17 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem33 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem17 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem16 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem34 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip18 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem35 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem18 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem17 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem36 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip19 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem37 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem19 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem18 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem38 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip20 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem39 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem20 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem19 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem40 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip21 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem41 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem21 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem20 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem42 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip22 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem43 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem22 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem21 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem44 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip23 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem45 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem23 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem22 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem46 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip24 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem47 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem24 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem23 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem48 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip25 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem49 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem25 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem24 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem50 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip26 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem51 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem26 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem25 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem52 = new DevExpress.Utils.ToolTipTitleItem();
            this.OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SubmitBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ActualizarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CantidadesbarSubItem = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasEbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasRbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.ComplementoNominacomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.GlobalesCheckEdit2 = new DevExpress.XtraEditors.CheckEdit();
            this.VerifyCancelCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.HoraInicialSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.SegundoFinalSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.SegundoInicialSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.HoraFinalSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.MinutoFinalSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.MinutoInicialSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.MetadatacheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.CFDIcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SolicitarTipolabelControl = new DevExpress.XtraEditors.LabelControl();
            this.TypeRadioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.VisualizarcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProovedorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SolicitudGridControl = new DevExpress.XtraGrid.GridControl();
            this.SolicitudGridView = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdSolicitudGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaInicialGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFinalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TipoDeSolicitud = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VeriCancelgridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReceptorTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.EmisorTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.FinalDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.InicialDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.SolicitanteLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ClientescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProductoscheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TrabajadorescheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProvProdcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TrabProcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SobrescribirCompcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MantenerXMLcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.UsarHorasCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControl61 = new DevExpress.XtraLayout.LayoutControl();
            this.UUIDTextEdit = new DevExpress.XtraEditors.TextEdit();
            this.GlobalesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.XMetadatosCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup61 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem35 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem36 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem37 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControl7 = new DevExpress.XtraLayout.LayoutControl();
            this.RFCCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SegCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MinCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.HoraCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup7 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem31 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem32 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem33 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem34 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControl31 = new DevExpress.XtraLayout.LayoutControl();
            this.Num_SolitudescomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlGroup31 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem28 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem11 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControl4 = new DevExpress.XtraLayout.LayoutControl();
            this.SegundosSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.layoutControlGroup41 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem29 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem61 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator1 = new DevExpress.XtraLayout.SimpleSeparator();
            this.layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem1 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem2 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem14 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem15 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem17 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem18 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem19 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem20 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem21 = new DevExpress.XtraLayout.LayoutControlItem();
            this.MinutoInicialLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.MinutoFinalLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.HoraFinalLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.SegundoInicialLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.SegundoFinalLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.HoraInicialLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem4 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem5 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem22 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ANFA5ControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem30 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem23 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem6 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.ANFAUUIDlayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem27 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ANFA3Group4 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem24 = new DevExpress.XtraLayout.LayoutControlItem();
            this.ANFA4ControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem25 = new DevExpress.XtraLayout.LayoutControlItem();
            this.NominaLayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem26 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem7 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.checkButton1 = new DevExpress.XtraEditors.CheckButton();
            this.layoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            this.gridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SubmitBarButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ActualizarbarButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.CantidadesbarSubItem1 = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItem21 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasEbarButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasRbarButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsRibbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SubmitBarButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.ActualizarbarButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.CantidadesbarSubItem2 = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItem22 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasEbarButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasRbarButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsRibbonPage2 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SubmitBarButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
            this.ActualizarbarButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
            this.CantidadesbarSubItem3 = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItem23 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasEbarButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasRbarButtonItem3 = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsRibbonPage3 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup3 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ComplementoNominacomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VerifyCancelCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraInicialSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoFinalSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoInicialSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraFinalSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoFinalSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoInicialSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetadatacheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CFDIcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProovedorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceptorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmisorTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductoscheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorescheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProvProdcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabProcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SobrescribirCompcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MantenerXMLcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UsarHorasCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl61)).BeginInit();
            this.layoutControl61.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup61)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem35)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem36)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem37)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl7)).BeginInit();
            this.layoutControl7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.RFCCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem31)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem32)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem33)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem34)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl31)).BeginInit();
            this.layoutControl31.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Num_SolitudescomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup31)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem28)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).BeginInit();
            this.layoutControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.SegundosSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup41)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem29)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem61)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem14)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem15)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem21)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoInicialLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoFinalLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraFinalLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoInicialLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoFinalLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraInicialLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem22)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFA5ControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem30)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem23)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFAUUIDlayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem27)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFA3Group4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem24)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFA4ControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem25)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominaLayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem26)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SubmitBarButtonItem,
            this.ActualizarbarButtonItem,
            this.CantidadesbarSubItem,
            this.ConsultadasEbarButtonItem,
            this.barButtonItem2,
            this.ConsultadasRbarButtonItem});
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OptionsRibbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(812, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            this.RibbonControl.Click += new System.EventHandler(this.RibbonControl_Click);
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(812, 790);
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
            // OptionsRibbonPage
            // 
            this.OptionsRibbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.GeneralRibbonPageGroup});
            this.OptionsRibbonPage.Name = "OptionsRibbonPage";
            this.OptionsRibbonPage.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup
            // 
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.SubmitBarButtonItem);
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.ActualizarbarButtonItem);
            this.GeneralRibbonPageGroup.ItemLinks.Add(this.CantidadesbarSubItem);
            this.GeneralRibbonPageGroup.Name = "GeneralRibbonPageGroup";
            this.GeneralRibbonPageGroup.Text = "General";
            // 
            // SubmitBarButtonItem
            // 
            this.SubmitBarButtonItem.Caption = "Enviar";
            this.SubmitBarButtonItem.Id = 9;
            this.SubmitBarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.if_application_get_35652;
            this.SubmitBarButtonItem.Name = "SubmitBarButtonItem";
            this.SubmitBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem1.Text = "Enviar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Inicia el proceso, en base a los atributos definidos en los campos inferiores.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.SubmitBarButtonItem.SuperTip = superToolTip1;
            this.SubmitBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SubmitBarButtonItem_ItemClick);
            // 
            // ActualizarbarButtonItem
            // 
            this.ActualizarbarButtonItem.Caption = "Actualizar";
            this.ActualizarbarButtonItem.Id = 10;
            this.ActualizarbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.update;
            this.ActualizarbarButtonItem.Name = "ActualizarbarButtonItem";
            toolTipTitleItem3.Text = "Actualizar";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Recarga la tabla inferior así como los valores para ver el estado actual de las s" +
    "olicitudes.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.ActualizarbarButtonItem.SuperTip = superToolTip2;
            this.ActualizarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ActualizarbarButtonItem1_ItemClick);
            // 
            // CantidadesbarSubItem
            // 
            this.CantidadesbarSubItem.Caption = "Fechas";
            this.CantidadesbarSubItem.Id = 11;
            this.CantidadesbarSubItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.Tablita;
            this.CantidadesbarSubItem.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItem2),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, this.ConsultadasEbarButtonItem, DevExpress.XtraBars.BarItemPaintStyle.Standard),
            new DevExpress.XtraBars.LinkPersistInfo(this.ConsultadasRbarButtonItem)});
            this.CantidadesbarSubItem.Name = "CantidadesbarSubItem";
            toolTipTitleItem5.Text = "Fechas";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Herramientas que ayudan a decir el rango de fechas a consultar.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.CantidadesbarSubItem.SuperTip = superToolTip3;
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Analizadas";
            this.barButtonItem2.Id = 13;
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CantidadesbarButtonItem_ItemClick);
            // 
            // ConsultadasEbarButtonItem
            // 
            this.ConsultadasEbarButtonItem.Caption = "Consultadas [Emitidos]";
            this.ConsultadasEbarButtonItem.Id = 12;
            this.ConsultadasEbarButtonItem.Name = "ConsultadasEbarButtonItem";
            this.ConsultadasEbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ConsultadasEbarButtonItem_ItemClick);
            // 
            // ConsultadasRbarButtonItem
            // 
            this.ConsultadasRbarButtonItem.Caption = "Consultadas [Recibidos]";
            this.ConsultadasRbarButtonItem.Id = 14;
            this.ConsultadasRbarButtonItem.Name = "ConsultadasRbarButtonItem";
            this.ConsultadasRbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ConsultadasRbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.ComplementoNominacomboBoxEdit);
            this.layoutControl1.Controls.Add(this.GlobalesCheckEdit2);
            this.layoutControl1.Controls.Add(this.VerifyCancelCheckEdit);
            this.layoutControl1.Controls.Add(this.HoraInicialSpinEdit);
            this.layoutControl1.Controls.Add(this.SegundoFinalSpinEdit);
            this.layoutControl1.Controls.Add(this.SegundoInicialSpinEdit);
            this.layoutControl1.Controls.Add(this.HoraFinalSpinEdit);
            this.layoutControl1.Controls.Add(this.MinutoFinalSpinEdit);
            this.layoutControl1.Controls.Add(this.MinutoInicialSpinEdit);
            this.layoutControl1.Controls.Add(this.MetadatacheckEdit);
            this.layoutControl1.Controls.Add(this.CFDIcheckEdit);
            this.layoutControl1.Controls.Add(this.SolicitarTipolabelControl);
            this.layoutControl1.Controls.Add(this.TypeRadioGroup);
            this.layoutControl1.Controls.Add(this.VisualizarcheckEdit);
            this.layoutControl1.Controls.Add(this.ProovedorescheckEdit);
            this.layoutControl1.Controls.Add(this.SolicitudGridControl);
            this.layoutControl1.Controls.Add(this.ReceptorTextEdit);
            this.layoutControl1.Controls.Add(this.EmisorTextEdit);
            this.layoutControl1.Controls.Add(this.FinalDateEdit);
            this.layoutControl1.Controls.Add(this.InicialDateEdit);
            this.layoutControl1.Controls.Add(this.SolicitanteLabelControl);
            this.layoutControl1.Controls.Add(this.ClientescheckEdit);
            this.layoutControl1.Controls.Add(this.ProductoscheckEdit);
            this.layoutControl1.Controls.Add(this.TrabajadorescheckEdit);
            this.layoutControl1.Controls.Add(this.ProvProdcheckEdit);
            this.layoutControl1.Controls.Add(this.TrabProcheckEdit);
            this.layoutControl1.Controls.Add(this.SobrescribirCompcheckEdit);
            this.layoutControl1.Controls.Add(this.MantenerXMLcheckEdit);
            this.layoutControl1.Controls.Add(this.UsarHorasCheckEdit);
            this.layoutControl1.Controls.Add(this.layoutControl61);
            this.layoutControl1.Controls.Add(this.layoutControl7);
            this.layoutControl1.Controls.Add(this.layoutControl31);
            this.layoutControl1.Controls.Add(this.layoutControl4);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(875, 294, 650, 528);
            this.layoutControl1.OptionsFocus.EnableAutoTabOrder = false;
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(812, 790);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // ComplementoNominacomboBoxEdit
            // 
            this.ComplementoNominacomboBoxEdit.EditValue = "No seleccionado";
            this.ComplementoNominacomboBoxEdit.Location = new System.Drawing.Point(135, 518);
            this.ComplementoNominacomboBoxEdit.MenuManager = this.RibbonControl;
            this.ComplementoNominacomboBoxEdit.Name = "ComplementoNominacomboBoxEdit";
            this.ComplementoNominacomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ComplementoNominacomboBoxEdit.Properties.Items.AddRange(new object[] {
            "No seleccionado"});
            this.ComplementoNominacomboBoxEdit.Size = new System.Drawing.Size(184, 20);
            this.ComplementoNominacomboBoxEdit.StyleController = this.layoutControl1;
            this.ComplementoNominacomboBoxEdit.TabIndex = 26;
            this.ComplementoNominacomboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.ComplementoNominacomboBoxEdit_SelectedIndexChanged);
            // 
            // GlobalesCheckEdit2
            // 
            this.GlobalesCheckEdit2.Location = new System.Drawing.Point(24, 277);
            this.GlobalesCheckEdit2.MenuManager = this.RibbonControl;
            this.GlobalesCheckEdit2.Name = "GlobalesCheckEdit2";
            this.GlobalesCheckEdit2.Properties.Caption = "Agregar CFDI Globales";
            this.GlobalesCheckEdit2.Size = new System.Drawing.Size(135, 19);
            this.GlobalesCheckEdit2.StyleController = this.layoutControl1;
            this.GlobalesCheckEdit2.TabIndex = 25;
            this.GlobalesCheckEdit2.CheckedChanged += new System.EventHandler(this.GlobalesCheckEdit2_CheckedChanged);
            // 
            // VerifyCancelCheckEdit
            // 
            this.VerifyCancelCheckEdit.Location = new System.Drawing.Point(609, 94);
            this.VerifyCancelCheckEdit.MenuManager = this.RibbonControl;
            this.VerifyCancelCheckEdit.Name = "VerifyCancelCheckEdit";
            this.VerifyCancelCheckEdit.Properties.Caption = "VerificaCancelados";
            this.VerifyCancelCheckEdit.Size = new System.Drawing.Size(191, 19);
            this.VerifyCancelCheckEdit.StyleController = this.layoutControl1;
            this.VerifyCancelCheckEdit.TabIndex = 24;
            // 
            // HoraInicialSpinEdit
            // 
            this.HoraInicialSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.HoraInicialSpinEdit.Location = new System.Drawing.Point(146, 70);
            this.HoraInicialSpinEdit.MenuManager = this.RibbonControl;
            this.HoraInicialSpinEdit.Name = "HoraInicialSpinEdit";
            this.HoraInicialSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.HoraInicialSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.HoraInicialSpinEdit.Properties.Mask.EditMask = "00";
            this.HoraInicialSpinEdit.Properties.Mask.UseMaskAsDisplayFormat = true;
            this.HoraInicialSpinEdit.Properties.MaxValue = new decimal(new int[] {
            23,
            0,
            0,
            0});
            this.HoraInicialSpinEdit.Size = new System.Drawing.Size(50, 20);
            this.HoraInicialSpinEdit.StyleController = this.layoutControl1;
            this.HoraInicialSpinEdit.TabIndex = 3;
            // 
            // SegundoFinalSpinEdit
            // 
            this.SegundoFinalSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.SegundoFinalSpinEdit.Location = new System.Drawing.Point(636, 70);
            this.SegundoFinalSpinEdit.MenuManager = this.RibbonControl;
            this.SegundoFinalSpinEdit.Name = "SegundoFinalSpinEdit";
            this.SegundoFinalSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.SegundoFinalSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SegundoFinalSpinEdit.Properties.Mask.EditMask = "00";
            this.SegundoFinalSpinEdit.Properties.Mask.UseMaskAsDisplayFormat = true;
            this.SegundoFinalSpinEdit.Properties.MaxValue = new decimal(new int[] {
            59,
            0,
            0,
            0});
            this.SegundoFinalSpinEdit.Size = new System.Drawing.Size(50, 20);
            this.SegundoFinalSpinEdit.StyleController = this.layoutControl1;
            this.SegundoFinalSpinEdit.TabIndex = 8;
            // 
            // SegundoInicialSpinEdit
            // 
            this.SegundoInicialSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.SegundoInicialSpinEdit.Location = new System.Drawing.Point(298, 70);
            this.SegundoInicialSpinEdit.MenuManager = this.RibbonControl;
            this.SegundoInicialSpinEdit.Name = "SegundoInicialSpinEdit";
            this.SegundoInicialSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.SegundoInicialSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SegundoInicialSpinEdit.Properties.Mask.EditMask = "00";
            this.SegundoInicialSpinEdit.Properties.Mask.UseMaskAsDisplayFormat = true;
            this.SegundoInicialSpinEdit.Properties.MaxValue = new decimal(new int[] {
            59,
            0,
            0,
            0});
            this.SegundoInicialSpinEdit.Size = new System.Drawing.Size(50, 20);
            this.SegundoInicialSpinEdit.StyleController = this.layoutControl1;
            this.SegundoInicialSpinEdit.TabIndex = 5;
            // 
            // HoraFinalSpinEdit
            // 
            this.HoraFinalSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.HoraFinalSpinEdit.Location = new System.Drawing.Point(484, 70);
            this.HoraFinalSpinEdit.MenuManager = this.RibbonControl;
            this.HoraFinalSpinEdit.Name = "HoraFinalSpinEdit";
            this.HoraFinalSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.HoraFinalSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.HoraFinalSpinEdit.Properties.Mask.EditMask = "00";
            this.HoraFinalSpinEdit.Properties.Mask.UseMaskAsDisplayFormat = true;
            this.HoraFinalSpinEdit.Properties.MaxValue = new decimal(new int[] {
            23,
            0,
            0,
            0});
            this.HoraFinalSpinEdit.Size = new System.Drawing.Size(50, 20);
            this.HoraFinalSpinEdit.StyleController = this.layoutControl1;
            this.HoraFinalSpinEdit.TabIndex = 6;
            // 
            // MinutoFinalSpinEdit
            // 
            this.MinutoFinalSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.MinutoFinalSpinEdit.Location = new System.Drawing.Point(559, 70);
            this.MinutoFinalSpinEdit.MenuManager = this.RibbonControl;
            this.MinutoFinalSpinEdit.Name = "MinutoFinalSpinEdit";
            this.MinutoFinalSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MinutoFinalSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MinutoFinalSpinEdit.Properties.Mask.EditMask = "00";
            this.MinutoFinalSpinEdit.Properties.Mask.UseMaskAsDisplayFormat = true;
            this.MinutoFinalSpinEdit.Properties.MaxValue = new decimal(new int[] {
            59,
            0,
            0,
            0});
            this.MinutoFinalSpinEdit.Size = new System.Drawing.Size(50, 20);
            this.MinutoFinalSpinEdit.StyleController = this.layoutControl1;
            this.MinutoFinalSpinEdit.TabIndex = 7;
            // 
            // MinutoInicialSpinEdit
            // 
            this.MinutoInicialSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.MinutoInicialSpinEdit.Location = new System.Drawing.Point(221, 70);
            this.MinutoInicialSpinEdit.MenuManager = this.RibbonControl;
            this.MinutoInicialSpinEdit.Name = "MinutoInicialSpinEdit";
            this.MinutoInicialSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MinutoInicialSpinEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.MinutoInicialSpinEdit.Properties.Mask.EditMask = "00";
            this.MinutoInicialSpinEdit.Properties.Mask.UseMaskAsDisplayFormat = true;
            this.MinutoInicialSpinEdit.Properties.MaxValue = new decimal(new int[] {
            59,
            0,
            0,
            0});
            this.MinutoInicialSpinEdit.Size = new System.Drawing.Size(50, 20);
            this.MinutoInicialSpinEdit.StyleController = this.layoutControl1;
            this.MinutoInicialSpinEdit.TabIndex = 4;
            // 
            // MetadatacheckEdit
            // 
            this.MetadatacheckEdit.EditValue = true;
            this.MetadatacheckEdit.Location = new System.Drawing.Point(529, 94);
            this.MetadatacheckEdit.MenuManager = this.RibbonControl;
            this.MetadatacheckEdit.Name = "MetadatacheckEdit";
            this.MetadatacheckEdit.Properties.Caption = "Metadatos";
            this.MetadatacheckEdit.Size = new System.Drawing.Size(76, 19);
            this.MetadatacheckEdit.StyleController = this.layoutControl1;
            this.MetadatacheckEdit.TabIndex = 11;
            // 
            // CFDIcheckEdit
            // 
            this.CFDIcheckEdit.EditValue = true;
            this.CFDIcheckEdit.Location = new System.Drawing.Point(477, 94);
            this.CFDIcheckEdit.MenuManager = this.RibbonControl;
            this.CFDIcheckEdit.Name = "CFDIcheckEdit";
            this.CFDIcheckEdit.Properties.Caption = "CFDI";
            this.CFDIcheckEdit.Size = new System.Drawing.Size(48, 19);
            this.CFDIcheckEdit.StyleController = this.layoutControl1;
            this.CFDIcheckEdit.TabIndex = 10;
            // 
            // SolicitarTipolabelControl
            // 
            this.SolicitarTipolabelControl.LineLocation = DevExpress.XtraEditors.LineLocation.Bottom;
            this.SolicitarTipolabelControl.LineVisible = true;
            this.SolicitarTipolabelControl.Location = new System.Drawing.Point(362, 94);
            this.SolicitarTipolabelControl.Margin = new System.Windows.Forms.Padding(8, 15, 8, 8);
            this.SolicitarTipolabelControl.Name = "SolicitarTipolabelControl";
            this.SolicitarTipolabelControl.Size = new System.Drawing.Size(111, 13);
            this.SolicitarTipolabelControl.StyleController = this.layoutControl1;
            this.SolicitarTipolabelControl.TabIndex = 15;
            this.SolicitarTipolabelControl.Text = "Tipo de Solicitud :         ";
            // 
            // TypeRadioGroup
            // 
            this.TypeRadioGroup.Location = new System.Drawing.Point(123, 94);
            this.TypeRadioGroup.MenuManager = this.RibbonControl;
            this.TypeRadioGroup.Name = "TypeRadioGroup";
            this.TypeRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Emitidos", true, 0),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Recibidos", true, 1)});
            this.TypeRadioGroup.Size = new System.Drawing.Size(235, 25);
            this.TypeRadioGroup.StyleController = this.layoutControl1;
            toolTipTitleItem7.Text = "Tipo de Comprobante";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Seleccione el tipo de comprobante para enviar la solicitud.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.TypeRadioGroup.SuperTip = superToolTip4;
            this.TypeRadioGroup.TabIndex = 9;
            this.TypeRadioGroup.SelectedIndexChanged += new System.EventHandler(this.TypeRadioGroup_SelectedIndexChanged);
            // 
            // VisualizarcheckEdit
            // 
            this.VisualizarcheckEdit.Location = new System.Drawing.Point(535, 643);
            this.VisualizarcheckEdit.MenuManager = this.RibbonControl;
            this.VisualizarcheckEdit.Name = "VisualizarcheckEdit";
            this.VisualizarcheckEdit.Properties.Caption = "Ver Reporte";
            this.VisualizarcheckEdit.Size = new System.Drawing.Size(253, 19);
            this.VisualizarcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem9.Text = "Ver Reporte";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Al estar marcada esta casilla se visualizarán los comprobantes apenas termine de" +
    " descargarse.\r\nNota: Tome en cuenta el número de comprobantes de la solicitud y" +
    "a que se abrirán todos ellos.";
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem4);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.VisualizarcheckEdit.SuperTip = superToolTip5;
            this.VisualizarcheckEdit.TabIndex = 22;
            // 
            // ProovedorescheckEdit
            // 
            this.ProovedorescheckEdit.Location = new System.Drawing.Point(152, 601);
            this.ProovedorescheckEdit.MenuManager = this.RibbonControl;
            this.ProovedorescheckEdit.Name = "ProovedorescheckEdit";
            this.ProovedorescheckEdit.Properties.Caption = "Proveedores";
            this.ProovedorescheckEdit.Size = new System.Drawing.Size(125, 19);
            this.ProovedorescheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem11.Text = "Proveedores";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Atributo que al estar marcado da de alta automáticamente a los proveedores que n" +
    "o existieran en la BD.";
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "RalleNia";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipSeparatorItem5);
            superToolTip6.Items.Add(toolTipTitleItem12);
            this.ProovedorescheckEdit.SuperTip = superToolTip6;
            this.ProovedorescheckEdit.TabIndex = 15;
            // 
            // SolicitudGridControl
            // 
            gridLevelNode1.RelationName = "Level1";
            this.SolicitudGridControl.LevelTree.Nodes.AddRange(new DevExpress.XtraGrid.GridLevelNode[] {
            gridLevelNode1});
            this.SolicitudGridControl.Location = new System.Drawing.Point(12, 678);
            this.SolicitudGridControl.MainView = this.SolicitudGridView;
            this.SolicitudGridControl.MenuManager = this.RibbonControl;
            this.SolicitudGridControl.Name = "SolicitudGridControl";
            this.SolicitudGridControl.Size = new System.Drawing.Size(788, 100);
            this.SolicitudGridControl.TabIndex = 23;
            this.SolicitudGridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.SolicitudGridView});
            // 
            // SolicitudGridView
            // 
            this.SolicitudGridView.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.FechaGridColumn,
            this.IdSolicitudGridColumn,
            this.FechaInicialGridColumn,
            this.FechaFinalGridColumn,
            this.RFCEmisorGridColumn,
            this.RFCReceptorGridColumn,
            this.EstatusGridColumn,
            this.DescEstatusGridColumn,
            this.TipoDeSolicitud,
            this.VeriCancelgridColumn});
            this.SolicitudGridView.GridControl = this.SolicitudGridControl;
            this.SolicitudGridView.Name = "SolicitudGridView";
            this.SolicitudGridView.OptionsView.ShowViewCaption = true;
            this.SolicitudGridView.ViewCaption = "Solicitudes de Descarga Enviadas";
            // 
            // FechaGridColumn
            // 
            this.FechaGridColumn.Caption = "Fecha Solicitud";
            this.FechaGridColumn.FieldName = "FechaSolicitud";
            this.FechaGridColumn.Name = "FechaGridColumn";
            this.FechaGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaGridColumn.Visible = true;
            this.FechaGridColumn.VisibleIndex = 0;
            // 
            // IdSolicitudGridColumn
            // 
            this.IdSolicitudGridColumn.Caption = "Id Solicitud";
            this.IdSolicitudGridColumn.FieldName = "IdSolicitud";
            this.IdSolicitudGridColumn.Name = "IdSolicitudGridColumn";
            this.IdSolicitudGridColumn.OptionsColumn.AllowEdit = false;
            this.IdSolicitudGridColumn.OptionsColumn.ReadOnly = true;
            this.IdSolicitudGridColumn.Visible = true;
            this.IdSolicitudGridColumn.VisibleIndex = 2;
            // 
            // FechaInicialGridColumn
            // 
            this.FechaInicialGridColumn.Caption = "Fecha Inicial";
            this.FechaInicialGridColumn.FieldName = "FechaInicial";
            this.FechaInicialGridColumn.Name = "FechaInicialGridColumn";
            this.FechaInicialGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaInicialGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaInicialGridColumn.Visible = true;
            this.FechaInicialGridColumn.VisibleIndex = 3;
            // 
            // FechaFinalGridColumn
            // 
            this.FechaFinalGridColumn.Caption = "Fecha Final";
            this.FechaFinalGridColumn.FieldName = "FechaFinal";
            this.FechaFinalGridColumn.Name = "FechaFinalGridColumn";
            this.FechaFinalGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaFinalGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaFinalGridColumn.Visible = true;
            this.FechaFinalGridColumn.VisibleIndex = 4;
            // 
            // RFCEmisorGridColumn
            // 
            this.RFCEmisorGridColumn.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            this.RFCEmisorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn.Visible = true;
            this.RFCEmisorGridColumn.VisibleIndex = 5;
            // 
            // RFCReceptorGridColumn
            // 
            this.RFCReceptorGridColumn.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            this.RFCReceptorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn.Visible = true;
            this.RFCReceptorGridColumn.VisibleIndex = 6;
            // 
            // EstatusGridColumn
            // 
            this.EstatusGridColumn.Caption = "Valor Estatus ";
            this.EstatusGridColumn.FieldName = "EstatusAuditaNET";
            this.EstatusGridColumn.Name = "EstatusGridColumn";
            this.EstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.EstatusGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // DescEstatusGridColumn
            // 
            this.DescEstatusGridColumn.Caption = "Estatus";
            this.DescEstatusGridColumn.FieldName = "DescEstatusAuditaNET";
            this.DescEstatusGridColumn.Name = "DescEstatusGridColumn";
            this.DescEstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.DescEstatusGridColumn.OptionsColumn.ReadOnly = true;
            this.DescEstatusGridColumn.Visible = true;
            this.DescEstatusGridColumn.VisibleIndex = 7;
            // 
            // TipoDeSolicitud
            // 
            this.TipoDeSolicitud.Caption = "TipodeSolicitud";
            this.TipoDeSolicitud.FieldName = "TipoSolicitud";
            this.TipoDeSolicitud.Name = "TipoDeSolicitud";
            this.TipoDeSolicitud.Visible = true;
            this.TipoDeSolicitud.VisibleIndex = 1;
            // 
            // VeriCancelgridColumn
            // 
            this.VeriCancelgridColumn.Caption = "Verifica Cancelados";
            this.VeriCancelgridColumn.FieldName = "VerifyCancel";
            this.VeriCancelgridColumn.Name = "VeriCancelgridColumn";
            this.VeriCancelgridColumn.OptionsColumn.AllowEdit = false;
            this.VeriCancelgridColumn.OptionsColumn.ReadOnly = true;
            this.VeriCancelgridColumn.Visible = true;
            this.VeriCancelgridColumn.VisibleIndex = 8;
            // 
            // ReceptorTextEdit
            // 
            this.ReceptorTextEdit.Location = new System.Drawing.Point(473, 123);
            this.ReceptorTextEdit.MenuManager = this.RibbonControl;
            this.ReceptorTextEdit.Name = "ReceptorTextEdit";
            this.ReceptorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]" +
    "){2}([A]|[0-9]){1})?";
            this.ReceptorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.ReceptorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            this.ReceptorTextEdit.Size = new System.Drawing.Size(327, 20);
            this.ReceptorTextEdit.StyleController = this.layoutControl1;
            toolTipTitleItem13.Text = "RFC Receptor";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Atributo que define el RFC de quien recibe el comprobante (Persona moral o físic" +
    "a).";
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "RalleNia";
            superToolTip7.Items.Add(toolTipTitleItem13);
            superToolTip7.Items.Add(toolTipItem7);
            superToolTip7.Items.Add(toolTipSeparatorItem6);
            superToolTip7.Items.Add(toolTipTitleItem14);
            this.ReceptorTextEdit.SuperTip = superToolTip7;
            this.ReceptorTextEdit.TabIndex = 13;
            // 
            // EmisorTextEdit
            // 
            this.EmisorTextEdit.EditValue = "";
            this.EmisorTextEdit.Location = new System.Drawing.Point(123, 123);
            this.EmisorTextEdit.MenuManager = this.RibbonControl;
            this.EmisorTextEdit.Name = "EmisorTextEdit";
            this.EmisorTextEdit.Properties.Mask.BeepOnError = true;
            this.EmisorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]" +
    "){2}([A]|[0-9]){1})?";
            this.EmisorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.EmisorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            this.EmisorTextEdit.Size = new System.Drawing.Size(235, 20);
            this.EmisorTextEdit.StyleController = this.layoutControl1;
            toolTipTitleItem15.Text = "RFC Emisor";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "Atributo que define el RFC de quien emite el comprobante (Persona moral o física" +
    ").";
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "RalleNia";
            superToolTip8.Items.Add(toolTipTitleItem15);
            superToolTip8.Items.Add(toolTipItem8);
            superToolTip8.Items.Add(toolTipSeparatorItem7);
            superToolTip8.Items.Add(toolTipTitleItem16);
            this.EmisorTextEdit.SuperTip = superToolTip8;
            this.EmisorTextEdit.TabIndex = 12;
            // 
            // FinalDateEdit
            // 
            this.FinalDateEdit.EditValue = null;
            this.FinalDateEdit.Location = new System.Drawing.Point(463, 46);
            this.FinalDateEdit.MenuManager = this.RibbonControl;
            this.FinalDateEdit.Name = "FinalDateEdit";
            this.FinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Properties.EditFormat.FormatString = "";
            this.FinalDateEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FinalDateEdit.Size = new System.Drawing.Size(225, 20);
            this.FinalDateEdit.StyleController = this.layoutControl1;
            toolTipTitleItem17.Text = "Fecha Final";
            toolTipItem9.LeftIndent = 6;
            toolTipItem9.Text = "Atributo que define la fecha final de la solicitud.";
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "RalleNia";
            superToolTip9.Items.Add(toolTipTitleItem17);
            superToolTip9.Items.Add(toolTipItem9);
            superToolTip9.Items.Add(toolTipSeparatorItem8);
            superToolTip9.Items.Add(toolTipTitleItem18);
            this.FinalDateEdit.SuperTip = superToolTip9;
            this.FinalDateEdit.TabIndex = 1;
            // 
            // InicialDateEdit
            // 
            this.InicialDateEdit.EditValue = null;
            this.InicialDateEdit.Location = new System.Drawing.Point(123, 46);
            this.InicialDateEdit.MenuManager = this.RibbonControl;
            this.InicialDateEdit.Name = "InicialDateEdit";
            this.InicialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit.Properties.EditFormat.FormatString = "";
            this.InicialDateEdit.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.InicialDateEdit.Size = new System.Drawing.Size(225, 20);
            this.InicialDateEdit.StyleController = this.layoutControl1;
            toolTipTitleItem19.Text = "Fecha Inicial";
            toolTipItem10.LeftIndent = 6;
            toolTipItem10.Text = "Atributo que define la fecha inicial de la solicitud.";
            toolTipTitleItem20.LeftIndent = 6;
            toolTipTitleItem20.Text = "RalleNia";
            superToolTip10.Items.Add(toolTipTitleItem19);
            superToolTip10.Items.Add(toolTipItem10);
            superToolTip10.Items.Add(toolTipSeparatorItem9);
            superToolTip10.Items.Add(toolTipTitleItem20);
            this.InicialDateEdit.SuperTip = superToolTip10;
            this.InicialDateEdit.TabIndex = 0;
            // 
            // SolicitanteLabelControl
            // 
            this.SolicitanteLabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SolicitanteLabelControl.Appearance.Options.UseFont = true;
            this.SolicitanteLabelControl.Location = new System.Drawing.Point(12, 12);
            this.SolicitanteLabelControl.Name = "SolicitanteLabelControl";
            this.SolicitanteLabelControl.Size = new System.Drawing.Size(100, 19);
            this.SolicitanteLabelControl.StyleController = this.layoutControl1;
            this.SolicitanteLabelControl.TabIndex = 0;
            this.SolicitanteLabelControl.Text = "RFCSolicitante";
            // 
            // ClientescheckEdit
            // 
            this.ClientescheckEdit.Location = new System.Drawing.Point(24, 601);
            this.ClientescheckEdit.MenuManager = this.RibbonControl;
            this.ClientescheckEdit.Name = "ClientescheckEdit";
            this.ClientescheckEdit.Properties.Caption = "Clientes";
            this.ClientescheckEdit.Size = new System.Drawing.Size(124, 19);
            this.ClientescheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem21.Text = "Clientes";
            toolTipItem11.LeftIndent = 6;
            toolTipItem11.Text = "Atributo que al estar marcado da de alta automáticamente a los clientes que no e" +
    "xistieran en la BD.";
            toolTipTitleItem22.LeftIndent = 6;
            toolTipTitleItem22.Text = "RalleNia";
            superToolTip11.Items.Add(toolTipTitleItem21);
            superToolTip11.Items.Add(toolTipItem11);
            superToolTip11.Items.Add(toolTipSeparatorItem10);
            superToolTip11.Items.Add(toolTipTitleItem22);
            this.ClientescheckEdit.SuperTip = superToolTip11;
            this.ClientescheckEdit.TabIndex = 14;
            // 
            // ProductoscheckEdit
            // 
            this.ProductoscheckEdit.Location = new System.Drawing.Point(281, 601);
            this.ProductoscheckEdit.MenuManager = this.RibbonControl;
            this.ProductoscheckEdit.Name = "ProductoscheckEdit";
            this.ProductoscheckEdit.Properties.Caption = "Productos";
            this.ProductoscheckEdit.Size = new System.Drawing.Size(123, 19);
            this.ProductoscheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem23.Text = "Productos";
            toolTipItem12.LeftIndent = 6;
            toolTipItem12.Text = "Atributo que al estar marcado da de alta automáticamente a los productos que no " +
    "existieran en la BD.";
            toolTipTitleItem24.LeftIndent = 6;
            toolTipTitleItem24.Text = "RalleNia";
            superToolTip12.Items.Add(toolTipTitleItem23);
            superToolTip12.Items.Add(toolTipItem12);
            superToolTip12.Items.Add(toolTipSeparatorItem11);
            superToolTip12.Items.Add(toolTipTitleItem24);
            this.ProductoscheckEdit.SuperTip = superToolTip12;
            this.ProductoscheckEdit.TabIndex = 16;
            // 
            // TrabajadorescheckEdit
            // 
            this.TrabajadorescheckEdit.Location = new System.Drawing.Point(408, 601);
            this.TrabajadorescheckEdit.MenuManager = this.RibbonControl;
            this.TrabajadorescheckEdit.Name = "TrabajadorescheckEdit";
            this.TrabajadorescheckEdit.Properties.Caption = "Trabajadores";
            this.TrabajadorescheckEdit.Size = new System.Drawing.Size(109, 19);
            this.TrabajadorescheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem25.Text = "Trabajadores";
            toolTipItem13.LeftIndent = 6;
            toolTipItem13.Text = "Atributo que al estar marcado da de alta automáticamente a los trabajadores que " +
    "no existieran en la BD.";
            toolTipTitleItem26.LeftIndent = 6;
            toolTipTitleItem26.Text = "RalleNia";
            superToolTip13.Items.Add(toolTipTitleItem25);
            superToolTip13.Items.Add(toolTipItem13);
            superToolTip13.Items.Add(toolTipSeparatorItem12);
            superToolTip13.Items.Add(toolTipTitleItem26);
            this.TrabajadorescheckEdit.SuperTip = superToolTip13;
            this.TrabajadorescheckEdit.TabIndex = 17;
            // 
            // ProvProdcheckEdit
            // 
            this.ProvProdcheckEdit.Location = new System.Drawing.Point(521, 601);
            this.ProvProdcheckEdit.MenuManager = this.RibbonControl;
            this.ProvProdcheckEdit.Name = "ProvProdcheckEdit";
            this.ProvProdcheckEdit.Properties.Caption = "Proveedor - Producto";
            this.ProvProdcheckEdit.Size = new System.Drawing.Size(130, 19);
            this.ProvProdcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem27.Text = "Proveedor - Producto";
            toolTipItem14.LeftIndent = 6;
            toolTipItem14.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveed" +
    "or con el producto que no existieran en la BD.";
            toolTipTitleItem28.LeftIndent = 6;
            toolTipTitleItem28.Text = "RalleNia";
            superToolTip14.Items.Add(toolTipTitleItem27);
            superToolTip14.Items.Add(toolTipItem14);
            superToolTip14.Items.Add(toolTipSeparatorItem13);
            superToolTip14.Items.Add(toolTipTitleItem28);
            this.ProvProdcheckEdit.SuperTip = superToolTip14;
            this.ProvProdcheckEdit.TabIndex = 18;
            // 
            // TrabProcheckEdit
            // 
            this.TrabProcheckEdit.Location = new System.Drawing.Point(655, 601);
            this.TrabProcheckEdit.MenuManager = this.RibbonControl;
            this.TrabProcheckEdit.Name = "TrabProcheckEdit";
            this.TrabProcheckEdit.Properties.Caption = "Trabajador - Producto";
            this.TrabProcheckEdit.Size = new System.Drawing.Size(133, 19);
            this.TrabProcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem29.Text = "Trabajador - Producto";
            toolTipItem15.LeftIndent = 6;
            toolTipItem15.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveed" +
    "or con el producto que no existieran en la BD.";
            toolTipTitleItem30.LeftIndent = 6;
            toolTipTitleItem30.Text = "RalleNia";
            superToolTip15.Items.Add(toolTipTitleItem29);
            superToolTip15.Items.Add(toolTipItem15);
            superToolTip15.Items.Add(toolTipSeparatorItem14);
            superToolTip15.Items.Add(toolTipTitleItem30);
            this.TrabProcheckEdit.SuperTip = superToolTip15;
            this.TrabProcheckEdit.TabIndex = 19;
            // 
            // SobrescribirCompcheckEdit
            // 
            this.SobrescribirCompcheckEdit.Location = new System.Drawing.Point(280, 643);
            this.SobrescribirCompcheckEdit.MenuManager = this.RibbonControl;
            this.SobrescribirCompcheckEdit.Name = "SobrescribirCompcheckEdit";
            this.SobrescribirCompcheckEdit.Properties.Caption = "Sobrescribir Comprobantes Existentes";
            this.SobrescribirCompcheckEdit.Size = new System.Drawing.Size(251, 19);
            this.SobrescribirCompcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem31.Text = "Sobrescribir Comprobantes Existentes";
            toolTipItem16.LeftIndent = 6;
            toolTipItem16.Text = "Al marcar esta casilla se actualizarán los comprobantes que existan en el sistema" +
    ", mediante el proceso de sobrescribirlos.";
            toolTipTitleItem32.LeftIndent = 6;
            toolTipTitleItem32.Text = "RalleNia";
            superToolTip16.Items.Add(toolTipTitleItem31);
            superToolTip16.Items.Add(toolTipItem16);
            superToolTip16.Items.Add(toolTipSeparatorItem15);
            superToolTip16.Items.Add(toolTipTitleItem32);
            this.SobrescribirCompcheckEdit.SuperTip = superToolTip16;
            this.SobrescribirCompcheckEdit.TabIndex = 21;
            // 
            // MantenerXMLcheckEdit
            // 
            this.MantenerXMLcheckEdit.Location = new System.Drawing.Point(24, 643);
            this.MantenerXMLcheckEdit.MenuManager = this.RibbonControl;
            this.MantenerXMLcheckEdit.Name = "MantenerXMLcheckEdit";
            this.MantenerXMLcheckEdit.Properties.Caption = "Mantener XML\'s descargados";
            this.MantenerXMLcheckEdit.Size = new System.Drawing.Size(252, 19);
            this.MantenerXMLcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem33.Text = "Mantener XML\'s descargados";
            toolTipItem17.LeftIndent = 6;
            toolTipItem17.Text = "Al marcar esta casilla se mantendrá una copia de los XML que se descarguen en el" +
    " equipo.";
            toolTipTitleItem34.LeftIndent = 6;
            toolTipTitleItem34.Text = "RalleNia";
            superToolTip17.Items.Add(toolTipTitleItem33);
            superToolTip17.Items.Add(toolTipItem17);
            superToolTip17.Items.Add(toolTipSeparatorItem16);
            superToolTip17.Items.Add(toolTipTitleItem34);
            this.MantenerXMLcheckEdit.SuperTip = superToolTip17;
            this.MantenerXMLcheckEdit.TabIndex = 20;
            // 
            // UsarHorasCheckEdit
            // 
            this.UsarHorasCheckEdit.Location = new System.Drawing.Point(692, 46);
            this.UsarHorasCheckEdit.MenuManager = this.RibbonControl;
            this.UsarHorasCheckEdit.Name = "UsarHorasCheckEdit";
            this.UsarHorasCheckEdit.Properties.Caption = "Incluir horas";
            this.UsarHorasCheckEdit.Size = new System.Drawing.Size(108, 19);
            this.UsarHorasCheckEdit.StyleController = this.layoutControl1;
            this.UsarHorasCheckEdit.TabIndex = 2;
            this.UsarHorasCheckEdit.CheckedChanged += new System.EventHandler(this.UsarHorasCheckEdit_CheckedChanged);
            // 
            // layoutControl61
            // 
            this.layoutControl61.Controls.Add(this.UUIDTextEdit);
            this.layoutControl61.Controls.Add(this.GlobalesCheckEdit);
            this.layoutControl61.Controls.Add(this.XMetadatosCheckEdit);
            this.layoutControl61.Location = new System.Drawing.Point(24, 405);
            this.layoutControl61.Name = "layoutControl61";
            this.layoutControl61.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(830, 194, 650, 400);
            this.layoutControl61.Root = this.layoutControlGroup61;
            this.layoutControl61.Size = new System.Drawing.Size(764, 67);
            this.layoutControl61.TabIndex = 7;
            this.layoutControl61.Text = "layoutControl6";
            // 
            // UUIDTextEdit
            // 
            this.UUIDTextEdit.Location = new System.Drawing.Point(45, 35);
            this.UUIDTextEdit.MenuManager = this.RibbonControl;
            this.UUIDTextEdit.Name = "UUIDTextEdit";
            this.UUIDTextEdit.Size = new System.Drawing.Size(707, 20);
            this.UUIDTextEdit.StyleController = this.layoutControl61;
            this.UUIDTextEdit.TabIndex = 6;
            this.UUIDTextEdit.EditValueChanging += new DevExpress.XtraEditors.Controls.ChangingEventHandler(this.UUIDTextEdit_EditValueChanging);
            // 
            // GlobalesCheckEdit
            // 
            this.GlobalesCheckEdit.Location = new System.Drawing.Point(188, 12);
            this.GlobalesCheckEdit.MenuManager = this.RibbonControl;
            this.GlobalesCheckEdit.Name = "GlobalesCheckEdit";
            this.GlobalesCheckEdit.Properties.Caption = "Agregar Globales";
            this.GlobalesCheckEdit.Size = new System.Drawing.Size(150, 19);
            this.GlobalesCheckEdit.StyleController = this.layoutControl61;
            this.GlobalesCheckEdit.TabIndex = 5;
            this.GlobalesCheckEdit.CheckedChanged += new System.EventHandler(this.GlobalesCheckEdit_CheckedChanged);
            // 
            // XMetadatosCheckEdit
            // 
            this.XMetadatosCheckEdit.Location = new System.Drawing.Point(12, 12);
            this.XMetadatosCheckEdit.MenuManager = this.RibbonControl;
            this.XMetadatosCheckEdit.Name = "XMetadatosCheckEdit";
            this.XMetadatosCheckEdit.Properties.Caption = "Descargar UUIDs X Metadatos";
            this.XMetadatosCheckEdit.Size = new System.Drawing.Size(172, 19);
            this.XMetadatosCheckEdit.StyleController = this.layoutControl61;
            this.XMetadatosCheckEdit.TabIndex = 4;
            this.XMetadatosCheckEdit.CheckedChanged += new System.EventHandler(this.XMetadatosCheckEdit_CheckedChanged);
            // 
            // layoutControlGroup61
            // 
            this.layoutControlGroup61.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup61.GroupBordersVisible = false;
            this.layoutControlGroup61.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem35,
            this.layoutControlItem36,
            this.layoutControlItem37,
            this.emptySpaceItem1});
            this.layoutControlGroup61.Name = "Root";
            this.layoutControlGroup61.Size = new System.Drawing.Size(764, 67);
            this.layoutControlGroup61.Text = "ANFAUUID2";
            // 
            // layoutControlItem35
            // 
            this.layoutControlItem35.Control = this.XMetadatosCheckEdit;
            this.layoutControlItem35.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem35.Name = "layoutControlItem35";
            this.layoutControlItem35.Size = new System.Drawing.Size(176, 23);
            this.layoutControlItem35.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem35.TextVisible = false;
            // 
            // layoutControlItem36
            // 
            this.layoutControlItem36.Control = this.GlobalesCheckEdit;
            this.layoutControlItem36.Location = new System.Drawing.Point(176, 0);
            this.layoutControlItem36.Name = "layoutControlItem36";
            this.layoutControlItem36.Size = new System.Drawing.Size(154, 23);
            this.layoutControlItem36.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem36.TextVisible = false;
            // 
            // layoutControlItem37
            // 
            this.layoutControlItem37.Control = this.UUIDTextEdit;
            this.layoutControlItem37.Location = new System.Drawing.Point(0, 23);
            this.layoutControlItem37.Name = "layoutControlItem37";
            this.layoutControlItem37.Size = new System.Drawing.Size(744, 24);
            this.layoutControlItem37.Text = "UUIDs";
            this.layoutControlItem37.TextSize = new System.Drawing.Size(30, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(330, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(414, 23);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControl7
            // 
            this.layoutControl7.Controls.Add(this.RFCCheckEdit);
            this.layoutControl7.Controls.Add(this.SegCheckEdit);
            this.layoutControl7.Controls.Add(this.MinCheckEdit);
            this.layoutControl7.Controls.Add(this.HoraCheckEdit);
            this.layoutControl7.Location = new System.Drawing.Point(24, 316);
            this.layoutControl7.Name = "layoutControl7";
            this.layoutControl7.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(806, 39, 650, 400);
            this.layoutControl7.Root = this.layoutControlGroup7;
            this.layoutControl7.Size = new System.Drawing.Size(764, 43);
            this.layoutControl7.TabIndex = 4;
            this.layoutControl7.Text = "layoutControl7";
            // 
            // RFCCheckEdit
            // 
            this.RFCCheckEdit.Location = new System.Drawing.Point(566, 12);
            this.RFCCheckEdit.Name = "RFCCheckEdit";
            this.RFCCheckEdit.Properties.Caption = "RFC";
            this.RFCCheckEdit.Size = new System.Drawing.Size(186, 19);
            this.RFCCheckEdit.StyleController = this.layoutControl7;
            this.RFCCheckEdit.TabIndex = 7;
            this.RFCCheckEdit.CheckedChanged += new System.EventHandler(this.RFCCheckEdit_CheckedChanged);
            // 
            // SegCheckEdit
            // 
            this.SegCheckEdit.Location = new System.Drawing.Point(386, 12);
            this.SegCheckEdit.Name = "SegCheckEdit";
            this.SegCheckEdit.Properties.Caption = "Segundo";
            this.SegCheckEdit.Size = new System.Drawing.Size(176, 19);
            this.SegCheckEdit.StyleController = this.layoutControl7;
            this.SegCheckEdit.TabIndex = 6;
            this.SegCheckEdit.CheckedChanged += new System.EventHandler(this.SegCheckEdit_CheckedChanged);
            // 
            // MinCheckEdit
            // 
            this.MinCheckEdit.Location = new System.Drawing.Point(196, 12);
            this.MinCheckEdit.Name = "MinCheckEdit";
            this.MinCheckEdit.Properties.Caption = "Minuto";
            this.MinCheckEdit.Size = new System.Drawing.Size(186, 19);
            this.MinCheckEdit.StyleController = this.layoutControl7;
            this.MinCheckEdit.TabIndex = 5;
            this.MinCheckEdit.CheckedChanged += new System.EventHandler(this.MinCheckEdit_CheckedChanged);
            // 
            // HoraCheckEdit
            // 
            this.HoraCheckEdit.Location = new System.Drawing.Point(12, 12);
            this.HoraCheckEdit.Name = "HoraCheckEdit";
            this.HoraCheckEdit.Properties.Caption = "Hora";
            this.HoraCheckEdit.Size = new System.Drawing.Size(180, 19);
            this.HoraCheckEdit.StyleController = this.layoutControl7;
            this.HoraCheckEdit.TabIndex = 4;
            this.HoraCheckEdit.CheckedChanged += new System.EventHandler(this.HoraCheckEdit_CheckedChanged);
            // 
            // layoutControlGroup7
            // 
            this.layoutControlGroup7.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup7.GroupBordersVisible = false;
            this.layoutControlGroup7.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem31,
            this.layoutControlItem32,
            this.layoutControlItem33,
            this.layoutControlItem34});
            this.layoutControlGroup7.Name = "layoutControlGroup7";
            this.layoutControlGroup7.Size = new System.Drawing.Size(764, 43);
            this.layoutControlGroup7.TextVisible = false;
            // 
            // layoutControlItem31
            // 
            this.layoutControlItem31.Control = this.HoraCheckEdit;
            this.layoutControlItem31.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem31.Name = "layoutControlItem31";
            this.layoutControlItem31.Size = new System.Drawing.Size(184, 23);
            this.layoutControlItem31.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem31.TextVisible = false;
            // 
            // layoutControlItem32
            // 
            this.layoutControlItem32.Control = this.MinCheckEdit;
            this.layoutControlItem32.Location = new System.Drawing.Point(184, 0);
            this.layoutControlItem32.Name = "layoutControlItem32";
            this.layoutControlItem32.Size = new System.Drawing.Size(190, 23);
            this.layoutControlItem32.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem32.TextVisible = false;
            // 
            // layoutControlItem33
            // 
            this.layoutControlItem33.Control = this.SegCheckEdit;
            this.layoutControlItem33.Location = new System.Drawing.Point(374, 0);
            this.layoutControlItem33.Name = "layoutControlItem33";
            this.layoutControlItem33.Size = new System.Drawing.Size(180, 23);
            this.layoutControlItem33.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem33.TextVisible = false;
            // 
            // layoutControlItem34
            // 
            this.layoutControlItem34.Control = this.RFCCheckEdit;
            this.layoutControlItem34.Location = new System.Drawing.Point(554, 0);
            this.layoutControlItem34.Name = "layoutControlItem34";
            this.layoutControlItem34.Size = new System.Drawing.Size(190, 23);
            this.layoutControlItem34.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem34.TextVisible = false;
            // 
            // layoutControl31
            // 
            this.layoutControl31.Controls.Add(this.Num_SolitudescomboBoxEdit);
            this.layoutControl31.Location = new System.Drawing.Point(24, 177);
            this.layoutControl31.Name = "layoutControl31";
            this.layoutControl31.Root = this.layoutControlGroup31;
            this.layoutControl31.Size = new System.Drawing.Size(370, 54);
            this.layoutControl31.TabIndex = 4;
            this.layoutControl31.Text = "layoutControl3";
            // 
            // Num_SolitudescomboBoxEdit
            // 
            this.Num_SolitudescomboBoxEdit.EditValue = "0";
            this.Num_SolitudescomboBoxEdit.Location = new System.Drawing.Point(163, 12);
            this.Num_SolitudescomboBoxEdit.Name = "Num_SolitudescomboBoxEdit";
            this.Num_SolitudescomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.Num_SolitudescomboBoxEdit.Size = new System.Drawing.Size(195, 20);
            this.Num_SolitudescomboBoxEdit.StyleController = this.layoutControl31;
            this.Num_SolitudescomboBoxEdit.TabIndex = 4;
            this.Num_SolitudescomboBoxEdit.EditValueChanged += new System.EventHandler(this.Num_SolitudescomboBoxEdit_EditValueChanged);
            // 
            // layoutControlGroup31
            // 
            this.layoutControlGroup31.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup31.GroupBordersVisible = false;
            this.layoutControlGroup31.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem28,
            this.emptySpaceItem11});
            this.layoutControlGroup31.Name = "layoutControlGroup31";
            this.layoutControlGroup31.Size = new System.Drawing.Size(370, 54);
            this.layoutControlGroup31.TextVisible = false;
            // 
            // layoutControlItem28
            // 
            this.layoutControlItem28.Control = this.Num_SolitudescomboBoxEdit;
            this.layoutControlItem28.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem28.Name = "layoutControlItem28";
            this.layoutControlItem28.Size = new System.Drawing.Size(350, 24);
            this.layoutControlItem28.Text = "Numero de Solicitudes Por dia :";
            this.layoutControlItem28.TextSize = new System.Drawing.Size(148, 13);
            // 
            // emptySpaceItem11
            // 
            this.emptySpaceItem11.AllowHotTrack = false;
            this.emptySpaceItem11.Location = new System.Drawing.Point(0, 24);
            this.emptySpaceItem11.Name = "emptySpaceItem11";
            this.emptySpaceItem11.Size = new System.Drawing.Size(350, 10);
            this.emptySpaceItem11.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControl4
            // 
            this.layoutControl4.Controls.Add(this.SegundosSpinEdit);
            this.layoutControl4.Location = new System.Drawing.Point(422, 177);
            this.layoutControl4.Name = "layoutControl4";
            this.layoutControl4.Root = this.layoutControlGroup41;
            this.layoutControl4.Size = new System.Drawing.Size(366, 54);
            this.layoutControl4.TabIndex = 8;
            this.layoutControl4.Text = "layoutControl4";
            // 
            // SegundosSpinEdit
            // 
            this.SegundosSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.SegundosSpinEdit.Location = new System.Drawing.Point(126, 12);
            this.SegundosSpinEdit.Name = "SegundosSpinEdit";
            this.SegundosSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.SegundosSpinEdit.Size = new System.Drawing.Size(228, 20);
            this.SegundosSpinEdit.StyleController = this.layoutControl4;
            this.SegundosSpinEdit.TabIndex = 4;
            this.SegundosSpinEdit.EditValueChanged += new System.EventHandler(this.SegundosSpinEdit_EditValueChanged);
            // 
            // layoutControlGroup41
            // 
            this.layoutControlGroup41.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup41.GroupBordersVisible = false;
            this.layoutControlGroup41.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem29,
            this.emptySpaceItem61});
            this.layoutControlGroup41.Name = "layoutControlGroup41";
            this.layoutControlGroup41.Size = new System.Drawing.Size(366, 54);
            this.layoutControlGroup41.TextVisible = false;
            // 
            // layoutControlItem29
            // 
            this.layoutControlItem29.Control = this.SegundosSpinEdit;
            this.layoutControlItem29.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem29.Name = "layoutControlItem29";
            this.layoutControlItem29.Size = new System.Drawing.Size(346, 24);
            this.layoutControlItem29.Text = "Particiones en Minutos:";
            this.layoutControlItem29.TextSize = new System.Drawing.Size(111, 13);
            // 
            // emptySpaceItem61
            // 
            this.emptySpaceItem61.AllowHotTrack = false;
            this.emptySpaceItem61.Location = new System.Drawing.Point(0, 24);
            this.emptySpaceItem61.Name = "emptySpaceItem61";
            this.emptySpaceItem61.Size = new System.Drawing.Size(346, 10);
            this.emptySpaceItem61.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem4,
            this.layoutControlItem6,
            this.emptySpaceItem2,
            this.layoutControlGroup2,
            this.layoutControlItem5,
            this.layoutControlItem3,
            this.layoutControlItem17,
            this.layoutControlItem2,
            this.layoutControlItem18,
            this.layoutControlItem19,
            this.layoutControlItem20,
            this.layoutControlItem21,
            this.MinutoInicialLayoutControlItem,
            this.MinutoFinalLayoutControlItem,
            this.HoraFinalLayoutControlItem,
            this.SegundoInicialLayoutControlItem,
            this.SegundoFinalLayoutControlItem,
            this.HoraInicialLayoutControlItem,
            this.emptySpaceItem3,
            this.emptySpaceItem4,
            this.emptySpaceItem5,
            this.layoutControlItem22,
            this.ANFA5ControlGroup,
            this.ANFAUUIDlayoutControlGroup,
            this.ANFA3Group4,
            this.ANFA4ControlGroup,
            this.NominaLayoutControlGroup});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(812, 790);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.SolicitanteLabelControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(792, 23);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.EmisorTextEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 111);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(350, 24);
            this.layoutControlItem4.Text = "RFC Emisor:";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.SolicitudGridControl;
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 666);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(792, 104);
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(0, 23);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(792, 11);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.CustomizationFormText = "Configuraciones";
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem7,
            this.simpleSeparator1,
            this.layoutControlItem13,
            this.simpleLabelItem1,
            this.layoutControlItem8,
            this.layoutControlItem9,
            this.layoutControlItem10,
            this.layoutControlItem11,
            this.layoutControlItem12,
            this.simpleLabelItem2,
            this.layoutControlItem14,
            this.layoutControlItem15});
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 542);
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(792, 124);
            this.layoutControlGroup2.Text = "Configuraciones";
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.ClientescheckEdit;
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 17);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(128, 23);
            this.layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem7.TextVisible = false;
            // 
            // simpleSeparator1
            // 
            this.simpleSeparator1.AllowHotTrack = false;
            this.simpleSeparator1.Location = new System.Drawing.Point(0, 40);
            this.simpleSeparator1.Name = "simpleSeparator1";
            this.simpleSeparator1.Size = new System.Drawing.Size(768, 2);
            // 
            // layoutControlItem13
            // 
            this.layoutControlItem13.Control = this.SobrescribirCompcheckEdit;
            this.layoutControlItem13.Location = new System.Drawing.Point(256, 59);
            this.layoutControlItem13.Name = "layoutControlItem13";
            this.layoutControlItem13.Size = new System.Drawing.Size(255, 23);
            this.layoutControlItem13.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem13.TextVisible = false;
            // 
            // simpleLabelItem1
            // 
            this.simpleLabelItem1.AllowHotTrack = false;
            this.simpleLabelItem1.Location = new System.Drawing.Point(0, 0);
            this.simpleLabelItem1.Name = "simpleLabelItem1";
            this.simpleLabelItem1.Size = new System.Drawing.Size(768, 17);
            this.simpleLabelItem1.Text = "Alta Automática";
            this.simpleLabelItem1.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.ProovedorescheckEdit;
            this.layoutControlItem8.Location = new System.Drawing.Point(128, 17);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(129, 23);
            this.layoutControlItem8.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem8.TextVisible = false;
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.ProductoscheckEdit;
            this.layoutControlItem9.Location = new System.Drawing.Point(257, 17);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(127, 23);
            this.layoutControlItem9.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem9.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.TrabajadorescheckEdit;
            this.layoutControlItem10.Location = new System.Drawing.Point(384, 17);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(113, 23);
            this.layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem10.TextVisible = false;
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.ProvProdcheckEdit;
            this.layoutControlItem11.Location = new System.Drawing.Point(497, 17);
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.Size = new System.Drawing.Size(134, 23);
            this.layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem11.TextVisible = false;
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.TrabProcheckEdit;
            this.layoutControlItem12.Location = new System.Drawing.Point(631, 17);
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.Size = new System.Drawing.Size(137, 23);
            this.layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem12.TextVisible = false;
            // 
            // simpleLabelItem2
            // 
            this.simpleLabelItem2.AllowHotTrack = false;
            this.simpleLabelItem2.CustomizationFormText = "XML y Comprobantes";
            this.simpleLabelItem2.Location = new System.Drawing.Point(0, 42);
            this.simpleLabelItem2.Name = "simpleLabelItem2";
            this.simpleLabelItem2.Size = new System.Drawing.Size(768, 17);
            this.simpleLabelItem2.Text = "XML\'s y Comprobantes";
            this.simpleLabelItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem14
            // 
            this.layoutControlItem14.Control = this.MantenerXMLcheckEdit;
            this.layoutControlItem14.Location = new System.Drawing.Point(0, 59);
            this.layoutControlItem14.Name = "layoutControlItem14";
            this.layoutControlItem14.Size = new System.Drawing.Size(256, 23);
            this.layoutControlItem14.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem14.TextVisible = false;
            // 
            // layoutControlItem15
            // 
            this.layoutControlItem15.Control = this.VisualizarcheckEdit;
            this.layoutControlItem15.Location = new System.Drawing.Point(511, 59);
            this.layoutControlItem15.Name = "layoutControlItem15";
            this.layoutControlItem15.Size = new System.Drawing.Size(257, 23);
            this.layoutControlItem15.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem15.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.ReceptorTextEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(350, 111);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(442, 24);
            this.layoutControlItem5.Text = "RFC Receptor:";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.FinalDateEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(340, 34);
            this.layoutControlItem3.MaxSize = new System.Drawing.Size(340, 24);
            this.layoutControlItem3.MinSize = new System.Drawing.Size(340, 24);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(340, 24);
            this.layoutControlItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem3.Text = "Fecha Final:";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem17
            // 
            this.layoutControlItem17.Control = this.TypeRadioGroup;
            this.layoutControlItem17.Location = new System.Drawing.Point(0, 82);
            this.layoutControlItem17.Name = "layoutControlItem17";
            this.layoutControlItem17.Size = new System.Drawing.Size(350, 29);
            this.layoutControlItem17.Text = "Tipo de Comprobante";
            this.layoutControlItem17.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.InicialDateEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 34);
            this.layoutControlItem2.MaxSize = new System.Drawing.Size(340, 24);
            this.layoutControlItem2.MinSize = new System.Drawing.Size(340, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(340, 24);
            this.layoutControlItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem2.Text = "Fecha Inicial:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem18
            // 
            this.layoutControlItem18.Control = this.SolicitarTipolabelControl;
            this.layoutControlItem18.ControlAlignment = System.Drawing.ContentAlignment.MiddleCenter;
            this.layoutControlItem18.Location = new System.Drawing.Point(350, 82);
            this.layoutControlItem18.Name = "layoutControlItem18";
            this.layoutControlItem18.Size = new System.Drawing.Size(115, 29);
            this.layoutControlItem18.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem18.TextVisible = false;
            // 
            // layoutControlItem19
            // 
            this.layoutControlItem19.Control = this.CFDIcheckEdit;
            this.layoutControlItem19.Location = new System.Drawing.Point(465, 82);
            this.layoutControlItem19.Name = "layoutControlItem19";
            this.layoutControlItem19.Size = new System.Drawing.Size(52, 29);
            this.layoutControlItem19.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem19.TextVisible = false;
            // 
            // layoutControlItem20
            // 
            this.layoutControlItem20.Control = this.MetadatacheckEdit;
            this.layoutControlItem20.Location = new System.Drawing.Point(517, 82);
            this.layoutControlItem20.Name = "layoutControlItem20";
            this.layoutControlItem20.Size = new System.Drawing.Size(80, 29);
            this.layoutControlItem20.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem20.TextVisible = false;
            // 
            // layoutControlItem21
            // 
            this.layoutControlItem21.Control = this.UsarHorasCheckEdit;
            this.layoutControlItem21.Location = new System.Drawing.Point(680, 34);
            this.layoutControlItem21.Name = "layoutControlItem21";
            this.layoutControlItem21.Size = new System.Drawing.Size(112, 24);
            this.layoutControlItem21.Text = "Incluir horas";
            this.layoutControlItem21.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem21.TextVisible = false;
            // 
            // MinutoInicialLayoutControlItem
            // 
            this.MinutoInicialLayoutControlItem.Control = this.MinutoInicialSpinEdit;
            this.MinutoInicialLayoutControlItem.Location = new System.Drawing.Point(188, 58);
            this.MinutoInicialLayoutControlItem.MaxSize = new System.Drawing.Size(75, 24);
            this.MinutoInicialLayoutControlItem.MinSize = new System.Drawing.Size(75, 24);
            this.MinutoInicialLayoutControlItem.Name = "MinutoInicialLayoutControlItem";
            this.MinutoInicialLayoutControlItem.Size = new System.Drawing.Size(75, 24);
            this.MinutoInicialLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.MinutoInicialLayoutControlItem.Text = "Min";
            this.MinutoInicialLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.MinutoInicialLayoutControlItem.TextSize = new System.Drawing.Size(16, 13);
            this.MinutoInicialLayoutControlItem.TextToControlDistance = 5;
            // 
            // MinutoFinalLayoutControlItem
            // 
            this.MinutoFinalLayoutControlItem.Control = this.MinutoFinalSpinEdit;
            this.MinutoFinalLayoutControlItem.Location = new System.Drawing.Point(526, 58);
            this.MinutoFinalLayoutControlItem.MaxSize = new System.Drawing.Size(75, 24);
            this.MinutoFinalLayoutControlItem.MinSize = new System.Drawing.Size(75, 24);
            this.MinutoFinalLayoutControlItem.Name = "MinutoFinalLayoutControlItem";
            this.MinutoFinalLayoutControlItem.Size = new System.Drawing.Size(75, 24);
            this.MinutoFinalLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.MinutoFinalLayoutControlItem.Text = "Min";
            this.MinutoFinalLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.MinutoFinalLayoutControlItem.TextSize = new System.Drawing.Size(16, 13);
            this.MinutoFinalLayoutControlItem.TextToControlDistance = 5;
            // 
            // HoraFinalLayoutControlItem
            // 
            this.HoraFinalLayoutControlItem.Control = this.HoraFinalSpinEdit;
            this.HoraFinalLayoutControlItem.Location = new System.Drawing.Point(444, 58);
            this.HoraFinalLayoutControlItem.MaxSize = new System.Drawing.Size(82, 24);
            this.HoraFinalLayoutControlItem.MinSize = new System.Drawing.Size(82, 24);
            this.HoraFinalLayoutControlItem.Name = "HoraFinalLayoutControlItem";
            this.HoraFinalLayoutControlItem.Size = new System.Drawing.Size(82, 24);
            this.HoraFinalLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.HoraFinalLayoutControlItem.Text = "Hora";
            this.HoraFinalLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.HoraFinalLayoutControlItem.TextSize = new System.Drawing.Size(23, 13);
            this.HoraFinalLayoutControlItem.TextToControlDistance = 5;
            // 
            // SegundoInicialLayoutControlItem
            // 
            this.SegundoInicialLayoutControlItem.Control = this.SegundoInicialSpinEdit;
            this.SegundoInicialLayoutControlItem.Location = new System.Drawing.Point(263, 58);
            this.SegundoInicialLayoutControlItem.MaxSize = new System.Drawing.Size(77, 24);
            this.SegundoInicialLayoutControlItem.MinSize = new System.Drawing.Size(77, 24);
            this.SegundoInicialLayoutControlItem.Name = "SegundoInicialLayoutControlItem";
            this.SegundoInicialLayoutControlItem.Size = new System.Drawing.Size(77, 24);
            this.SegundoInicialLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.SegundoInicialLayoutControlItem.Text = "Seg";
            this.SegundoInicialLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.SegundoInicialLayoutControlItem.TextSize = new System.Drawing.Size(18, 13);
            this.SegundoInicialLayoutControlItem.TextToControlDistance = 5;
            // 
            // SegundoFinalLayoutControlItem
            // 
            this.SegundoFinalLayoutControlItem.Control = this.SegundoFinalSpinEdit;
            this.SegundoFinalLayoutControlItem.Location = new System.Drawing.Point(601, 58);
            this.SegundoFinalLayoutControlItem.MaxSize = new System.Drawing.Size(77, 24);
            this.SegundoFinalLayoutControlItem.MinSize = new System.Drawing.Size(77, 24);
            this.SegundoFinalLayoutControlItem.Name = "SegundoFinalLayoutControlItem";
            this.SegundoFinalLayoutControlItem.Size = new System.Drawing.Size(77, 24);
            this.SegundoFinalLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.SegundoFinalLayoutControlItem.Text = "Seg";
            this.SegundoFinalLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.SegundoFinalLayoutControlItem.TextSize = new System.Drawing.Size(18, 13);
            this.SegundoFinalLayoutControlItem.TextToControlDistance = 5;
            // 
            // HoraInicialLayoutControlItem
            // 
            this.HoraInicialLayoutControlItem.Control = this.HoraInicialSpinEdit;
            this.HoraInicialLayoutControlItem.Location = new System.Drawing.Point(106, 58);
            this.HoraInicialLayoutControlItem.MaxSize = new System.Drawing.Size(82, 24);
            this.HoraInicialLayoutControlItem.MinSize = new System.Drawing.Size(82, 24);
            this.HoraInicialLayoutControlItem.Name = "HoraInicialLayoutControlItem";
            this.HoraInicialLayoutControlItem.Size = new System.Drawing.Size(82, 24);
            this.HoraInicialLayoutControlItem.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.HoraInicialLayoutControlItem.Text = "Hora";
            this.HoraInicialLayoutControlItem.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.HoraInicialLayoutControlItem.TextSize = new System.Drawing.Size(23, 13);
            this.HoraInicialLayoutControlItem.TextToControlDistance = 5;
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.AllowHotTrack = false;
            this.emptySpaceItem3.Location = new System.Drawing.Point(0, 58);
            this.emptySpaceItem3.MaxSize = new System.Drawing.Size(106, 24);
            this.emptySpaceItem3.MinSize = new System.Drawing.Size(106, 24);
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Size = new System.Drawing.Size(106, 24);
            this.emptySpaceItem3.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem4
            // 
            this.emptySpaceItem4.AllowHotTrack = false;
            this.emptySpaceItem4.Location = new System.Drawing.Point(340, 58);
            this.emptySpaceItem4.MaxSize = new System.Drawing.Size(104, 24);
            this.emptySpaceItem4.MinSize = new System.Drawing.Size(104, 24);
            this.emptySpaceItem4.Name = "emptySpaceItem4";
            this.emptySpaceItem4.Size = new System.Drawing.Size(104, 24);
            this.emptySpaceItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem4.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem5
            // 
            this.emptySpaceItem5.AllowHotTrack = false;
            this.emptySpaceItem5.Location = new System.Drawing.Point(678, 58);
            this.emptySpaceItem5.MaxSize = new System.Drawing.Size(92, 24);
            this.emptySpaceItem5.MinSize = new System.Drawing.Size(92, 24);
            this.emptySpaceItem5.Name = "emptySpaceItem5";
            this.emptySpaceItem5.Size = new System.Drawing.Size(114, 24);
            this.emptySpaceItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.emptySpaceItem5.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem22
            // 
            this.layoutControlItem22.Control = this.VerifyCancelCheckEdit;
            this.layoutControlItem22.Location = new System.Drawing.Point(597, 82);
            this.layoutControlItem22.Name = "layoutControlItem22";
            this.layoutControlItem22.Size = new System.Drawing.Size(195, 29);
            this.layoutControlItem22.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem22.TextVisible = false;
            // 
            // ANFA5ControlGroup
            // 
            this.ANFA5ControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem30,
            this.layoutControlItem23,
            this.emptySpaceItem6});
            this.ANFA5ControlGroup.Location = new System.Drawing.Point(0, 235);
            this.ANFA5ControlGroup.Name = "ANFA5ControlGroup";
            this.ANFA5ControlGroup.Size = new System.Drawing.Size(792, 128);
            this.ANFA5ControlGroup.Text = "Solicitudes Por Agrupación";
            // 
            // layoutControlItem30
            // 
            this.layoutControlItem30.Control = this.layoutControl7;
            this.layoutControlItem30.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.layoutControlItem30.CustomizationFormText = "Agrupación";
            this.layoutControlItem30.Location = new System.Drawing.Point(0, 23);
            this.layoutControlItem30.Name = "layoutControlItem30";
            this.layoutControlItem30.Size = new System.Drawing.Size(768, 63);
            this.layoutControlItem30.Text = "Agrupación";
            this.layoutControlItem30.TextLocation = DevExpress.Utils.Locations.Top;
            this.layoutControlItem30.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem23
            // 
            this.layoutControlItem23.Control = this.GlobalesCheckEdit2;
            this.layoutControlItem23.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem23.Name = "layoutControlItem23";
            this.layoutControlItem23.Size = new System.Drawing.Size(139, 23);
            this.layoutControlItem23.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem23.TextVisible = false;
            // 
            // emptySpaceItem6
            // 
            this.emptySpaceItem6.AllowHotTrack = false;
            this.emptySpaceItem6.Location = new System.Drawing.Point(139, 0);
            this.emptySpaceItem6.Name = "emptySpaceItem6";
            this.emptySpaceItem6.Size = new System.Drawing.Size(629, 23);
            this.emptySpaceItem6.TextSize = new System.Drawing.Size(0, 0);
            // 
            // ANFAUUIDlayoutControlGroup
            // 
            this.ANFAUUIDlayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem27});
            this.ANFAUUIDlayoutControlGroup.Location = new System.Drawing.Point(0, 363);
            this.ANFAUUIDlayoutControlGroup.Name = "ANFAUUIDlayoutControlGroup";
            this.ANFAUUIDlayoutControlGroup.Size = new System.Drawing.Size(792, 113);
            this.ANFAUUIDlayoutControlGroup.Text = "Solicitudes Por Listado De UUIDS Separados Por Comas";
            // 
            // layoutControlItem27
            // 
            this.layoutControlItem27.Control = this.layoutControl61;
            this.layoutControlItem27.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.layoutControlItem27.CustomizationFormText = "ANFAUUID";
            this.layoutControlItem27.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem27.Name = "layoutControlItem27";
            this.layoutControlItem27.Size = new System.Drawing.Size(768, 71);
            this.layoutControlItem27.TextLocation = DevExpress.Utils.Locations.Top;
            this.layoutControlItem27.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem27.TextVisible = false;
            // 
            // ANFA3Group4
            // 
            this.ANFA3Group4.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem24});
            this.ANFA3Group4.Location = new System.Drawing.Point(0, 135);
            this.ANFA3Group4.Name = "ANFA3Group4";
            this.ANFA3Group4.Size = new System.Drawing.Size(398, 100);
            this.ANFA3Group4.Text = "Solicitudes Diferentes Por Día";
            // 
            // layoutControlItem24
            // 
            this.layoutControlItem24.Control = this.layoutControl31;
            this.layoutControlItem24.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.layoutControlItem24.CustomizationFormText = "ANFA3";
            this.layoutControlItem24.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem24.Name = "layoutControlItem24";
            this.layoutControlItem24.Size = new System.Drawing.Size(374, 58);
            this.layoutControlItem24.Text = "ANFA3";
            this.layoutControlItem24.TextLocation = DevExpress.Utils.Locations.Top;
            this.layoutControlItem24.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem24.TextVisible = false;
            // 
            // ANFA4ControlGroup
            // 
            this.ANFA4ControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem25});
            this.ANFA4ControlGroup.Location = new System.Drawing.Point(398, 135);
            this.ANFA4ControlGroup.Name = "ANFA4ControlGroup";
            this.ANFA4ControlGroup.Size = new System.Drawing.Size(394, 100);
            this.ANFA4ControlGroup.Text = "Solicitudes Por Día Particionádo En Minutos";
            // 
            // layoutControlItem25
            // 
            this.layoutControlItem25.Control = this.layoutControl4;
            this.layoutControlItem25.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.layoutControlItem25.CustomizationFormText = "ANFA4";
            this.layoutControlItem25.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem25.Name = "layoutControlItem25";
            this.layoutControlItem25.Size = new System.Drawing.Size(370, 58);
            this.layoutControlItem25.Text = "ANFA4";
            this.layoutControlItem25.TextLocation = DevExpress.Utils.Locations.Top;
            this.layoutControlItem25.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem25.TextVisible = false;
            // 
            // NominaLayoutControlGroup
            // 
            this.NominaLayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem26,
            this.emptySpaceItem7});
            this.NominaLayoutControlGroup.Location = new System.Drawing.Point(0, 476);
            this.NominaLayoutControlGroup.Name = "NominaLayoutControlGroup";
            this.NominaLayoutControlGroup.Size = new System.Drawing.Size(792, 66);
            this.NominaLayoutControlGroup.Text = "Solicitudes Por Complementos De Nomina";
            // 
            // layoutControlItem26
            // 
            this.layoutControlItem26.Control = this.ComplementoNominacomboBoxEdit;
            this.layoutControlItem26.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem26.Name = "layoutControlItem26";
            this.layoutControlItem26.Size = new System.Drawing.Size(299, 24);
            this.layoutControlItem26.Text = "Tipo Complemento";
            this.layoutControlItem26.TextSize = new System.Drawing.Size(108, 13);
            // 
            // emptySpaceItem7
            // 
            this.emptySpaceItem7.AllowHotTrack = false;
            this.emptySpaceItem7.Location = new System.Drawing.Point(299, 0);
            this.emptySpaceItem7.Name = "emptySpaceItem7";
            this.emptySpaceItem7.Size = new System.Drawing.Size(469, 24);
            this.emptySpaceItem7.TextSize = new System.Drawing.Size(0, 0);
            // 
            // checkButton1
            // 
            this.checkButton1.Location = new System.Drawing.Point(0, 0);
            this.checkButton1.Name = "checkButton1";
            this.checkButton1.Size = new System.Drawing.Size(75, 23);
            this.checkButton1.TabIndex = 0;
            // 
            // layoutControlItem16
            // 
            this.layoutControlItem16.Control = this.checkButton1;
            this.layoutControlItem16.Location = new System.Drawing.Point(384, 60);
            this.layoutControlItem16.Name = "layoutControlItem16";
            this.layoutControlItem16.Size = new System.Drawing.Size(1, 24);
            this.layoutControlItem16.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem16.TextVisible = false;
            // 
            // gridColumn1
            // 
            this.gridColumn1.Caption = "TipoDeSolicitud";
            this.gridColumn1.FieldName = "Tipo de Solicitud";
            this.gridColumn1.Name = "gridColumn1";
            this.gridColumn1.Visible = true;
            this.gridColumn1.VisibleIndex = 1;
            // 
            // SubmitBarButtonItem1
            // 
            this.SubmitBarButtonItem1.Caption = "Enviar";
            this.SubmitBarButtonItem1.Id = 9;
            this.SubmitBarButtonItem1.Name = "SubmitBarButtonItem1";
            this.SubmitBarButtonItem1.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem35.Text = "Enviar";
            toolTipItem18.LeftIndent = 6;
            toolTipItem18.Text = "Inicia el proceso, en base a los atributos definidos en los campos inferiores.";
            toolTipTitleItem36.LeftIndent = 6;
            toolTipTitleItem36.Text = "RalleNia";
            superToolTip18.Items.Add(toolTipTitleItem35);
            superToolTip18.Items.Add(toolTipItem18);
            superToolTip18.Items.Add(toolTipSeparatorItem17);
            superToolTip18.Items.Add(toolTipTitleItem36);
            this.SubmitBarButtonItem1.SuperTip = superToolTip18;
            // 
            // ActualizarbarButtonItem1
            // 
            this.ActualizarbarButtonItem1.Caption = "Actualizar";
            this.ActualizarbarButtonItem1.Id = 10;
            this.ActualizarbarButtonItem1.Name = "ActualizarbarButtonItem1";
            toolTipTitleItem37.Text = "Actualizar";
            toolTipItem19.LeftIndent = 6;
            toolTipItem19.Text = "Recarga la tabla inferior así como los valores para ver el estado actual de las " +
    "solicitudes.";
            toolTipTitleItem38.LeftIndent = 6;
            toolTipTitleItem38.Text = "RalleNia";
            superToolTip19.Items.Add(toolTipTitleItem37);
            superToolTip19.Items.Add(toolTipItem19);
            superToolTip19.Items.Add(toolTipSeparatorItem18);
            superToolTip19.Items.Add(toolTipTitleItem38);
            this.ActualizarbarButtonItem1.SuperTip = superToolTip19;
            // 
            // CantidadesbarSubItem1
            // 
            this.CantidadesbarSubItem1.Caption = "Fechas";
            this.CantidadesbarSubItem1.Id = 11;
            this.CantidadesbarSubItem1.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItem21),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, this.ConsultadasEbarButtonItem1, DevExpress.XtraBars.BarItemPaintStyle.Standard),
            new DevExpress.XtraBars.LinkPersistInfo(this.ConsultadasRbarButtonItem1)});
            this.CantidadesbarSubItem1.Name = "CantidadesbarSubItem1";
            toolTipTitleItem39.Text = "Fechas";
            toolTipItem20.LeftIndent = 6;
            toolTipItem20.Text = "Herramientas que ayudan a decir el rango de fechas a consultar.";
            toolTipTitleItem40.LeftIndent = 6;
            toolTipTitleItem40.Text = "RalleNia";
            superToolTip20.Items.Add(toolTipTitleItem39);
            superToolTip20.Items.Add(toolTipItem20);
            superToolTip20.Items.Add(toolTipSeparatorItem19);
            superToolTip20.Items.Add(toolTipTitleItem40);
            this.CantidadesbarSubItem1.SuperTip = superToolTip20;
            // 
            // barButtonItem21
            // 
            this.barButtonItem21.Caption = "Analizadas";
            this.barButtonItem21.Id = 13;
            this.barButtonItem21.Name = "barButtonItem21";
            // 
            // ConsultadasEbarButtonItem1
            // 
            this.ConsultadasEbarButtonItem1.Caption = "Consultadas [Emitidos]";
            this.ConsultadasEbarButtonItem1.Id = 12;
            this.ConsultadasEbarButtonItem1.Name = "ConsultadasEbarButtonItem1";
            // 
            // ConsultadasRbarButtonItem1
            // 
            this.ConsultadasRbarButtonItem1.Caption = "Consultadas [Recibidos]";
            this.ConsultadasRbarButtonItem1.Id = 14;
            this.ConsultadasRbarButtonItem1.Name = "ConsultadasRbarButtonItem1";
            // 
            // OptionsRibbonPage1
            // 
            this.OptionsRibbonPage1.Name = "OptionsRibbonPage1";
            this.OptionsRibbonPage1.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup1
            // 
            this.GeneralRibbonPageGroup1.Name = "GeneralRibbonPageGroup1";
            // 
            // SubmitBarButtonItem2
            // 
            this.SubmitBarButtonItem2.Caption = "Enviar";
            this.SubmitBarButtonItem2.Id = 9;
            this.SubmitBarButtonItem2.Name = "SubmitBarButtonItem2";
            this.SubmitBarButtonItem2.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem41.Text = "Enviar";
            toolTipItem21.LeftIndent = 6;
            toolTipItem21.Text = "Inicia el proceso, en base a los atributos definidos en los campos inferiores.";
            toolTipTitleItem42.LeftIndent = 6;
            toolTipTitleItem42.Text = "RalleNia";
            superToolTip21.Items.Add(toolTipTitleItem41);
            superToolTip21.Items.Add(toolTipItem21);
            superToolTip21.Items.Add(toolTipSeparatorItem20);
            superToolTip21.Items.Add(toolTipTitleItem42);
            this.SubmitBarButtonItem2.SuperTip = superToolTip21;
            // 
            // ActualizarbarButtonItem2
            // 
            this.ActualizarbarButtonItem2.Caption = "Actualizar";
            this.ActualizarbarButtonItem2.Id = 10;
            this.ActualizarbarButtonItem2.Name = "ActualizarbarButtonItem2";
            toolTipTitleItem43.Text = "Actualizar";
            toolTipItem22.LeftIndent = 6;
            toolTipItem22.Text = "Recarga la tabla inferior así como los valores para ver el estado actual de las " +
    "solicitudes.";
            toolTipTitleItem44.LeftIndent = 6;
            toolTipTitleItem44.Text = "RalleNia";
            superToolTip22.Items.Add(toolTipTitleItem43);
            superToolTip22.Items.Add(toolTipItem22);
            superToolTip22.Items.Add(toolTipSeparatorItem21);
            superToolTip22.Items.Add(toolTipTitleItem44);
            this.ActualizarbarButtonItem2.SuperTip = superToolTip22;
            // 
            // CantidadesbarSubItem2
            // 
            this.CantidadesbarSubItem2.Caption = "Fechas";
            this.CantidadesbarSubItem2.Id = 11;
            this.CantidadesbarSubItem2.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItem22),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, this.ConsultadasEbarButtonItem2, DevExpress.XtraBars.BarItemPaintStyle.Standard),
            new DevExpress.XtraBars.LinkPersistInfo(this.ConsultadasRbarButtonItem2)});
            this.CantidadesbarSubItem2.Name = "CantidadesbarSubItem2";
            toolTipTitleItem45.Text = "Fechas";
            toolTipItem23.LeftIndent = 6;
            toolTipItem23.Text = "Herramientas que ayudan a decir el rango de fechas a consultar.";
            toolTipTitleItem46.LeftIndent = 6;
            toolTipTitleItem46.Text = "RalleNia";
            superToolTip23.Items.Add(toolTipTitleItem45);
            superToolTip23.Items.Add(toolTipItem23);
            superToolTip23.Items.Add(toolTipSeparatorItem22);
            superToolTip23.Items.Add(toolTipTitleItem46);
            this.CantidadesbarSubItem2.SuperTip = superToolTip23;
            // 
            // barButtonItem22
            // 
            this.barButtonItem22.Caption = "Analizadas";
            this.barButtonItem22.Id = 13;
            this.barButtonItem22.Name = "barButtonItem22";
            // 
            // ConsultadasEbarButtonItem2
            // 
            this.ConsultadasEbarButtonItem2.Caption = "Consultadas [Emitidos]";
            this.ConsultadasEbarButtonItem2.Id = 12;
            this.ConsultadasEbarButtonItem2.Name = "ConsultadasEbarButtonItem2";
            // 
            // ConsultadasRbarButtonItem2
            // 
            this.ConsultadasRbarButtonItem2.Caption = "Consultadas [Recibidos]";
            this.ConsultadasRbarButtonItem2.Id = 14;
            this.ConsultadasRbarButtonItem2.Name = "ConsultadasRbarButtonItem2";
            // 
            // OptionsRibbonPage2
            // 
            this.OptionsRibbonPage2.Name = "OptionsRibbonPage2";
            this.OptionsRibbonPage2.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup2
            // 
            this.GeneralRibbonPageGroup2.Name = "GeneralRibbonPageGroup2";
            // 
            // SubmitBarButtonItem3
            // 
            this.SubmitBarButtonItem3.Caption = "Enviar";
            this.SubmitBarButtonItem3.Id = 9;
            this.SubmitBarButtonItem3.Name = "SubmitBarButtonItem3";
            this.SubmitBarButtonItem3.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large;
            toolTipTitleItem47.Text = "Enviar";
            toolTipItem24.LeftIndent = 6;
            toolTipItem24.Text = "Inicia el proceso, en base a los atributos definidos en los campos inferiores.";
            toolTipTitleItem48.LeftIndent = 6;
            toolTipTitleItem48.Text = "RalleNia";
            superToolTip24.Items.Add(toolTipTitleItem47);
            superToolTip24.Items.Add(toolTipItem24);
            superToolTip24.Items.Add(toolTipSeparatorItem23);
            superToolTip24.Items.Add(toolTipTitleItem48);
            this.SubmitBarButtonItem3.SuperTip = superToolTip24;
            // 
            // ActualizarbarButtonItem3
            // 
            this.ActualizarbarButtonItem3.Caption = "Actualizar";
            this.ActualizarbarButtonItem3.Id = 10;
            this.ActualizarbarButtonItem3.Name = "ActualizarbarButtonItem3";
            toolTipTitleItem49.Text = "Actualizar";
            toolTipItem25.LeftIndent = 6;
            toolTipItem25.Text = "Recarga la tabla inferior así como los valores para ver el estado actual de las " +
    "solicitudes.";
            toolTipTitleItem50.LeftIndent = 6;
            toolTipTitleItem50.Text = "RalleNia";
            superToolTip25.Items.Add(toolTipTitleItem49);
            superToolTip25.Items.Add(toolTipItem25);
            superToolTip25.Items.Add(toolTipSeparatorItem24);
            superToolTip25.Items.Add(toolTipTitleItem50);
            this.ActualizarbarButtonItem3.SuperTip = superToolTip25;
            // 
            // CantidadesbarSubItem3
            // 
            this.CantidadesbarSubItem3.Caption = "Fechas";
            this.CantidadesbarSubItem3.Id = 11;
            this.CantidadesbarSubItem3.LinksPersistInfo.AddRange(new DevExpress.XtraBars.LinkPersistInfo[] {
            new DevExpress.XtraBars.LinkPersistInfo(this.barButtonItem23),
            new DevExpress.XtraBars.LinkPersistInfo(DevExpress.XtraBars.BarLinkUserDefines.PaintStyle, this.ConsultadasEbarButtonItem3, DevExpress.XtraBars.BarItemPaintStyle.Standard),
            new DevExpress.XtraBars.LinkPersistInfo(this.ConsultadasRbarButtonItem3)});
            this.CantidadesbarSubItem3.Name = "CantidadesbarSubItem3";
            toolTipTitleItem51.Text = "Fechas";
            toolTipItem26.LeftIndent = 6;
            toolTipItem26.Text = "Herramientas que ayudan a decir el rango de fechas a consultar.";
            toolTipTitleItem52.LeftIndent = 6;
            toolTipTitleItem52.Text = "RalleNia";
            superToolTip26.Items.Add(toolTipTitleItem51);
            superToolTip26.Items.Add(toolTipItem26);
            superToolTip26.Items.Add(toolTipSeparatorItem25);
            superToolTip26.Items.Add(toolTipTitleItem52);
            this.CantidadesbarSubItem3.SuperTip = superToolTip26;
            // 
            // barButtonItem23
            // 
            this.barButtonItem23.Caption = "Analizadas";
            this.barButtonItem23.Id = 13;
            this.barButtonItem23.Name = "barButtonItem23";
            // 
            // ConsultadasEbarButtonItem3
            // 
            this.ConsultadasEbarButtonItem3.Caption = "Consultadas [Emitidos]";
            this.ConsultadasEbarButtonItem3.Id = 12;
            this.ConsultadasEbarButtonItem3.Name = "ConsultadasEbarButtonItem3";
            // 
            // ConsultadasRbarButtonItem3
            // 
            this.ConsultadasRbarButtonItem3.Caption = "Consultadas [Recibidos]";
            this.ConsultadasRbarButtonItem3.Id = 14;
            this.ConsultadasRbarButtonItem3.Name = "ConsultadasRbarButtonItem3";
            // 
            // OptionsRibbonPage3
            // 
            this.OptionsRibbonPage3.Name = "OptionsRibbonPage3";
            this.OptionsRibbonPage3.Text = "Opciones";
            // 
            // GeneralRibbonPageGroup3
            // 
            this.GeneralRibbonPageGroup3.Name = "GeneralRibbonPageGroup3";
            // 
            // xANC340112
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(812, 951);
            this.DescripcionFormulario = "Formulario que permite realizar las solicitud de una descarga al WebService del " +
    "SAT";
            this.FechaCreacionFormulario = new System.DateTime(2018, 6, 1, 0, 0, 0, 0);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC340112.IconOptions.Icon")));
            this.KeyPreview = true;
            this.Name = "xANC340112";
            this.ProgramadorAutor = "Ing. Pedro Gómez";
            this.Text = "Envio de Solicitud CFDI, Metadatos y VerificaCancelados";
            this.Load += new System.EventHandler(this.xANC340112_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ComplementoNominacomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.VerifyCancelCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraInicialSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoFinalSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoInicialSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraFinalSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoFinalSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoInicialSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MetadatacheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CFDIcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProovedorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceptorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmisorTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductoscheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorescheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProvProdcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabProcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SobrescribirCompcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MantenerXMLcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UsarHorasCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl61)).EndInit();
            this.layoutControl61.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup61)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem35)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem36)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem37)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl7)).EndInit();
            this.layoutControl7.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.RFCCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem31)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem32)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem33)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem34)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl31)).EndInit();
            this.layoutControl31.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.Num_SolitudescomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup31)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem28)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl4)).EndInit();
            this.layoutControl4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.SegundosSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup41)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem29)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem61)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem14)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem15)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem21)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoInicialLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MinutoFinalLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraFinalLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoInicialLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SegundoFinalLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HoraInicialLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem22)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFA5ControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem30)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem23)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFAUUIDlayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem27)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFA3Group4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem24)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ANFA4ControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem25)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.NominaLayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem26)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
