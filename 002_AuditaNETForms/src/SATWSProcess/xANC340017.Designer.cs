using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC340017 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// RFC masks allow empty text; type starts at -1, matching neither option.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC340017));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem footerItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem9 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem10 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem11 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem11 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip12 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem12 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem12 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip13 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem13 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem13 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip14 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem14 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem14 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip15 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem15 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem15 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip16 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem16 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem16 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip17 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem17 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem17 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip18 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem18 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem footerItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip19 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem19 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem19 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip20 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem20 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem20 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip21 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem21 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem21 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip22 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem22 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem22 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem22 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem22 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip23 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem23 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem23 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem23 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem23 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip24 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem24 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem24 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem24 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem24 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip25 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem25 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem25 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem25 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem25 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip26 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem26 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem26 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem26 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem26 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip27 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem27 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem27 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem27 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem27 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip28 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem28 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem28 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem28 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem28 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip29 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem29 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem29 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem29 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem29 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip30 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem30 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem30 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem30 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem30 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip31 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem titleItem31 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem textItem31 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem separatorItem31 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem footerItem31 = new DevExpress.Utils.ToolTipTitleItem();
            this.OptionsRibbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.GeneralRibbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SubmitBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ActualizarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CantidadesbarSubItem = new DevExpress.XtraBars.BarSubItem();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasEbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ConsultadasRbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.GlobalesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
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
            this.XMetadatosCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.UUIDTextEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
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
            this.layoutControlItem19 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem20 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem18 = new DevExpress.XtraLayout.LayoutControlItem();
            this.checkButton1 = new DevExpress.XtraEditors.CheckButton();
            this.layoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            this.EstatusTextEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.layoutControl11 = new DevExpress.XtraLayout.LayoutControl();
            this.GlobalesCheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.TypeRadioGroup1 = new DevExpress.XtraEditors.RadioGroup();
            this.VisualizarcheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.ProovedorescheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.SolicitudGridControl1 = new DevExpress.XtraGrid.GridControl();
            this.SolicitudGridView1 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.FechaGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IdSolicitudGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaInicialGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaFinalGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.EstatusGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescEstatusGridColumn1 = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ReceptorTextEdit1 = new DevExpress.XtraEditors.TextEdit();
            this.EmisorTextEdit1 = new DevExpress.XtraEditors.TextEdit();
            this.FinalDateEdit1 = new DevExpress.XtraEditors.DateEdit();
            this.InicialDateEdit1 = new DevExpress.XtraEditors.DateEdit();
            this.SolicitanteLabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.ClientescheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.ProductoscheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.TrabajadorescheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.ProvProdcheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.TrabProcheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.SobrescribirCompcheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.MantenerXMLcheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.XMetadatosCheckEdit1 = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup11 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem110 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem41 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem61 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup21 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem71 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleSeparator11 = new DevExpress.XtraLayout.SimpleSeparator();
            this.layoutControlItem131 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem11 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem81 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem91 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem101 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem111 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem121 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem21 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.layoutControlItem141 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem151 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem51 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem31 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem171 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem22 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem191 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem181 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem21 = new DevExpress.XtraLayout.LayoutControlItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit.Properties)).BeginInit();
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
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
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
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusTextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl11)).BeginInit();
            this.layoutControl11.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProovedorescheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceptorTextEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmisorTextEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit1.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit1.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductoscheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorescheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProvProdcheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabProcheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SobrescribirCompcheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MantenerXMLcheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem110)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem41)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem61)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup21)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem71)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem131)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem81)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem91)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem101)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem111)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem121)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem21)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem141)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem151)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem51)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem31)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem171)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem22)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem191)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem181)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem21)).BeginInit();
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
            titleItem1.Text = "Enviar";
            textItem1.LeftIndent = 6;
            textItem1.Text = "Inicia el proceso, en base a los atributos definidos en los campos inferiores.";
            footerItem1.LeftIndent = 6;
            footerItem1.Text = "RalleNia";
            superToolTip1.Items.Add(titleItem1);
            superToolTip1.Items.Add(textItem1);
            superToolTip1.Items.Add(separatorItem1);
            superToolTip1.Items.Add(footerItem1);
            this.SubmitBarButtonItem.SuperTip = superToolTip1;
            this.SubmitBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SubmitBarButtonItem_ItemClick);
            // 
            // ActualizarbarButtonItem
            // 
            this.ActualizarbarButtonItem.Caption = "Actualizar";
            this.ActualizarbarButtonItem.Id = 10;
            this.ActualizarbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.update;
            this.ActualizarbarButtonItem.Name = "ActualizarbarButtonItem";
            titleItem2.Text = "Actualizar";
            textItem2.LeftIndent = 6;
            textItem2.Text = "Recarga la tabla inferior así como los valores para ver el estado actual de las solicitudes.";
            footerItem2.LeftIndent = 6;
            footerItem2.Text = "RalleNia";
            superToolTip2.Items.Add(titleItem2);
            superToolTip2.Items.Add(textItem2);
            superToolTip2.Items.Add(separatorItem2);
            superToolTip2.Items.Add(footerItem2);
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
            titleItem3.Text = "Fechas";
            textItem3.LeftIndent = 6;
            textItem3.Text = "Herramientas que ayudan a decir el rango de fechas a consultar.";
            footerItem3.LeftIndent = 6;
            footerItem3.Text = "RalleNia";
            superToolTip3.Items.Add(titleItem3);
            superToolTip3.Items.Add(textItem3);
            superToolTip3.Items.Add(separatorItem3);
            superToolTip3.Items.Add(footerItem3);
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
            this.layoutControl1.Controls.Add(this.GlobalesCheckEdit);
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
            this.layoutControl1.Controls.Add(this.XMetadatosCheckEdit);
            this.layoutControl1.Controls.Add(this.UUIDTextEdit);
            this.layoutControl1.Controls.Add(this.EstatusTextEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(574, 162, 650, 400);
            this.layoutControl1.OptionsFocus.EnableAutoTabOrder = false;
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 438);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // GlobalesCheckEdit
            // 
            this.GlobalesCheckEdit.Location = new System.Drawing.Point(639, 59);
            this.GlobalesCheckEdit.MenuManager = this.RibbonControl;
            this.GlobalesCheckEdit.Name = "GlobalesCheckEdit";
            this.GlobalesCheckEdit.Properties.Caption = "Agregar Globales";
            this.GlobalesCheckEdit.Size = new System.Drawing.Size(139, 19);
            this.GlobalesCheckEdit.StyleController = this.layoutControl1;
            this.GlobalesCheckEdit.TabIndex = 17;
            this.GlobalesCheckEdit.Visible = false;
            // 
            // TypeRadioGroup
            // 
            this.TypeRadioGroup.EditValue = -1;
            this.TypeRadioGroup.Location = new System.Drawing.Point(123, 59);
            this.TypeRadioGroup.MenuManager = this.RibbonControl;
            this.TypeRadioGroup.Name = "TypeRadioGroup";
            this.TypeRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Emitidos", true, 0),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Recibidos", true, 1)});
            this.TypeRadioGroup.Size = new System.Drawing.Size(226, 25);
            this.TypeRadioGroup.StyleController = this.layoutControl1;
            titleItem4.Text = "Tipo de Comprobante";
            textItem4.LeftIndent = 6;
            textItem4.Text = "Seleccione el tipo de comprobante para enviar la solicitud.";
            footerItem4.LeftIndent = 6;
            footerItem4.Text = "RalleNia";
            superToolTip4.Items.Add(titleItem4);
            superToolTip4.Items.Add(textItem4);
            superToolTip4.Items.Add(footerItem4);
            this.TypeRadioGroup.SuperTip = superToolTip4;
            this.TypeRadioGroup.TabIndex = 2;
            this.TypeRadioGroup.SelectedIndexChanged += new System.EventHandler(this.TypeRadioGroup_SelectedIndexChanged);
            // 
            // VisualizarcheckEdit
            // 
            this.VisualizarcheckEdit.Location = new System.Drawing.Point(521, 225);
            this.VisualizarcheckEdit.MenuManager = this.RibbonControl;
            this.VisualizarcheckEdit.Name = "VisualizarcheckEdit";
            this.VisualizarcheckEdit.Properties.Caption = "Ver Reporte";
            this.VisualizarcheckEdit.Size = new System.Drawing.Size(245, 19);
            this.VisualizarcheckEdit.StyleController = this.layoutControl1;
            titleItem5.Text = "Ver Reporte";
            textItem5.LeftIndent = 6;
            textItem5.Text = "Al estar marcada esta casilla se visualizarán los comprobantes apenas termine de descargarse.\r\nNota: Tome en cuenta el número de comprobantes de la solicitud ya que se abrirán todos ellos.";
            footerItem5.LeftIndent = 6;
            footerItem5.Text = "RalleNia";
            superToolTip5.Items.Add(titleItem5);
            superToolTip5.Items.Add(textItem5);
            superToolTip5.Items.Add(separatorItem5);
            superToolTip5.Items.Add(footerItem5);
            this.VisualizarcheckEdit.SuperTip = superToolTip5;
            this.VisualizarcheckEdit.TabIndex = 13;
            // 
            // ProovedorescheckEdit
            // 
            this.ProovedorescheckEdit.Location = new System.Drawing.Point(148, 183);
            this.ProovedorescheckEdit.MenuManager = this.RibbonControl;
            this.ProovedorescheckEdit.Name = "ProovedorescheckEdit";
            this.ProovedorescheckEdit.Properties.Caption = "Proveedores";
            this.ProovedorescheckEdit.Size = new System.Drawing.Size(120, 19);
            this.ProovedorescheckEdit.StyleController = this.layoutControl1;
            titleItem6.Text = "Proveedores";
            textItem6.LeftIndent = 6;
            textItem6.Text = "Atributo que al estar marcado da de alta automáticamente a los proveedores que no existieran en la BD.";
            footerItem6.LeftIndent = 6;
            footerItem6.Text = "RalleNia";
            superToolTip6.Items.Add(titleItem6);
            superToolTip6.Items.Add(textItem6);
            superToolTip6.Items.Add(separatorItem6);
            superToolTip6.Items.Add(footerItem6);
            this.ProovedorescheckEdit.SuperTip = superToolTip6;
            this.ProovedorescheckEdit.TabIndex = 6;
            // 
            // SolicitudGridControl
            // 
            this.SolicitudGridControl.Location = new System.Drawing.Point(12, 260);
            this.SolicitudGridControl.MainView = this.SolicitudGridView;
            this.SolicitudGridControl.MenuManager = this.RibbonControl;
            this.SolicitudGridControl.Name = "SolicitudGridControl";
            this.SolicitudGridControl.Size = new System.Drawing.Size(766, 166);
            this.SolicitudGridControl.TabIndex = 14;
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
            this.DescEstatusGridColumn});
            this.SolicitudGridView.GridControl = this.SolicitudGridControl;
            this.SolicitudGridView.Name = "SolicitudGridView";
            this.SolicitudGridView.OptionsView.ShowGroupPanel = false;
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
            this.IdSolicitudGridColumn.VisibleIndex = 1;
            // 
            // FechaInicialGridColumn
            // 
            this.FechaInicialGridColumn.Caption = "Fecha Inicial";
            this.FechaInicialGridColumn.FieldName = "FechaInicial";
            this.FechaInicialGridColumn.Name = "FechaInicialGridColumn";
            this.FechaInicialGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaInicialGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaInicialGridColumn.Visible = true;
            this.FechaInicialGridColumn.VisibleIndex = 2;
            // 
            // FechaFinalGridColumn
            // 
            this.FechaFinalGridColumn.Caption = "Fecha Final";
            this.FechaFinalGridColumn.FieldName = "FechaFinal";
            this.FechaFinalGridColumn.Name = "FechaFinalGridColumn";
            this.FechaFinalGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaFinalGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaFinalGridColumn.Visible = true;
            this.FechaFinalGridColumn.VisibleIndex = 3;
            // 
            // RFCEmisorGridColumn
            // 
            this.RFCEmisorGridColumn.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            this.RFCEmisorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn.Visible = true;
            this.RFCEmisorGridColumn.VisibleIndex = 4;
            // 
            // RFCReceptorGridColumn
            // 
            this.RFCReceptorGridColumn.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            this.RFCReceptorGridColumn.OptionsColumn.AllowEdit = false;
            this.RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn.Visible = true;
            this.RFCReceptorGridColumn.VisibleIndex = 5;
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
            this.DescEstatusGridColumn.VisibleIndex = 6;
            // 
            // ReceptorTextEdit
            // 
            this.ReceptorTextEdit.Location = new System.Drawing.Point(323, 112);
            this.ReceptorTextEdit.MenuManager = this.RibbonControl;
            this.ReceptorTextEdit.Name = "ReceptorTextEdit";
            this.ReceptorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            this.ReceptorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.ReceptorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            this.ReceptorTextEdit.Properties.ReadOnly = true;
            this.ReceptorTextEdit.Size = new System.Drawing.Size(67, 20);
            this.ReceptorTextEdit.StyleController = this.layoutControl1;
            titleItem7.Text = "RFC Receptor";
            textItem7.LeftIndent = 6;
            textItem7.Text = "Atributo que define el RFC de quien recibe el comprobante (Persona moral o física).";
            footerItem7.LeftIndent = 6;
            footerItem7.Text = "RalleNia";
            superToolTip7.Items.Add(titleItem7);
            superToolTip7.Items.Add(textItem7);
            superToolTip7.Items.Add(separatorItem7);
            superToolTip7.Items.Add(footerItem7);
            this.ReceptorTextEdit.SuperTip = superToolTip7;
            this.ReceptorTextEdit.TabIndex = 4;
            // 
            // EmisorTextEdit
            // 
            this.EmisorTextEdit.Location = new System.Drawing.Point(123, 112);
            this.EmisorTextEdit.MenuManager = this.RibbonControl;
            this.EmisorTextEdit.Name = "EmisorTextEdit";
            this.EmisorTextEdit.Properties.Mask.BeepOnError = true;
            this.EmisorTextEdit.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            this.EmisorTextEdit.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.EmisorTextEdit.Properties.Mask.ShowPlaceHolders = false;
            this.EmisorTextEdit.Properties.ReadOnly = true;
            this.EmisorTextEdit.Size = new System.Drawing.Size(85, 20);
            this.EmisorTextEdit.StyleController = this.layoutControl1;
            titleItem8.Text = "RFC Emisor";
            textItem8.LeftIndent = 6;
            textItem8.Text = "Atributo que define el RFC de quien emite el comprobante (Persona moral o física).";
            footerItem8.LeftIndent = 6;
            footerItem8.Text = "RalleNia";
            superToolTip8.Items.Add(titleItem8);
            superToolTip8.Items.Add(textItem8);
            superToolTip8.Items.Add(separatorItem8);
            superToolTip8.Items.Add(footerItem8);
            this.EmisorTextEdit.SuperTip = superToolTip8;
            this.EmisorTextEdit.TabIndex = 3;
            // 
            // FinalDateEdit
            // 
            this.FinalDateEdit.EditValue = null;
            this.FinalDateEdit.Location = new System.Drawing.Point(464, 35);
            this.FinalDateEdit.MenuManager = this.RibbonControl;
            this.FinalDateEdit.Name = "FinalDateEdit";
            this.FinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Size = new System.Drawing.Size(314, 20);
            this.FinalDateEdit.StyleController = this.layoutControl1;
            titleItem9.Text = "Fecha Final";
            textItem9.LeftIndent = 6;
            textItem9.Text = "Atributo que define la fecha final de la solicitud.";
            footerItem9.LeftIndent = 6;
            footerItem9.Text = "RalleNia";
            superToolTip9.Items.Add(titleItem9);
            superToolTip9.Items.Add(textItem9);
            superToolTip9.Items.Add(separatorItem9);
            superToolTip9.Items.Add(footerItem9);
            this.FinalDateEdit.SuperTip = superToolTip9;
            this.FinalDateEdit.TabIndex = 1;
            // 
            // InicialDateEdit
            // 
            this.InicialDateEdit.EditValue = null;
            this.InicialDateEdit.Location = new System.Drawing.Point(123, 35);
            this.InicialDateEdit.MenuManager = this.RibbonControl;
            this.InicialDateEdit.Name = "InicialDateEdit";
            this.InicialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit.Size = new System.Drawing.Size(226, 20);
            this.InicialDateEdit.StyleController = this.layoutControl1;
            titleItem10.Text = "Fecha Inicial";
            textItem10.LeftIndent = 6;
            textItem10.Text = "Atributo que define la fecha inicial de la solicitud.";
            footerItem10.LeftIndent = 6;
            footerItem10.Text = "RalleNia";
            superToolTip10.Items.Add(titleItem10);
            superToolTip10.Items.Add(textItem10);
            superToolTip10.Items.Add(separatorItem10);
            superToolTip10.Items.Add(footerItem10);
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
            this.ClientescheckEdit.Location = new System.Drawing.Point(24, 183);
            this.ClientescheckEdit.MenuManager = this.RibbonControl;
            this.ClientescheckEdit.Name = "ClientescheckEdit";
            this.ClientescheckEdit.Properties.Caption = "Clientes";
            this.ClientescheckEdit.Size = new System.Drawing.Size(120, 19);
            this.ClientescheckEdit.StyleController = this.layoutControl1;
            titleItem11.Text = "Clientes";
            textItem11.LeftIndent = 6;
            textItem11.Text = "Atributo que al estar marcado da de alta automáticamente a los clientes que no existieran en la BD.";
            footerItem11.LeftIndent = 6;
            footerItem11.Text = "RalleNia";
            superToolTip11.Items.Add(titleItem11);
            superToolTip11.Items.Add(textItem11);
            superToolTip11.Items.Add(separatorItem11);
            superToolTip11.Items.Add(footerItem11);
            this.ClientescheckEdit.SuperTip = superToolTip11;
            this.ClientescheckEdit.TabIndex = 5;
            // 
            // ProductoscheckEdit
            // 
            this.ProductoscheckEdit.Location = new System.Drawing.Point(272, 183);
            this.ProductoscheckEdit.MenuManager = this.RibbonControl;
            this.ProductoscheckEdit.Name = "ProductoscheckEdit";
            this.ProductoscheckEdit.Properties.Caption = "Productos";
            this.ProductoscheckEdit.Size = new System.Drawing.Size(120, 19);
            this.ProductoscheckEdit.StyleController = this.layoutControl1;
            titleItem12.Text = "Productos";
            textItem12.LeftIndent = 6;
            textItem12.Text = "Atributo que al estar marcado da de alta automáticamente a los productos que no existieran en la BD.";
            footerItem12.LeftIndent = 6;
            footerItem12.Text = "RalleNia";
            superToolTip12.Items.Add(titleItem12);
            superToolTip12.Items.Add(textItem12);
            superToolTip12.Items.Add(separatorItem12);
            superToolTip12.Items.Add(footerItem12);
            this.ProductoscheckEdit.SuperTip = superToolTip12;
            this.ProductoscheckEdit.TabIndex = 7;
            // 
            // TrabajadorescheckEdit
            // 
            this.TrabajadorescheckEdit.Location = new System.Drawing.Point(396, 183);
            this.TrabajadorescheckEdit.MenuManager = this.RibbonControl;
            this.TrabajadorescheckEdit.Name = "TrabajadorescheckEdit";
            this.TrabajadorescheckEdit.Properties.Caption = "Trabajadores";
            this.TrabajadorescheckEdit.Size = new System.Drawing.Size(109, 19);
            this.TrabajadorescheckEdit.StyleController = this.layoutControl1;
            titleItem13.Text = "Trabajadores";
            textItem13.LeftIndent = 6;
            textItem13.Text = "Atributo que al estar marcado da de alta automáticamente a los trabajadores que no existieran en la BD.";
            footerItem13.LeftIndent = 6;
            footerItem13.Text = "RalleNia";
            superToolTip13.Items.Add(titleItem13);
            superToolTip13.Items.Add(textItem13);
            superToolTip13.Items.Add(separatorItem13);
            superToolTip13.Items.Add(footerItem13);
            this.TrabajadorescheckEdit.SuperTip = superToolTip13;
            this.TrabajadorescheckEdit.TabIndex = 8;
            // 
            // ProvProdcheckEdit
            // 
            this.ProvProdcheckEdit.Location = new System.Drawing.Point(509, 183);
            this.ProvProdcheckEdit.MenuManager = this.RibbonControl;
            this.ProvProdcheckEdit.Name = "ProvProdcheckEdit";
            this.ProvProdcheckEdit.Properties.Caption = "Proveedor - Producto";
            this.ProvProdcheckEdit.Size = new System.Drawing.Size(125, 19);
            this.ProvProdcheckEdit.StyleController = this.layoutControl1;
            titleItem14.Text = "Proveedor - Producto";
            textItem14.LeftIndent = 6;
            textItem14.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            footerItem14.LeftIndent = 6;
            footerItem14.Text = "RalleNia";
            superToolTip14.Items.Add(titleItem14);
            superToolTip14.Items.Add(textItem14);
            superToolTip14.Items.Add(separatorItem14);
            superToolTip14.Items.Add(footerItem14);
            this.ProvProdcheckEdit.SuperTip = superToolTip14;
            this.ProvProdcheckEdit.TabIndex = 9;
            // 
            // TrabProcheckEdit
            // 
            this.TrabProcheckEdit.Location = new System.Drawing.Point(638, 183);
            this.TrabProcheckEdit.MenuManager = this.RibbonControl;
            this.TrabProcheckEdit.Name = "TrabProcheckEdit";
            this.TrabProcheckEdit.Properties.Caption = "Trabajador - Producto";
            this.TrabProcheckEdit.Size = new System.Drawing.Size(128, 19);
            this.TrabProcheckEdit.StyleController = this.layoutControl1;
            titleItem15.Text = "Trabajador - Producto";
            textItem15.LeftIndent = 6;
            textItem15.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            footerItem15.LeftIndent = 6;
            footerItem15.Text = "RalleNia";
            superToolTip15.Items.Add(titleItem15);
            superToolTip15.Items.Add(textItem15);
            superToolTip15.Items.Add(separatorItem15);
            superToolTip15.Items.Add(footerItem15);
            this.TrabProcheckEdit.SuperTip = superToolTip15;
            this.TrabProcheckEdit.TabIndex = 10;
            // 
            // SobrescribirCompcheckEdit
            // 
            this.SobrescribirCompcheckEdit.Location = new System.Drawing.Point(273, 225);
            this.SobrescribirCompcheckEdit.MenuManager = this.RibbonControl;
            this.SobrescribirCompcheckEdit.Name = "SobrescribirCompcheckEdit";
            this.SobrescribirCompcheckEdit.Properties.Caption = "Sobrescribir Comprobantes Existentes";
            this.SobrescribirCompcheckEdit.Size = new System.Drawing.Size(244, 19);
            this.SobrescribirCompcheckEdit.StyleController = this.layoutControl1;
            titleItem16.Text = "Sobrescribir Comprobantes Existentes";
            textItem16.LeftIndent = 6;
            textItem16.Text = "Al marcar esta casilla se actualizarán los comprobantes que existan en el sistema, mediante el proceso de sobrescribirlos.";
            footerItem16.LeftIndent = 6;
            footerItem16.Text = "RalleNia";
            superToolTip16.Items.Add(titleItem16);
            superToolTip16.Items.Add(textItem16);
            superToolTip16.Items.Add(separatorItem16);
            superToolTip16.Items.Add(footerItem16);
            this.SobrescribirCompcheckEdit.SuperTip = superToolTip16;
            this.SobrescribirCompcheckEdit.TabIndex = 12;
            // 
            // MantenerXMLcheckEdit
            // 
            this.MantenerXMLcheckEdit.Location = new System.Drawing.Point(24, 225);
            this.MantenerXMLcheckEdit.MenuManager = this.RibbonControl;
            this.MantenerXMLcheckEdit.Name = "MantenerXMLcheckEdit";
            this.MantenerXMLcheckEdit.Properties.Caption = "Mantener XML's descargados";
            this.MantenerXMLcheckEdit.Size = new System.Drawing.Size(245, 19);
            this.MantenerXMLcheckEdit.StyleController = this.layoutControl1;
            titleItem17.Text = "Mantener XML's descargados";
            textItem17.LeftIndent = 6;
            textItem17.Text = "Al marcar esta casilla se mantendrá una copia de los XML que se descarguen en el equipo.";
            footerItem17.LeftIndent = 6;
            footerItem17.Text = "RalleNia";
            superToolTip17.Items.Add(titleItem17);
            superToolTip17.Items.Add(textItem17);
            superToolTip17.Items.Add(separatorItem17);
            superToolTip17.Items.Add(footerItem17);
            this.MantenerXMLcheckEdit.SuperTip = superToolTip17;
            this.MantenerXMLcheckEdit.TabIndex = 11;
            // 
            // XMetadatosCheckEdit
            // 
            this.XMetadatosCheckEdit.Location = new System.Drawing.Point(394, 112);
            this.XMetadatosCheckEdit.MenuManager = this.RibbonControl;
            this.XMetadatosCheckEdit.Name = "XMetadatosCheckEdit";
            this.XMetadatosCheckEdit.Properties.Caption = "Descargar UUIDs X Metadatos";
            this.XMetadatosCheckEdit.Size = new System.Drawing.Size(384, 19);
            this.XMetadatosCheckEdit.StyleController = this.layoutControl1;
            this.XMetadatosCheckEdit.TabIndex = 15;
            this.XMetadatosCheckEdit.Visible = false;
            this.XMetadatosCheckEdit.CheckedChanged += new System.EventHandler(this.XMetadatosCheckEdit_CheckedChanged);
            // 
            // UUIDTextEdit
            // 
            this.UUIDTextEdit.Location = new System.Drawing.Point(464, 59);
            this.UUIDTextEdit.MenuManager = this.RibbonControl;
            this.UUIDTextEdit.Name = "UUIDTextEdit";
            this.UUIDTextEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.UUIDTextEdit.Properties.Items.AddRange(new object[] {
            "Nomina11",
            "Nomina12"});
            this.UUIDTextEdit.Size = new System.Drawing.Size(171, 20);
            this.UUIDTextEdit.StyleController = this.layoutControl1;
            this.UUIDTextEdit.TabIndex = 16;
            this.UUIDTextEdit.FormatEditValue += new DevExpress.XtraEditors.Controls.ConvertEditValueEventHandler(this.UUIDTextEdit_FormatEditValue);
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem4,
            this.layoutControlItem6,
            this.layoutControlGroup2,
            this.layoutControlItem5,
            this.layoutControlItem3,
            this.layoutControlItem17,
            this.layoutControlItem2,
            this.layoutControlItem19,
            this.layoutControlItem20,
            this.layoutControlItem18,
            this.layoutControlItem21});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 438);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.SolicitanteLabelControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(770, 23);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.EmisorTextEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 100);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(200, 24);
            this.layoutControlItem4.Text = "RFC Emisor:";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(108, 13);
            this.layoutControlItem4.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.SolicitudGridControl;
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 248);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(770, 170);
            this.layoutControlItem6.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem6.TextVisible = false;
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
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 124);
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(770, 124);
            this.layoutControlGroup2.Text = "Configuraciones";
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.ClientescheckEdit;
            this.layoutControlItem7.Location = new System.Drawing.Point(0, 17);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem7.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem7.TextVisible = false;
            // 
            // simpleSeparator1
            // 
            this.simpleSeparator1.AllowHotTrack = false;
            this.simpleSeparator1.Location = new System.Drawing.Point(0, 40);
            this.simpleSeparator1.Name = "simpleSeparator1";
            this.simpleSeparator1.Size = new System.Drawing.Size(746, 2);
            // 
            // layoutControlItem13
            // 
            this.layoutControlItem13.Control = this.SobrescribirCompcheckEdit;
            this.layoutControlItem13.Location = new System.Drawing.Point(249, 59);
            this.layoutControlItem13.Name = "layoutControlItem13";
            this.layoutControlItem13.Size = new System.Drawing.Size(248, 23);
            this.layoutControlItem13.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem13.TextVisible = false;
            // 
            // simpleLabelItem1
            // 
            this.simpleLabelItem1.AllowHotTrack = false;
            this.simpleLabelItem1.Location = new System.Drawing.Point(0, 0);
            this.simpleLabelItem1.Name = "simpleLabelItem1";
            this.simpleLabelItem1.Size = new System.Drawing.Size(746, 17);
            this.simpleLabelItem1.Text = "Alta Automática";
            this.simpleLabelItem1.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.ProovedorescheckEdit;
            this.layoutControlItem8.Location = new System.Drawing.Point(124, 17);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem8.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem8.TextVisible = false;
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.ProductoscheckEdit;
            this.layoutControlItem9.Location = new System.Drawing.Point(248, 17);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem9.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem9.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.TrabajadorescheckEdit;
            this.layoutControlItem10.Location = new System.Drawing.Point(372, 17);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(113, 23);
            this.layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem10.TextVisible = false;
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.ProvProdcheckEdit;
            this.layoutControlItem11.Location = new System.Drawing.Point(485, 17);
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.Size = new System.Drawing.Size(129, 23);
            this.layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem11.TextVisible = false;
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.TrabProcheckEdit;
            this.layoutControlItem12.Location = new System.Drawing.Point(614, 17);
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.Size = new System.Drawing.Size(132, 23);
            this.layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem12.TextVisible = false;
            // 
            // simpleLabelItem2
            // 
            this.simpleLabelItem2.AllowHotTrack = false;
            this.simpleLabelItem2.CustomizationFormText = "XML y Comprobantes";
            this.simpleLabelItem2.Location = new System.Drawing.Point(0, 42);
            this.simpleLabelItem2.Name = "simpleLabelItem2";
            this.simpleLabelItem2.Size = new System.Drawing.Size(746, 17);
            this.simpleLabelItem2.Text = "XML's y Comprobantes";
            this.simpleLabelItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem14
            // 
            this.layoutControlItem14.Control = this.MantenerXMLcheckEdit;
            this.layoutControlItem14.Location = new System.Drawing.Point(0, 59);
            this.layoutControlItem14.Name = "layoutControlItem14";
            this.layoutControlItem14.Size = new System.Drawing.Size(249, 23);
            this.layoutControlItem14.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem14.TextVisible = false;
            // 
            // layoutControlItem15
            // 
            this.layoutControlItem15.Control = this.VisualizarcheckEdit;
            this.layoutControlItem15.Location = new System.Drawing.Point(497, 59);
            this.layoutControlItem15.Name = "layoutControlItem15";
            this.layoutControlItem15.Size = new System.Drawing.Size(249, 23);
            this.layoutControlItem15.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem15.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.ReceptorTextEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(200, 100);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(182, 24);
            this.layoutControlItem5.Text = "RFC Receptor:";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(108, 13);
            this.layoutControlItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.FinalDateEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(341, 23);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(429, 24);
            this.layoutControlItem3.Text = "Fecha Final:";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem17
            // 
            this.layoutControlItem17.Control = this.TypeRadioGroup;
            this.layoutControlItem17.Location = new System.Drawing.Point(0, 47);
            this.layoutControlItem17.Name = "layoutControlItem17";
            this.layoutControlItem17.Size = new System.Drawing.Size(341, 29);
            this.layoutControlItem17.Text = "Tipo de Comprobante";
            this.layoutControlItem17.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.InicialDateEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 23);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem2.Text = "Fecha Inicial:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem19
            // 
            this.layoutControlItem19.Control = this.GlobalesCheckEdit;
            this.layoutControlItem19.Location = new System.Drawing.Point(627, 47);
            this.layoutControlItem19.Name = "layoutControlItem19";
            this.layoutControlItem19.Size = new System.Drawing.Size(143, 53);
            this.layoutControlItem19.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem19.TextVisible = false;
            // 
            // layoutControlItem20
            // 
            this.layoutControlItem20.Control = this.UUIDTextEdit;
            this.layoutControlItem20.Location = new System.Drawing.Point(341, 47);
            this.layoutControlItem20.Name = "layoutControlItem20";
            this.layoutControlItem20.Size = new System.Drawing.Size(286, 53);
            this.layoutControlItem20.Text = "Tipo Complemento";
            this.layoutControlItem20.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem18
            // 
            this.layoutControlItem18.Control = this.XMetadatosCheckEdit;
            this.layoutControlItem18.Location = new System.Drawing.Point(382, 100);
            this.layoutControlItem18.Name = "layoutControlItem18";
            this.layoutControlItem18.Size = new System.Drawing.Size(388, 24);
            this.layoutControlItem18.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem18.TextVisible = false;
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
            // EstatusTextEdit
            // 
            this.EstatusTextEdit.Location = new System.Drawing.Point(123, 88);
            this.EstatusTextEdit.Name = "EstatusTextEdit";
            this.EstatusTextEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EstatusTextEdit.Properties.Items.AddRange(new object[] {
            "Vigentes",
            "Cancelados"});
            this.EstatusTextEdit.Size = new System.Drawing.Size(226, 20);
            this.EstatusTextEdit.StyleController = this.layoutControl1;
            this.EstatusTextEdit.TabIndex = 16;
            // 
            // layoutControl11
            // 
            this.layoutControl11.Controls.Add(this.GlobalesCheckEdit1);
            this.layoutControl11.Controls.Add(this.TypeRadioGroup1);
            this.layoutControl11.Controls.Add(this.VisualizarcheckEdit1);
            this.layoutControl11.Controls.Add(this.ProovedorescheckEdit1);
            this.layoutControl11.Controls.Add(this.SolicitudGridControl1);
            this.layoutControl11.Controls.Add(this.FinalDateEdit1);
            this.layoutControl11.Controls.Add(this.InicialDateEdit1);
            this.layoutControl11.Controls.Add(this.SolicitanteLabelControl1);
            this.layoutControl11.Controls.Add(this.ClientescheckEdit1);
            this.layoutControl11.Controls.Add(this.ProductoscheckEdit1);
            this.layoutControl11.Controls.Add(this.TrabajadorescheckEdit1);
            this.layoutControl11.Controls.Add(this.ProvProdcheckEdit1);
            this.layoutControl11.Controls.Add(this.TrabProcheckEdit1);
            this.layoutControl11.Controls.Add(this.SobrescribirCompcheckEdit1);
            this.layoutControl11.Controls.Add(this.MantenerXMLcheckEdit1);
            this.layoutControl11.Controls.Add(this.ReceptorTextEdit1);
            this.layoutControl11.Controls.Add(this.EmisorTextEdit1);
            this.layoutControl11.Controls.Add(this.XMetadatosCheckEdit1);
            this.layoutControl11.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl11.Location = new System.Drawing.Point(0, 0);
            this.layoutControl11.Name = "layoutControl11";
            this.layoutControl11.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(574, 162, 650, 400);
            this.layoutControl11.OptionsFocus.EnableAutoTabOrder = false;
            this.layoutControl11.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl11.Root = this.layoutControlGroup11;
            this.layoutControl11.Size = new System.Drawing.Size(790, 438);
            this.layoutControl11.TabIndex = 0;
            this.layoutControl11.Text = "layoutControl1";
            // 
            // GlobalesCheckEdit1
            // 
            this.GlobalesCheckEdit1.Location = new System.Drawing.Point(341, 59);
            this.GlobalesCheckEdit1.Name = "GlobalesCheckEdit1";
            this.GlobalesCheckEdit1.Properties.Caption = "Agregar Globales";
            this.GlobalesCheckEdit1.Size = new System.Drawing.Size(437, 19);
            this.GlobalesCheckEdit1.StyleController = this.layoutControl11;
            this.GlobalesCheckEdit1.TabIndex = 17;
            // 
            // TypeRadioGroup1
            // 
            this.TypeRadioGroup1.EditValue = -1;
            this.TypeRadioGroup1.Location = new System.Drawing.Point(124, 59);
            this.TypeRadioGroup1.Name = "TypeRadioGroup1";
            this.TypeRadioGroup1.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(0, "Emitidos", true, 0),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(1, "Recibidos", true, 1)});
            this.TypeRadioGroup1.Size = new System.Drawing.Size(213, 25);
            this.TypeRadioGroup1.StyleController = this.layoutControl11;
            titleItem18.Text = "Tipo de Comprobante";
            textItem18.LeftIndent = 6;
            textItem18.Text = "Seleccione el tipo de comprobante para enviar la solicitud.";
            footerItem18.LeftIndent = 6;
            footerItem18.Text = "RalleNia";
            superToolTip18.Items.Add(titleItem18);
            superToolTip18.Items.Add(textItem18);
            superToolTip18.Items.Add(footerItem18);
            this.TypeRadioGroup1.SuperTip = superToolTip18;
            this.TypeRadioGroup1.TabIndex = 2;
            // 
            // VisualizarcheckEdit1
            // 
            this.VisualizarcheckEdit1.Location = new System.Drawing.Point(521, 201);
            this.VisualizarcheckEdit1.Name = "VisualizarcheckEdit1";
            this.VisualizarcheckEdit1.Properties.Caption = "Ver Reporte";
            this.VisualizarcheckEdit1.Size = new System.Drawing.Size(245, 19);
            this.VisualizarcheckEdit1.StyleController = this.layoutControl11;
            titleItem19.Text = "Ver Reporte";
            textItem19.LeftIndent = 6;
            textItem19.Text = "Al estar marcada esta casilla se visualizarán los comprobantes apenas termine de descargarse.\r\nNota: Tome en cuenta el número de comprobantes de la solicitud ya que se abrirán todos ellos.";
            footerItem19.LeftIndent = 6;
            footerItem19.Text = "RalleNia";
            superToolTip19.Items.Add(titleItem19);
            superToolTip19.Items.Add(textItem19);
            superToolTip19.Items.Add(separatorItem19);
            superToolTip19.Items.Add(footerItem19);
            this.VisualizarcheckEdit1.SuperTip = superToolTip19;
            this.VisualizarcheckEdit1.TabIndex = 13;
            // 
            // ProovedorescheckEdit1
            // 
            this.ProovedorescheckEdit1.Location = new System.Drawing.Point(148, 159);
            this.ProovedorescheckEdit1.Name = "ProovedorescheckEdit1";
            this.ProovedorescheckEdit1.Properties.Caption = "Proveedores";
            this.ProovedorescheckEdit1.Size = new System.Drawing.Size(120, 19);
            this.ProovedorescheckEdit1.StyleController = this.layoutControl11;
            titleItem20.Text = "Proveedores";
            textItem20.LeftIndent = 6;
            textItem20.Text = "Atributo que al estar marcado da de alta automáticamente a los proveedores que no existieran en la BD.";
            footerItem20.LeftIndent = 6;
            footerItem20.Text = "RalleNia";
            superToolTip20.Items.Add(titleItem20);
            superToolTip20.Items.Add(textItem20);
            superToolTip20.Items.Add(separatorItem20);
            superToolTip20.Items.Add(footerItem20);
            this.ProovedorescheckEdit1.SuperTip = superToolTip20;
            this.ProovedorescheckEdit1.TabIndex = 6;
            // 
            // SolicitudGridControl1
            // 
            this.SolicitudGridControl1.Location = new System.Drawing.Point(12, 236);
            this.SolicitudGridControl1.MainView = this.SolicitudGridView1;
            this.SolicitudGridControl1.Name = "SolicitudGridControl1";
            this.SolicitudGridControl1.Size = new System.Drawing.Size(766, 190);
            this.SolicitudGridControl1.TabIndex = 14;
            this.SolicitudGridControl1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.SolicitudGridView1});
            // 
            // SolicitudGridView1
            // 
            this.SolicitudGridView1.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.FechaGridColumn1,
            this.IdSolicitudGridColumn1,
            this.FechaInicialGridColumn1,
            this.FechaFinalGridColumn1,
            this.RFCEmisorGridColumn1,
            this.RFCReceptorGridColumn1,
            this.EstatusGridColumn1,
            this.DescEstatusGridColumn1});
            this.SolicitudGridView1.GridControl = this.SolicitudGridControl1;
            this.SolicitudGridView1.Name = "SolicitudGridView1";
            this.SolicitudGridView1.OptionsView.ShowGroupPanel = false;
            this.SolicitudGridView1.OptionsView.ShowViewCaption = true;
            this.SolicitudGridView1.ViewCaption = "Solicitudes de Descarga Enviadas";
            // 
            // FechaGridColumn1
            // 
            this.FechaGridColumn1.Caption = "Fecha Solicitud";
            this.FechaGridColumn1.FieldName = "FechaSolicitud";
            this.FechaGridColumn1.Name = "FechaGridColumn1";
            this.FechaGridColumn1.OptionsColumn.AllowEdit = false;
            this.FechaGridColumn1.OptionsColumn.ReadOnly = true;
            this.FechaGridColumn1.Visible = true;
            this.FechaGridColumn1.VisibleIndex = 0;
            // 
            // IdSolicitudGridColumn1
            // 
            this.IdSolicitudGridColumn1.Caption = "Id Solicitud";
            this.IdSolicitudGridColumn1.FieldName = "IdSolicitud";
            this.IdSolicitudGridColumn1.Name = "IdSolicitudGridColumn1";
            this.IdSolicitudGridColumn1.OptionsColumn.AllowEdit = false;
            this.IdSolicitudGridColumn1.OptionsColumn.ReadOnly = true;
            this.IdSolicitudGridColumn1.Visible = true;
            this.IdSolicitudGridColumn1.VisibleIndex = 1;
            // 
            // FechaInicialGridColumn1
            // 
            this.FechaInicialGridColumn1.Caption = "Fecha Inicial";
            this.FechaInicialGridColumn1.FieldName = "FechaInicial";
            this.FechaInicialGridColumn1.Name = "FechaInicialGridColumn1";
            this.FechaInicialGridColumn1.OptionsColumn.AllowEdit = false;
            this.FechaInicialGridColumn1.OptionsColumn.ReadOnly = true;
            this.FechaInicialGridColumn1.Visible = true;
            this.FechaInicialGridColumn1.VisibleIndex = 2;
            // 
            // FechaFinalGridColumn1
            // 
            this.FechaFinalGridColumn1.Caption = "Fecha Final";
            this.FechaFinalGridColumn1.FieldName = "FechaFinal";
            this.FechaFinalGridColumn1.Name = "FechaFinalGridColumn1";
            this.FechaFinalGridColumn1.OptionsColumn.AllowEdit = false;
            this.FechaFinalGridColumn1.OptionsColumn.ReadOnly = true;
            this.FechaFinalGridColumn1.Visible = true;
            this.FechaFinalGridColumn1.VisibleIndex = 3;
            // 
            // RFCEmisorGridColumn1
            // 
            this.RFCEmisorGridColumn1.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn1.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn1.Name = "RFCEmisorGridColumn1";
            this.RFCEmisorGridColumn1.OptionsColumn.AllowEdit = false;
            this.RFCEmisorGridColumn1.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn1.Visible = true;
            this.RFCEmisorGridColumn1.VisibleIndex = 4;
            // 
            // RFCReceptorGridColumn1
            // 
            this.RFCReceptorGridColumn1.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn1.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn1.Name = "RFCReceptorGridColumn1";
            this.RFCReceptorGridColumn1.OptionsColumn.AllowEdit = false;
            this.RFCReceptorGridColumn1.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn1.Visible = true;
            this.RFCReceptorGridColumn1.VisibleIndex = 5;
            // 
            // EstatusGridColumn1
            // 
            this.EstatusGridColumn1.Caption = "Valor Estatus ";
            this.EstatusGridColumn1.FieldName = "EstatusAuditaNET";
            this.EstatusGridColumn1.Name = "EstatusGridColumn1";
            this.EstatusGridColumn1.OptionsColumn.AllowEdit = false;
            this.EstatusGridColumn1.OptionsColumn.ReadOnly = true;
            // 
            // DescEstatusGridColumn1
            // 
            this.DescEstatusGridColumn1.Caption = "Estatus";
            this.DescEstatusGridColumn1.FieldName = "DescEstatusAuditaNET";
            this.DescEstatusGridColumn1.Name = "DescEstatusGridColumn1";
            this.DescEstatusGridColumn1.OptionsColumn.AllowEdit = false;
            this.DescEstatusGridColumn1.OptionsColumn.ReadOnly = true;
            this.DescEstatusGridColumn1.Visible = true;
            this.DescEstatusGridColumn1.VisibleIndex = 6;
            // 
            // ReceptorTextEdit1
            // 
            this.ReceptorTextEdit1.Location = new System.Drawing.Point(290, 88);
            this.ReceptorTextEdit1.Name = "ReceptorTextEdit1";
            this.ReceptorTextEdit1.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            this.ReceptorTextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.ReceptorTextEdit1.Properties.Mask.ShowPlaceHolders = false;
            this.ReceptorTextEdit1.Properties.ReadOnly = true;
            this.ReceptorTextEdit1.Size = new System.Drawing.Size(50, 20);
            this.ReceptorTextEdit1.StyleController = this.layoutControl11;
            titleItem21.Text = "RFC Receptor";
            textItem21.LeftIndent = 6;
            textItem21.Text = "Atributo que define el RFC de quien recibe el comprobante (Persona moral o física).";
            footerItem21.LeftIndent = 6;
            footerItem21.Text = "RalleNia";
            superToolTip21.Items.Add(titleItem21);
            superToolTip21.Items.Add(textItem21);
            superToolTip21.Items.Add(separatorItem21);
            superToolTip21.Items.Add(footerItem21);
            this.ReceptorTextEdit1.SuperTip = superToolTip21;
            this.ReceptorTextEdit1.TabIndex = 4;
            this.ReceptorTextEdit1.Visible = false;
            // 
            // EmisorTextEdit1
            // 
            this.EmisorTextEdit1.Location = new System.Drawing.Point(124, 88);
            this.EmisorTextEdit1.Name = "EmisorTextEdit1";
            this.EmisorTextEdit1.Properties.Mask.BeepOnError = true;
            this.EmisorTextEdit1.Properties.Mask.EditMask = "([A-ZÑ\\x26]{3,4}([0-9]{2})(0[1-9]|1[0-2])(0[1-9]|1[0-9]|2[0-9]|3[0-1])([A-Z]|[0-9]){2}([A]|[0-9]){1})?";
            this.EmisorTextEdit1.Properties.Mask.MaskType = DevExpress.XtraEditors.Mask.MaskType.RegEx;
            this.EmisorTextEdit1.Properties.Mask.ShowPlaceHolders = false;
            this.EmisorTextEdit1.Properties.ReadOnly = true;
            this.EmisorTextEdit1.Size = new System.Drawing.Size(50, 20);
            this.EmisorTextEdit1.StyleController = this.layoutControl11;
            titleItem22.Text = "RFC Emisor";
            textItem22.LeftIndent = 6;
            textItem22.Text = "Atributo que define el RFC de quien emite el comprobante (Persona moral o física).";
            footerItem22.LeftIndent = 6;
            footerItem22.Text = "RalleNia";
            superToolTip22.Items.Add(titleItem22);
            superToolTip22.Items.Add(textItem22);
            superToolTip22.Items.Add(separatorItem22);
            superToolTip22.Items.Add(footerItem22);
            this.EmisorTextEdit1.SuperTip = superToolTip22;
            this.EmisorTextEdit1.TabIndex = 3;
            this.EmisorTextEdit1.Visible = false;
            // 
            // FinalDateEdit1
            // 
            this.FinalDateEdit1.EditValue = null;
            this.FinalDateEdit1.Location = new System.Drawing.Point(470, 35);
            this.FinalDateEdit1.Name = "FinalDateEdit1";
            this.FinalDateEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit1.Size = new System.Drawing.Size(308, 20);
            this.FinalDateEdit1.StyleController = this.layoutControl11;
            titleItem23.Text = "Fecha Final";
            textItem23.LeftIndent = 6;
            textItem23.Text = "Atributo que define la fecha final de la solicitud.";
            footerItem23.LeftIndent = 6;
            footerItem23.Text = "RalleNia";
            superToolTip23.Items.Add(titleItem23);
            superToolTip23.Items.Add(textItem23);
            superToolTip23.Items.Add(separatorItem23);
            superToolTip23.Items.Add(footerItem23);
            this.FinalDateEdit1.SuperTip = superToolTip23;
            this.FinalDateEdit1.TabIndex = 1;
            // 
            // InicialDateEdit1
            // 
            this.InicialDateEdit1.EditValue = null;
            this.InicialDateEdit1.Location = new System.Drawing.Point(124, 35);
            this.InicialDateEdit1.Name = "InicialDateEdit1";
            this.InicialDateEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InicialDateEdit1.Size = new System.Drawing.Size(230, 20);
            this.InicialDateEdit1.StyleController = this.layoutControl11;
            titleItem24.Text = "Fecha Inicial";
            textItem24.LeftIndent = 6;
            textItem24.Text = "Atributo que define la fecha inicial de la solicitud.";
            footerItem24.LeftIndent = 6;
            footerItem24.Text = "RalleNia";
            superToolTip24.Items.Add(titleItem24);
            superToolTip24.Items.Add(textItem24);
            superToolTip24.Items.Add(separatorItem24);
            superToolTip24.Items.Add(footerItem24);
            this.InicialDateEdit1.SuperTip = superToolTip24;
            this.InicialDateEdit1.TabIndex = 0;
            // 
            // SolicitanteLabelControl1
            // 
            this.SolicitanteLabelControl1.Appearance.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.SolicitanteLabelControl1.Appearance.Options.UseFont = true;
            this.SolicitanteLabelControl1.Location = new System.Drawing.Point(12, 12);
            this.SolicitanteLabelControl1.Name = "SolicitanteLabelControl1";
            this.SolicitanteLabelControl1.Size = new System.Drawing.Size(100, 19);
            this.SolicitanteLabelControl1.StyleController = this.layoutControl11;
            this.SolicitanteLabelControl1.TabIndex = 0;
            this.SolicitanteLabelControl1.Text = "RFCSolicitante";
            // 
            // ClientescheckEdit1
            // 
            this.ClientescheckEdit1.Location = new System.Drawing.Point(24, 159);
            this.ClientescheckEdit1.Name = "ClientescheckEdit1";
            this.ClientescheckEdit1.Properties.Caption = "Clientes";
            this.ClientescheckEdit1.Size = new System.Drawing.Size(120, 19);
            this.ClientescheckEdit1.StyleController = this.layoutControl11;
            titleItem25.Text = "Clientes";
            textItem25.LeftIndent = 6;
            textItem25.Text = "Atributo que al estar marcado da de alta automáticamente a los clientes que no existieran en la BD.";
            footerItem25.LeftIndent = 6;
            footerItem25.Text = "RalleNia";
            superToolTip25.Items.Add(titleItem25);
            superToolTip25.Items.Add(textItem25);
            superToolTip25.Items.Add(separatorItem25);
            superToolTip25.Items.Add(footerItem25);
            this.ClientescheckEdit1.SuperTip = superToolTip25;
            this.ClientescheckEdit1.TabIndex = 5;
            // 
            // ProductoscheckEdit1
            // 
            this.ProductoscheckEdit1.Location = new System.Drawing.Point(272, 159);
            this.ProductoscheckEdit1.Name = "ProductoscheckEdit1";
            this.ProductoscheckEdit1.Properties.Caption = "Productos";
            this.ProductoscheckEdit1.Size = new System.Drawing.Size(120, 19);
            this.ProductoscheckEdit1.StyleController = this.layoutControl11;
            titleItem26.Text = "Productos";
            textItem26.LeftIndent = 6;
            textItem26.Text = "Atributo que al estar marcado da de alta automáticamente a los productos que no existieran en la BD.";
            footerItem26.LeftIndent = 6;
            footerItem26.Text = "RalleNia";
            superToolTip26.Items.Add(titleItem26);
            superToolTip26.Items.Add(textItem26);
            superToolTip26.Items.Add(separatorItem26);
            superToolTip26.Items.Add(footerItem26);
            this.ProductoscheckEdit1.SuperTip = superToolTip26;
            this.ProductoscheckEdit1.TabIndex = 7;
            // 
            // TrabajadorescheckEdit1
            // 
            this.TrabajadorescheckEdit1.Location = new System.Drawing.Point(396, 159);
            this.TrabajadorescheckEdit1.Name = "TrabajadorescheckEdit1";
            this.TrabajadorescheckEdit1.Properties.Caption = "Trabajadores";
            this.TrabajadorescheckEdit1.Size = new System.Drawing.Size(109, 19);
            this.TrabajadorescheckEdit1.StyleController = this.layoutControl11;
            titleItem27.Text = "Trabajadores";
            textItem27.LeftIndent = 6;
            textItem27.Text = "Atributo que al estar marcado da de alta automáticamente a los trabajadores que no existieran en la BD.";
            footerItem27.LeftIndent = 6;
            footerItem27.Text = "RalleNia";
            superToolTip27.Items.Add(titleItem27);
            superToolTip27.Items.Add(textItem27);
            superToolTip27.Items.Add(separatorItem27);
            superToolTip27.Items.Add(footerItem27);
            this.TrabajadorescheckEdit1.SuperTip = superToolTip27;
            this.TrabajadorescheckEdit1.TabIndex = 8;
            // 
            // ProvProdcheckEdit1
            // 
            this.ProvProdcheckEdit1.Location = new System.Drawing.Point(509, 159);
            this.ProvProdcheckEdit1.Name = "ProvProdcheckEdit1";
            this.ProvProdcheckEdit1.Properties.Caption = "Proveedor - Producto";
            this.ProvProdcheckEdit1.Size = new System.Drawing.Size(125, 19);
            this.ProvProdcheckEdit1.StyleController = this.layoutControl11;
            titleItem28.Text = "Proveedor - Producto";
            textItem28.LeftIndent = 6;
            textItem28.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            footerItem28.LeftIndent = 6;
            footerItem28.Text = "RalleNia";
            superToolTip28.Items.Add(titleItem28);
            superToolTip28.Items.Add(textItem28);
            superToolTip28.Items.Add(separatorItem28);
            superToolTip28.Items.Add(footerItem28);
            this.ProvProdcheckEdit1.SuperTip = superToolTip28;
            this.ProvProdcheckEdit1.TabIndex = 9;
            // 
            // TrabProcheckEdit1
            // 
            this.TrabProcheckEdit1.Location = new System.Drawing.Point(638, 159);
            this.TrabProcheckEdit1.Name = "TrabProcheckEdit1";
            this.TrabProcheckEdit1.Properties.Caption = "Trabajador - Producto";
            this.TrabProcheckEdit1.Size = new System.Drawing.Size(128, 19);
            this.TrabProcheckEdit1.StyleController = this.layoutControl11;
            titleItem29.Text = "Trabajador - Producto";
            textItem29.LeftIndent = 6;
            textItem29.Text = "Atributo que al estar marcado da de alta automáticamente la relacion del proveedor con el producto que no existieran en la BD.";
            footerItem29.LeftIndent = 6;
            footerItem29.Text = "RalleNia";
            superToolTip29.Items.Add(titleItem29);
            superToolTip29.Items.Add(textItem29);
            superToolTip29.Items.Add(separatorItem29);
            superToolTip29.Items.Add(footerItem29);
            this.TrabProcheckEdit1.SuperTip = superToolTip29;
            this.TrabProcheckEdit1.TabIndex = 10;
            // 
            // SobrescribirCompcheckEdit1
            // 
            this.SobrescribirCompcheckEdit1.Location = new System.Drawing.Point(273, 201);
            this.SobrescribirCompcheckEdit1.Name = "SobrescribirCompcheckEdit1";
            this.SobrescribirCompcheckEdit1.Properties.Caption = "Sobrescribir Comprobantes Existentes";
            this.SobrescribirCompcheckEdit1.Size = new System.Drawing.Size(244, 19);
            this.SobrescribirCompcheckEdit1.StyleController = this.layoutControl11;
            titleItem30.Text = "Sobrescribir Comprobantes Existentes";
            textItem30.LeftIndent = 6;
            textItem30.Text = "Al marcar esta casilla se actualizarán los comprobantes que existan en el sistema, mediante el proceso de sobrescribirlos.";
            footerItem30.LeftIndent = 6;
            footerItem30.Text = "RalleNia";
            superToolTip30.Items.Add(titleItem30);
            superToolTip30.Items.Add(textItem30);
            superToolTip30.Items.Add(separatorItem30);
            superToolTip30.Items.Add(footerItem30);
            this.SobrescribirCompcheckEdit1.SuperTip = superToolTip30;
            this.SobrescribirCompcheckEdit1.TabIndex = 12;
            // 
            // MantenerXMLcheckEdit1
            // 
            this.MantenerXMLcheckEdit1.Location = new System.Drawing.Point(24, 201);
            this.MantenerXMLcheckEdit1.Name = "MantenerXMLcheckEdit1";
            this.MantenerXMLcheckEdit1.Properties.Caption = "Mantener XML's descargados";
            this.MantenerXMLcheckEdit1.Size = new System.Drawing.Size(245, 19);
            this.MantenerXMLcheckEdit1.StyleController = this.layoutControl11;
            titleItem31.Text = "Mantener XML's descargados";
            textItem31.LeftIndent = 6;
            textItem31.Text = "Al marcar esta casilla se mantendrá una copia de los XML que se descarguen en el equipo.";
            footerItem31.LeftIndent = 6;
            footerItem31.Text = "RalleNia";
            superToolTip31.Items.Add(titleItem31);
            superToolTip31.Items.Add(textItem31);
            superToolTip31.Items.Add(separatorItem31);
            superToolTip31.Items.Add(footerItem31);
            this.MantenerXMLcheckEdit1.SuperTip = superToolTip31;
            this.MantenerXMLcheckEdit1.TabIndex = 11;
            // 
            // XMetadatosCheckEdit1
            // 
            this.XMetadatosCheckEdit1.Location = new System.Drawing.Point(344, 88);
            this.XMetadatosCheckEdit1.Name = "XMetadatosCheckEdit1";
            this.XMetadatosCheckEdit1.Properties.Caption = "Descargar UUIDs X Metadatos";
            this.XMetadatosCheckEdit1.Size = new System.Drawing.Size(434, 19);
            this.XMetadatosCheckEdit1.StyleController = this.layoutControl11;
            this.XMetadatosCheckEdit1.TabIndex = 15;
            // 
            // layoutControlGroup11
            // 
            this.layoutControlGroup11.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup11.GroupBordersVisible = false;
            this.layoutControlGroup11.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem110,
            this.layoutControlItem41,
            this.layoutControlItem61,
            this.layoutControlGroup21,
            this.layoutControlItem51,
            this.layoutControlItem31,
            this.layoutControlItem171,
            this.layoutControlItem22,
            this.layoutControlItem191,
            this.layoutControlItem181});
            this.layoutControlGroup11.Name = "layoutControlGroup11";
            this.layoutControlGroup11.Size = new System.Drawing.Size(790, 438);
            this.layoutControlGroup11.TextVisible = false;
            // 
            // layoutControlItem110
            // 
            this.layoutControlItem110.Control = this.SolicitanteLabelControl1;
            this.layoutControlItem110.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem110.Name = "layoutControlItem110";
            this.layoutControlItem110.Size = new System.Drawing.Size(770, 23);
            this.layoutControlItem110.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem110.TextVisible = false;
            // 
            // layoutControlItem41
            // 
            this.layoutControlItem41.Control = this.EmisorTextEdit1;
            this.layoutControlItem41.Location = new System.Drawing.Point(0, 76);
            this.layoutControlItem41.Name = "layoutControlItem41";
            this.layoutControlItem41.Size = new System.Drawing.Size(166, 24);
            this.layoutControlItem41.Text = "RFC Emisor:";
            this.layoutControlItem41.TextSize = new System.Drawing.Size(108, 13);
            this.layoutControlItem41.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem61
            // 
            this.layoutControlItem61.Control = this.SolicitudGridControl1;
            this.layoutControlItem61.Location = new System.Drawing.Point(0, 224);
            this.layoutControlItem61.Name = "layoutControlItem61";
            this.layoutControlItem61.Size = new System.Drawing.Size(770, 194);
            this.layoutControlItem61.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem61.TextVisible = false;
            // 
            // layoutControlGroup21
            // 
            this.layoutControlGroup21.CustomizationFormText = "Configuraciones";
            this.layoutControlGroup21.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem71,
            this.simpleSeparator11,
            this.layoutControlItem131,
            this.simpleLabelItem11,
            this.layoutControlItem81,
            this.layoutControlItem91,
            this.layoutControlItem101,
            this.layoutControlItem111,
            this.layoutControlItem121,
            this.simpleLabelItem21,
            this.layoutControlItem141,
            this.layoutControlItem151});
            this.layoutControlGroup21.Location = new System.Drawing.Point(0, 100);
            this.layoutControlGroup21.Name = "layoutControlGroup21";
            this.layoutControlGroup21.Size = new System.Drawing.Size(770, 124);
            this.layoutControlGroup21.Text = "Configuraciones";
            // 
            // layoutControlItem71
            // 
            this.layoutControlItem71.Control = this.ClientescheckEdit1;
            this.layoutControlItem71.Location = new System.Drawing.Point(0, 17);
            this.layoutControlItem71.Name = "layoutControlItem71";
            this.layoutControlItem71.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem71.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem71.TextVisible = false;
            // 
            // simpleSeparator11
            // 
            this.simpleSeparator11.AllowHotTrack = false;
            this.simpleSeparator11.Location = new System.Drawing.Point(0, 40);
            this.simpleSeparator11.Name = "simpleSeparator11";
            this.simpleSeparator11.Size = new System.Drawing.Size(746, 2);
            // 
            // layoutControlItem131
            // 
            this.layoutControlItem131.Control = this.SobrescribirCompcheckEdit1;
            this.layoutControlItem131.Location = new System.Drawing.Point(249, 59);
            this.layoutControlItem131.Name = "layoutControlItem131";
            this.layoutControlItem131.Size = new System.Drawing.Size(248, 23);
            this.layoutControlItem131.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem131.TextVisible = false;
            // 
            // simpleLabelItem11
            // 
            this.simpleLabelItem11.AllowHotTrack = false;
            this.simpleLabelItem11.Location = new System.Drawing.Point(0, 0);
            this.simpleLabelItem11.Name = "simpleLabelItem11";
            this.simpleLabelItem11.Size = new System.Drawing.Size(746, 17);
            this.simpleLabelItem11.Text = "Alta Automática";
            this.simpleLabelItem11.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem81
            // 
            this.layoutControlItem81.Control = this.ProovedorescheckEdit1;
            this.layoutControlItem81.Location = new System.Drawing.Point(124, 17);
            this.layoutControlItem81.Name = "layoutControlItem81";
            this.layoutControlItem81.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem81.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem81.TextVisible = false;
            // 
            // layoutControlItem91
            // 
            this.layoutControlItem91.Control = this.ProductoscheckEdit1;
            this.layoutControlItem91.Location = new System.Drawing.Point(248, 17);
            this.layoutControlItem91.Name = "layoutControlItem91";
            this.layoutControlItem91.Size = new System.Drawing.Size(124, 23);
            this.layoutControlItem91.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem91.TextVisible = false;
            // 
            // layoutControlItem101
            // 
            this.layoutControlItem101.Control = this.TrabajadorescheckEdit1;
            this.layoutControlItem101.Location = new System.Drawing.Point(372, 17);
            this.layoutControlItem101.Name = "layoutControlItem101";
            this.layoutControlItem101.Size = new System.Drawing.Size(113, 23);
            this.layoutControlItem101.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem101.TextVisible = false;
            // 
            // layoutControlItem111
            // 
            this.layoutControlItem111.Control = this.ProvProdcheckEdit1;
            this.layoutControlItem111.Location = new System.Drawing.Point(485, 17);
            this.layoutControlItem111.Name = "layoutControlItem111";
            this.layoutControlItem111.Size = new System.Drawing.Size(129, 23);
            this.layoutControlItem111.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem111.TextVisible = false;
            // 
            // layoutControlItem121
            // 
            this.layoutControlItem121.Control = this.TrabProcheckEdit1;
            this.layoutControlItem121.Location = new System.Drawing.Point(614, 17);
            this.layoutControlItem121.Name = "layoutControlItem121";
            this.layoutControlItem121.Size = new System.Drawing.Size(132, 23);
            this.layoutControlItem121.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem121.TextVisible = false;
            // 
            // simpleLabelItem21
            // 
            this.simpleLabelItem21.AllowHotTrack = false;
            this.simpleLabelItem21.CustomizationFormText = "XML y Comprobantes";
            this.simpleLabelItem21.Location = new System.Drawing.Point(0, 42);
            this.simpleLabelItem21.Name = "simpleLabelItem21";
            this.simpleLabelItem21.Size = new System.Drawing.Size(746, 17);
            this.simpleLabelItem21.Text = "XML's y Comprobantes";
            this.simpleLabelItem21.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem141
            // 
            this.layoutControlItem141.Control = this.MantenerXMLcheckEdit1;
            this.layoutControlItem141.Location = new System.Drawing.Point(0, 59);
            this.layoutControlItem141.Name = "layoutControlItem141";
            this.layoutControlItem141.Size = new System.Drawing.Size(249, 23);
            this.layoutControlItem141.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem141.TextVisible = false;
            // 
            // layoutControlItem151
            // 
            this.layoutControlItem151.Control = this.VisualizarcheckEdit1;
            this.layoutControlItem151.Location = new System.Drawing.Point(497, 59);
            this.layoutControlItem151.Name = "layoutControlItem151";
            this.layoutControlItem151.Size = new System.Drawing.Size(249, 23);
            this.layoutControlItem151.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem151.TextVisible = false;
            // 
            // layoutControlItem51
            // 
            this.layoutControlItem51.Control = this.ReceptorTextEdit1;
            this.layoutControlItem51.Location = new System.Drawing.Point(166, 76);
            this.layoutControlItem51.Name = "layoutControlItem51";
            this.layoutControlItem51.Size = new System.Drawing.Size(166, 24);
            this.layoutControlItem51.Text = "RFC Receptor:";
            this.layoutControlItem51.TextSize = new System.Drawing.Size(108, 13);
            this.layoutControlItem51.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem31
            // 
            this.layoutControlItem31.Control = this.FinalDateEdit1;
            this.layoutControlItem31.Location = new System.Drawing.Point(346, 23);
            this.layoutControlItem31.Name = "layoutControlItem31";
            this.layoutControlItem31.Size = new System.Drawing.Size(424, 24);
            this.layoutControlItem31.Text = "Fecha Final:";
            this.layoutControlItem31.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem171
            // 
            this.layoutControlItem171.Control = this.TypeRadioGroup1;
            this.layoutControlItem171.Location = new System.Drawing.Point(0, 47);
            this.layoutControlItem171.Name = "layoutControlItem171";
            this.layoutControlItem171.Size = new System.Drawing.Size(329, 29);
            this.layoutControlItem171.Text = "Tipo de Comprobante";
            this.layoutControlItem171.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem22
            // 
            this.layoutControlItem22.Control = this.InicialDateEdit1;
            this.layoutControlItem22.Location = new System.Drawing.Point(0, 23);
            this.layoutControlItem22.Name = "layoutControlItem22";
            this.layoutControlItem22.Size = new System.Drawing.Size(346, 24);
            this.layoutControlItem22.Text = "Fecha Inicial:";
            this.layoutControlItem22.TextSize = new System.Drawing.Size(108, 13);
            // 
            // layoutControlItem191
            // 
            this.layoutControlItem191.Control = this.GlobalesCheckEdit1;
            this.layoutControlItem191.Location = new System.Drawing.Point(329, 47);
            this.layoutControlItem191.Name = "layoutControlItem191";
            this.layoutControlItem191.Size = new System.Drawing.Size(441, 29);
            this.layoutControlItem191.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem191.TextVisible = false;
            // 
            // layoutControlItem181
            // 
            this.layoutControlItem181.Control = this.XMetadatosCheckEdit1;
            this.layoutControlItem181.Location = new System.Drawing.Point(332, 76);
            this.layoutControlItem181.Name = "layoutControlItem181";
            this.layoutControlItem181.Size = new System.Drawing.Size(438, 24);
            this.layoutControlItem181.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem181.TextVisible = false;
            // 
            // layoutControlItem21
            // 
            this.layoutControlItem21.Control = this.EstatusTextEdit;
            this.layoutControlItem21.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.layoutControlItem21.CustomizationFormText = "Tipo Complemento";
            this.layoutControlItem21.Location = new System.Drawing.Point(0, 76);
            this.layoutControlItem21.Name = "layoutControlItem21";
            this.layoutControlItem21.Size = new System.Drawing.Size(341, 24);
            this.layoutControlItem21.Text = "Estatus";
            this.layoutControlItem21.TextSize = new System.Drawing.Size(108, 13);
            // 
            // xANC340017
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.DescripcionFormulario = "Formulario que permite realizar las solicitud de una descarga al WebService del SAT";
            this.FechaCreacionFormulario = new System.DateTime(2018, 6, 1, 0, 0, 0, 0);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC340017.IconOptions.Icon")));
            this.KeyPreview = true;
            this.Name = "xANC340017";
            this.ProgramadorAutor = "Ing. Carlos Ejemplo";
            this.Text = "Solicitud";
            this.Load += new System.EventHandler(this.xANC340017_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit.Properties)).EndInit();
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
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UUIDTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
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
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstatusTextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl11)).EndInit();
            this.layoutControl11.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GlobalesCheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TypeRadioGroup1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProovedorescheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridControl1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SolicitudGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceptorTextEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EmisorTextEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit1.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit1.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InicialDateEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientescheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductoscheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorescheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProvProdcheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabProcheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SobrescribirCompcheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MantenerXMLcheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.XMetadatosCheckEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem110)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem41)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem61)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup21)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem71)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem131)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem81)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem91)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem101)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem111)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem121)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem21)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem141)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem151)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem51)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem31)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem171)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem22)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem191)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem181)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem21)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
