namespace AuditaNET.Forms
{
    public partial class xANC130010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC130010));
            DevExpress.Utils.SuperToolTip superTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip7 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem13 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem7 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem14 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip8 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem15 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem8 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem16 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip9 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem17 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem9 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem18 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip10 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem19 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem10 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem20 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip11 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem21 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem11 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem7 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem22 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip12 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem23 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem12 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem8 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem24 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip13 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem25 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem13 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem9 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem26 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip14 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem27 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem14 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem10 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem28 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip15 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem29 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem15 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem11 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem30 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip16 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem31 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem16 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem12 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem32 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip17 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem33 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem17 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem13 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem34 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip18 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem35 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem18 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem14 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem36 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip19 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem37 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem19 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem15 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem38 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip20 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem39 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem20 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem16 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem40 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip21 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem41 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem21 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem17 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem42 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip22 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem43 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem22 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem18 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem44 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip23 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem45 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem23 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem19 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem46 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip24 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem47 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem24 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem20 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem48 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip25 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem49 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem25 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem21 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem50 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip26 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem51 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem26 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem22 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem52 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip27 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem53 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem27 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem23 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem54 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip28 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem55 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem28 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem24 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem56 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip29 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem57 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem29 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem25 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem58 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip30 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem59 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem30 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem26 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem60 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip31 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem61 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem31 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem27 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem62 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip32 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem63 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem32 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem28 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem64 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip33 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem65 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem33 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem29 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem66 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superTip34 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem67 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem34 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem30 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem68 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem31 = new DevExpress.Utils.ToolTipSeparatorItem();
            this.groupControl1 = new DevExpress.XtraEditors.GroupControl();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.comboBoxEditTipoMigracion = new DevExpress.XtraEditors.ComboBoxEdit();
            this.VerResumencheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.MonitorComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.PathOutputbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.DiasAntiguedadspinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.LimpiarBitacoracheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TipoImportacionComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.chkImportarZalbeno = new DevExpress.XtraEditors.CheckEdit();
            this.ForceAnalysisCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.RespaldocomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.DescargaDirectoriobuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.VisualizarcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.RecibidoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.EmitidoslabelControl = new DevExpress.XtraEditors.LabelControl();
            this.cbePartDay1 = new DevExpress.XtraEditors.ComboBoxEdit();
            this.chkTryMonth = new DevExpress.XtraEditors.CheckEdit();
            this.IntervalDayspinEdit1 = new DevExpress.XtraEditors.SpinEdit();
            this.cbePartDay2 = new DevExpress.XtraEditors.ComboBoxEdit();
            this.impDetRadioButton = new System.Windows.Forms.RadioButton();
            this.ImpSumRadioButton = new System.Windows.Forms.RadioButton();
            this.MostrarImpuestoscheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.FormatOutputButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.txtIDProyZalbeno = new DevExpress.XtraEditors.TextEdit();
            this.TipoFechaComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.ContrasenaSATtextEdit = new DevExpress.XtraEditors.TextEdit();
            this.trabajadorProductcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SupplierProductcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProductcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.TrabajadorcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.SuppliercheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ClientcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ImportErrorPathbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.ImportProcessedPathbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.ImportXmlPathbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.RRecibidasPathbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.REmitidasPathbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.FRecibidasPathbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.FEmitidasPathbuttonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.FrecuenciaspinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.DescargacomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.EstadoDeCuentaCombustible = new DevExpress.XtraEditors.CheckEdit();
            this.layoutControlGroup2 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlGroup5 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem35 = new DevExpress.XtraLayout.LayoutControlItem();
            this.EstadoDeCuentaCombustiblelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup6 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem6 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem8 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem9 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup7 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem10 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem11 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem14 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem15 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup9 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.ContrasenaSATlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem7 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup4 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem18 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem33 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup8 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem17 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem21 = new DevExpress.XtraLayout.LayoutControlItem();
            this.gbOptimizaciones = new DevExpress.XtraLayout.LayoutControlGroup();
            this.IntervalDaylayoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem16 = new DevExpress.XtraLayout.LayoutControlItem();
            this.PartDay2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.PartDay1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem6 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem5 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem22 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem23 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem4 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.emptySpaceItem7 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlGroup11 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem24 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem27 = new DevExpress.XtraLayout.LayoutControlItem();
            this.simpleLabelItem1 = new DevExpress.XtraLayout.SimpleLabelItem();
            this.emptySpaceItem8 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem25 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem26 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem28 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem29 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem19 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem34 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem10 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlGroup10 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem30 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem20 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem36 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlGroup12 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem31 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem32 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem9 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.ToolsribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.OptionsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.SavebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.LargeimageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), true, true);
            this.groupControl4 = new DevExpress.XtraEditors.GroupControl();
            this.simpleSeparator1 = new DevExpress.XtraLayout.SimpleSeparator();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).BeginInit();
            this.groupControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.comboBoxEditTipoMigracion.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VerResumencheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonitorComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PathOutputbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DiasAntiguedadspinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LimpiarBitacoracheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoImportacionComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkImportarZalbeno.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ForceAnalysisCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RespaldocomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DescargaDirectoriobuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbePartDay1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkTryMonth.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervalDayspinEdit1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbePartDay2.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MostrarImpuestoscheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FormatOutputButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtIDProyZalbeno.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoFechaComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ContrasenaSATtextEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trabajadorProductcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SupplierProductcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SuppliercheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportErrorPathbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportProcessedPathbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportXmlPathbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RRecibidasPathbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.REmitidasPathbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FRecibidasPathbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FEmitidasPathbuttonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FrecuenciaspinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DescargacomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoDeCuentaCombustible.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem35)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoDeCuentaCombustiblelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem14)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem15)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ContrasenaSATlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem33)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem21)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbOptimizaciones)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervalDaylayoutControlItem16)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDay2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDay1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem22)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem23)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup11)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem24)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem27)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem8)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem25)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem26)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem28)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem29)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem34)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup10)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem30)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem36)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem31)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem32)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem9)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeimageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SavebarButtonItem});
            this.RibbonControl.LargeImages = this.LargeimageCollection;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ToolsribbonPage});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(780, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.groupControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(780, 525);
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
            // groupControl1
            // 
            this.groupControl1.Controls.Add(this.layoutControl1);
            this.groupControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupControl1.Location = new System.Drawing.Point(0, 0);
            this.groupControl1.Name = "groupControl1";
            this.groupControl1.Size = new System.Drawing.Size(780, 525);
            this.groupControl1.TabIndex = 0;
            this.groupControl1.Text = "Configuración general de AuditaNET";
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.comboBoxEditTipoMigracion);
            this.layoutControl1.Controls.Add(this.VerResumencheckEdit);
            this.layoutControl1.Controls.Add(this.MonitorComboBoxEdit);
            this.layoutControl1.Controls.Add(this.PathOutputbuttonEdit);
            this.layoutControl1.Controls.Add(this.DiasAntiguedadspinEdit);
            this.layoutControl1.Controls.Add(this.LimpiarBitacoracheckEdit);
            this.layoutControl1.Controls.Add(this.TipoImportacionComboBoxEdit);
            this.layoutControl1.Controls.Add(this.chkImportarZalbeno);
            this.layoutControl1.Controls.Add(this.ForceAnalysisCheckEdit);
            this.layoutControl1.Controls.Add(this.RespaldocomboBoxEdit);
            this.layoutControl1.Controls.Add(this.DescargaDirectoriobuttonEdit);
            this.layoutControl1.Controls.Add(this.VisualizarcheckEdit);
            this.layoutControl1.Controls.Add(this.RecibidoslabelControl);
            this.layoutControl1.Controls.Add(this.EmitidoslabelControl);
            this.layoutControl1.Controls.Add(this.cbePartDay1);
            this.layoutControl1.Controls.Add(this.chkTryMonth);
            this.layoutControl1.Controls.Add(this.IntervalDayspinEdit1);
            this.layoutControl1.Controls.Add(this.cbePartDay2);
            this.layoutControl1.Controls.Add(this.impDetRadioButton);
            this.layoutControl1.Controls.Add(this.ImpSumRadioButton);
            this.layoutControl1.Controls.Add(this.MostrarImpuestoscheckEdit);
            this.layoutControl1.Controls.Add(this.FormatOutputButtonEdit);
            this.layoutControl1.Controls.Add(this.txtIDProyZalbeno);
            this.layoutControl1.Controls.Add(this.TipoFechaComboBoxEdit);
            this.layoutControl1.Controls.Add(this.ContrasenaSATtextEdit);
            this.layoutControl1.Controls.Add(this.trabajadorProductcheckEdit);
            this.layoutControl1.Controls.Add(this.SupplierProductcheckEdit);
            this.layoutControl1.Controls.Add(this.ProductcheckEdit);
            this.layoutControl1.Controls.Add(this.TrabajadorcheckEdit);
            this.layoutControl1.Controls.Add(this.SuppliercheckEdit);
            this.layoutControl1.Controls.Add(this.ClientcheckEdit);
            this.layoutControl1.Controls.Add(this.ImportErrorPathbuttonEdit);
            this.layoutControl1.Controls.Add(this.ImportProcessedPathbuttonEdit);
            this.layoutControl1.Controls.Add(this.ImportXmlPathbuttonEdit);
            this.layoutControl1.Controls.Add(this.RRecibidasPathbuttonEdit);
            this.layoutControl1.Controls.Add(this.REmitidasPathbuttonEdit);
            this.layoutControl1.Controls.Add(this.FRecibidasPathbuttonEdit);
            this.layoutControl1.Controls.Add(this.FEmitidasPathbuttonEdit);
            this.layoutControl1.Controls.Add(this.FrecuenciaspinEdit);
            this.layoutControl1.Controls.Add(this.DescargacomboBoxEdit);
            this.layoutControl1.Controls.Add(this.EstadoDeCuentaCombustible);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(2, 20);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(470, 63, 697, 610);
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup2;
            this.layoutControl1.Size = new System.Drawing.Size(776, 503);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // comboBoxEditTipoMigracion
            // 
            this.comboBoxEditTipoMigracion.Location = new System.Drawing.Point(542, -506);
            this.comboBoxEditTipoMigracion.MenuManager = this.RibbonControl;
            this.comboBoxEditTipoMigracion.Name = "comboBoxEditTipoMigracion";
            this.comboBoxEditTipoMigracion.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.comboBoxEditTipoMigracion.Properties.Items.AddRange(new object[] {
            "Detallado de Nomina",
            "Agrupado por Catalogo SAT"});
            this.comboBoxEditTipoMigracion.Size = new System.Drawing.Size(193, 20);
            this.comboBoxEditTipoMigracion.StyleController = this.layoutControl1;
            this.comboBoxEditTipoMigracion.TabIndex = 44;
            // 
            // VerResumencheckEdit
            // 
            this.VerResumencheckEdit.Location = new System.Drawing.Point(24, -341);
            this.VerResumencheckEdit.MenuManager = this.RibbonControl;
            this.VerResumencheckEdit.Name = "VerResumencheckEdit";
            this.VerResumencheckEdit.Properties.Caption = "Ver resumen de descarga";
            this.VerResumencheckEdit.Size = new System.Drawing.Size(711, 19);
            this.VerResumencheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem1.Text = "Ver resumen de descarga";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Al estar seleccionado muestra el resumen general de descarga, caso contrario no mu" +
    "estra nada al finalizar la descarga e importación. (+500)";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superTip1.Items.Add(toolTipTitleItem1);
            superTip1.Items.Add(toolTipItem1);
            superTip1.Items.Add(toolTipTitleItem2);
            this.VerResumencheckEdit.SuperTip = superTip1;
            this.VerResumencheckEdit.TabIndex = 43;
            // 
            // MonitorComboBoxEdit
            // 
            this.MonitorComboBoxEdit.Location = new System.Drawing.Point(202, -248);
            this.MonitorComboBoxEdit.MenuManager = this.RibbonControl;
            this.MonitorComboBoxEdit.Name = "MonitorComboBoxEdit";
            this.MonitorComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonitorComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MonitorComboBoxEdit.Size = new System.Drawing.Size(353, 20);
            this.MonitorComboBoxEdit.StyleController = this.layoutControl1;
            toolTipTitleItem3.Text = "Lanzar Monitor";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Indique el modo de lanzamiento del Monitor de Solicitudes SAT después de Enviar l" +
    "as Solicitudes.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superTip2.Items.Add(toolTipTitleItem3);
            superTip2.Items.Add(toolTipItem2);
            superTip2.Items.Add(toolTipSeparatorItem1);
            superTip2.Items.Add(toolTipTitleItem4);
            this.MonitorComboBoxEdit.SuperTip = superTip2;
            this.MonitorComboBoxEdit.TabIndex = 42;
            // 
            // PathOutputbuttonEdit
            // 
            this.PathOutputbuttonEdit.Location = new System.Drawing.Point(202, 309);
            this.PathOutputbuttonEdit.MenuManager = this.RibbonControl;
            this.PathOutputbuttonEdit.Name = "PathOutputbuttonEdit";
            this.PathOutputbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.PathOutputbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.PathOutputbuttonEdit.StyleController = this.layoutControl1;
            this.PathOutputbuttonEdit.TabIndex = 41;
            this.PathOutputbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.PathOutputbuttonEdit_ButtonClick);
            // 
            // DiasAntiguedadspinEdit
            // 
            this.DiasAntiguedadspinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.DiasAntiguedadspinEdit.Location = new System.Drawing.Point(261, 452);
            this.DiasAntiguedadspinEdit.MenuManager = this.RibbonControl;
            this.DiasAntiguedadspinEdit.Name = "DiasAntiguedadspinEdit";
            this.DiasAntiguedadspinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DiasAntiguedadspinEdit.Size = new System.Drawing.Size(53, 20);
            this.DiasAntiguedadspinEdit.StyleController = this.layoutControl1;
            toolTipTitleItem5.Text = "Días de Anigüedad";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Se eliminarán los registros de la Bitácora SAT que sean mayor o igual a N días de" +
    " antigüedad.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superTip3.Items.Add(toolTipTitleItem5);
            superTip3.Items.Add(toolTipItem3);
            superTip3.Items.Add(toolTipTitleItem6);
            this.DiasAntiguedadspinEdit.SuperTip = superTip3;
            this.DiasAntiguedadspinEdit.TabIndex = 40;
            // 
            // LimpiarBitacoracheckEdit
            // 
            this.LimpiarBitacoracheckEdit.Location = new System.Drawing.Point(24, 452);
            this.LimpiarBitacoracheckEdit.MenuManager = this.RibbonControl;
            this.LimpiarBitacoracheckEdit.Name = "LimpiarBitacoracheckEdit";
            this.LimpiarBitacoracheckEdit.Properties.Caption = "Limpiar Bitácora SAT";
            this.LimpiarBitacoracheckEdit.Size = new System.Drawing.Size(135, 19);
            this.LimpiarBitacoracheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem7.Text = "Limpiar Bitácora SAT";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Al activar esta opción se estará monitoreando la Bitácora SAT de forma recurrente" +
    " para notificar si es necesario limpiarla y se le dará al usuario la opción para" +
    " realizar la limpieza.\r\n";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superTip4.Items.Add(toolTipTitleItem7);
            superTip4.Items.Add(toolTipItem4);
            superTip4.Items.Add(toolTipTitleItem8);
            this.LimpiarBitacoracheckEdit.SuperTip = superTip4;
            this.LimpiarBitacoracheckEdit.TabIndex = 39;
            // 
            // TipoImportacionComboBoxEdit
            // 
            this.TipoImportacionComboBoxEdit.Location = new System.Drawing.Point(202, -176);
            this.TipoImportacionComboBoxEdit.MenuManager = this.RibbonControl;
            this.TipoImportacionComboBoxEdit.Name = "TipoImportacionComboBoxEdit";
            this.TipoImportacionComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TipoImportacionComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.TipoImportacionComboBoxEdit.Size = new System.Drawing.Size(353, 20);
            this.TipoImportacionComboBoxEdit.StyleController = this.layoutControl1;
            toolTipTitleItem9.Text = "Inicio de Importación";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = resources.GetString("toolTipItem5.Text");
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superTip5.Items.Add(toolTipTitleItem9);
            superTip5.Items.Add(toolTipItem5);
            superTip5.Items.Add(toolTipSeparatorItem2);
            superTip5.Items.Add(toolTipTitleItem10);
            this.TipoImportacionComboBoxEdit.SuperTip = superTip5;
            this.TipoImportacionComboBoxEdit.TabIndex = 38;
            // 
            // chkImportarZalbeno
            // 
            this.chkImportarZalbeno.Location = new System.Drawing.Point(24, -506);
            this.chkImportarZalbeno.MenuManager = this.RibbonControl;
            this.chkImportarZalbeno.Name = "chkImportarZalbeno";
            this.chkImportarZalbeno.Properties.Caption = "Activar Exportación Zalbeno";
            this.chkImportarZalbeno.Size = new System.Drawing.Size(186, 19);
            this.chkImportarZalbeno.StyleController = this.layoutControl1;
            toolTipTitleItem11.Text = "Activar Exportación Zalbeno";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Al estar seleccionado permite la exportación al proyecto de zalbeno indicado.";
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "RalleNia";
            superTip6.Items.Add(toolTipTitleItem11);
            superTip6.Items.Add(toolTipItem6);
            superTip6.Items.Add(toolTipSeparatorItem3);
            superTip6.Items.Add(toolTipTitleItem12);
            this.chkImportarZalbeno.SuperTip = superTip6;
            this.chkImportarZalbeno.TabIndex = 37;
            // 
            // ForceAnalysisCheckEdit
            // 
            this.ForceAnalysisCheckEdit.Location = new System.Drawing.Point(24, -80);
            this.ForceAnalysisCheckEdit.MenuManager = this.RibbonControl;
            this.ForceAnalysisCheckEdit.Name = "ForceAnalysisCheckEdit";
            this.ForceAnalysisCheckEdit.Properties.Caption = "¿Forzar análisis con metadatos previo a la solicitud?";
            this.ForceAnalysisCheckEdit.Size = new System.Drawing.Size(531, 19);
            this.ForceAnalysisCheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem13.Text = "Forzar análisis de metadatos ";
            toolTipItem7.LeftIndent = 6;
            toolTipItem7.Text = "Verifica el numero de comprobantes existentes antes de mandar una solicitud, evit" +
    "ando con ello que sea rechazado por superar el límite.";
            toolTipTitleItem14.LeftIndent = 6;
            toolTipTitleItem14.Text = "RalleNia";
            superTip7.Items.Add(toolTipTitleItem13);
            superTip7.Items.Add(toolTipItem7);
            superTip7.Items.Add(toolTipSeparatorItem4);
            superTip7.Items.Add(toolTipTitleItem14);
            this.ForceAnalysisCheckEdit.SuperTip = superTip7;
            this.ForceAnalysisCheckEdit.TabIndex = 36;
            // 
            // RespaldocomboBoxEdit
            // 
            this.RespaldocomboBoxEdit.Location = new System.Drawing.Point(202, -128);
            this.RespaldocomboBoxEdit.MenuManager = this.RibbonControl;
            this.RespaldocomboBoxEdit.Name = "RespaldocomboBoxEdit";
            this.RespaldocomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.RespaldocomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.RespaldocomboBoxEdit.Size = new System.Drawing.Size(353, 20);
            this.RespaldocomboBoxEdit.StyleController = this.layoutControl1;
            toolTipTitleItem15.Text = "Respaldo de Descargas";
            toolTipItem8.LeftIndent = 6;
            toolTipItem8.Text = "Permite Respaldar las descargas.\r\nNinguna: No realiza un respaldo.\r\nLocal: guarda" +
    " copia del zip en la BD local\r\nCentralizada: guarda el zip en BD de LORVAVEX\r\nAmbas" +
    ": local y centralizada";
            toolTipTitleItem16.LeftIndent = 6;
            toolTipTitleItem16.Text = "RalleNia";
            superTip8.Items.Add(toolTipTitleItem15);
            superTip8.Items.Add(toolTipItem8);
            superTip8.Items.Add(toolTipSeparatorItem5);
            superTip8.Items.Add(toolTipTitleItem16);
            this.RespaldocomboBoxEdit.SuperTip = superTip8;
            this.RespaldocomboBoxEdit.TabIndex = 35;
            this.RespaldocomboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.RespaldocomboBoxEdit_SelectedIndexChanged);
            // 
            // DescargaDirectoriobuttonEdit
            // 
            this.DescargaDirectoriobuttonEdit.Location = new System.Drawing.Point(202, -152);
            this.DescargaDirectoriobuttonEdit.MenuManager = this.RibbonControl;
            this.DescargaDirectoriobuttonEdit.Name = "DescargaDirectoriobuttonEdit";
            this.DescargaDirectoriobuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.DescargaDirectoriobuttonEdit.Size = new System.Drawing.Size(353, 20);
            this.DescargaDirectoriobuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem17.Text = "Directorio de Descarga";
            toolTipItem9.LeftIndent = 6;
            toolTipItem9.Text = "Directorio en donde se almacenarán los paquetes descargados (Zip).";
            toolTipTitleItem18.LeftIndent = 6;
            toolTipTitleItem18.Text = "RalleNia";
            superTip9.Items.Add(toolTipTitleItem17);
            superTip9.Items.Add(toolTipItem9);
            superTip9.Items.Add(toolTipSeparatorItem6);
            superTip9.Items.Add(toolTipTitleItem18);
            this.DescargaDirectoriobuttonEdit.SuperTip = superTip9;
            this.DescargaDirectoriobuttonEdit.TabIndex = 34;
            this.DescargaDirectoriobuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.DescargaDirectoriobuttonEdit1_ButtonClick);
            // 
            // VisualizarcheckEdit
            // 
            this.VisualizarcheckEdit.Location = new System.Drawing.Point(24, -104);
            this.VisualizarcheckEdit.MenuManager = this.RibbonControl;
            this.VisualizarcheckEdit.Name = "VisualizarcheckEdit";
            this.VisualizarcheckEdit.Properties.Caption = "Ver Reporte al Descargar";
            this.VisualizarcheckEdit.Size = new System.Drawing.Size(531, 19);
            this.VisualizarcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem19.Text = "Reporte al Descargar";
            toolTipItem10.LeftIndent = 6;
            toolTipItem10.Text = "Al estar seleccionado muestra el reporte general de comprobantes importados, cas" +
    "o contrario no muestra nada al finalizar la descarga e importación de una solici" +
    "tud.";
            toolTipTitleItem20.LeftIndent = 6;
            toolTipTitleItem20.Text = "RalleNia";
            superTip10.Items.Add(toolTipTitleItem19);
            superTip10.Items.Add(toolTipItem10);
            superTip10.Items.Add(toolTipSeparatorItem7);
            superTip10.Items.Add(toolTipTitleItem20);
            this.VisualizarcheckEdit.SuperTip = superTip10;
            this.VisualizarcheckEdit.TabIndex = 33;
            // 
            // RecibidoslabelControl
            // 
            this.RecibidoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.RecibidoslabelControl.Appearance.Options.UseFont = true;
            this.RecibidoslabelControl.Location = new System.Drawing.Point(391, 175);
            this.RecibidoslabelControl.Name = "RecibidoslabelControl";
            this.RecibidoslabelControl.Size = new System.Drawing.Size(45, 13);
            this.RecibidoslabelControl.StyleController = this.layoutControl1;
            this.RecibidoslabelControl.TabIndex = 30;
            this.RecibidoslabelControl.Text = "Recibidos";
            // 
            // EmitidoslabelControl
            // 
            this.EmitidoslabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.EmitidoslabelControl.Appearance.Options.UseFont = true;
            this.EmitidoslabelControl.Location = new System.Drawing.Point(24, 175);
            this.EmitidoslabelControl.Name = "EmitidoslabelControl";
            this.EmitidoslabelControl.Size = new System.Drawing.Size(39, 13);
            this.EmitidoslabelControl.StyleController = this.layoutControl1;
            this.EmitidoslabelControl.TabIndex = 29;
            this.EmitidoslabelControl.Text = "Emitidos";
            // 
            // cbePartDay1
            // 
            this.cbePartDay1.Location = new System.Drawing.Point(223, 216);
            this.cbePartDay1.MenuManager = this.RibbonControl;
            this.cbePartDay1.Name = "cbePartDay1";
            this.cbePartDay1.Properties.Appearance.Options.UseTextOptions = true;
            this.cbePartDay1.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.cbePartDay1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbePartDay1.Properties.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "6",
            "8",
            "12",
            "24",
            "48",
            "96"});
            this.cbePartDay1.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbePartDay1.Size = new System.Drawing.Size(154, 20);
            this.cbePartDay1.StyleController = this.layoutControl1;
            toolTipTitleItem21.Text = "Numero de Divisiones de Dia";
            toolTipItem11.LeftIndent = 6;
            toolTipItem11.Text = "Se usa para dividir el día para realizar consultas por horas o minutos, evitando" +
    " así superar el límite de comprobantes.\r\nEj. Una división de 24, nos aria consu" +
    "ltas por hora (1 día = 24 hrs)";
            toolTipTitleItem22.LeftIndent = 6;
            toolTipTitleItem22.Text = "RalleNia";
            superTip11.Items.Add(toolTipTitleItem21);
            superTip11.Items.Add(toolTipItem11);
            superTip11.Items.Add(toolTipSeparatorItem31);
            superTip11.Items.Add(toolTipTitleItem22);
            this.cbePartDay1.SuperTip = superTip11;
            this.cbePartDay1.TabIndex = 28;
            // 
            // chkTryMonth
            // 
            this.chkTryMonth.Location = new System.Drawing.Point(412, 192);
            this.chkTryMonth.MenuManager = this.RibbonControl;
            this.chkTryMonth.Name = "chkTryMonth";
            this.chkTryMonth.Properties.Caption = "Intentar Descarga Meses Completos";
            this.chkTryMonth.Size = new System.Drawing.Size(323, 19);
            this.chkTryMonth.StyleController = this.layoutControl1;
            toolTipTitleItem23.Text = "Intentar Descarga Meses Completos";
            toolTipItem12.LeftIndent = 6;
            toolTipItem12.Text = "Al activar esta opción se descarga los comprobantes según el rango de fechas divi" +
    "diéndolo por meses.";
            toolTipTitleItem24.LeftIndent = 6;
            toolTipTitleItem24.Text = "RalleNia";
            superTip12.Items.Add(toolTipTitleItem23);
            superTip12.Items.Add(toolTipItem12);
            superTip12.Items.Add(toolTipSeparatorItem8);
            superTip12.Items.Add(toolTipTitleItem24);
            this.chkTryMonth.SuperTip = superTip12;
            this.chkTryMonth.TabIndex = 27;
            // 
            // IntervalDayspinEdit1
            // 
            this.IntervalDayspinEdit1.EditValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.IntervalDayspinEdit1.Location = new System.Drawing.Point(223, 192);
            this.IntervalDayspinEdit1.MenuManager = this.RibbonControl;
            this.IntervalDayspinEdit1.Name = "IntervalDayspinEdit1";
            this.IntervalDayspinEdit1.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.IntervalDayspinEdit1.Properties.IsFloatValue = false;
            this.IntervalDayspinEdit1.Properties.Mask.EditMask = "N00";
            this.IntervalDayspinEdit1.Properties.MaxValue = new decimal(new int[] {
            365,
            0,
            0,
            0});
            this.IntervalDayspinEdit1.Properties.MinValue = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.IntervalDayspinEdit1.Size = new System.Drawing.Size(154, 20);
            this.IntervalDayspinEdit1.StyleController = this.layoutControl1;
            toolTipTitleItem25.Text = "Intervalo de dias";
            toolTipItem13.LeftIndent = 6;
            toolTipItem13.Text = "Divide el rango de fechas ingresar en los días que se designen en este campo.\r\nEj" +
    ". Un rango de 20 días, al ingresar 10 en este campo tendríamos dos partes. ";
            toolTipTitleItem26.LeftIndent = 6;
            toolTipTitleItem26.Text = "RalleNia";
            superTip13.Items.Add(toolTipTitleItem25);
            superTip13.Items.Add(toolTipItem13);
            superTip13.Items.Add(toolTipSeparatorItem9);
            superTip13.Items.Add(toolTipTitleItem26);
            this.IntervalDayspinEdit1.SuperTip = superTip13;
            this.IntervalDayspinEdit1.TabIndex = 26;
            // 
            // cbePartDay2
            // 
            this.cbePartDay2.Location = new System.Drawing.Point(594, 216);
            this.cbePartDay2.MenuManager = this.RibbonControl;
            this.cbePartDay2.Name = "cbePartDay2";
            this.cbePartDay2.Properties.Appearance.Options.UseTextOptions = true;
            this.cbePartDay2.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.cbePartDay2.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.cbePartDay2.Properties.Items.AddRange(new object[] {
            "1",
            "2",
            "3",
            "4",
            "6",
            "8",
            "12",
            "24",
            "48",
            "96"});
            this.cbePartDay2.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.cbePartDay2.Size = new System.Drawing.Size(141, 20);
            this.cbePartDay2.StyleController = this.layoutControl1;
            toolTipTitleItem27.Text = "Numero de Divisiones por Dia";
            toolTipItem14.LeftIndent = 6;
            toolTipItem14.Text = "Divide los días, es decir toma rangos por hora o minutos para evitar superar los " +
    "limites de descarga.";
            toolTipTitleItem28.LeftIndent = 6;
            toolTipTitleItem28.Text = "RalleNia";
            superTip14.Items.Add(toolTipTitleItem27);
            superTip14.Items.Add(toolTipItem14);
            superTip14.Items.Add(toolTipSeparatorItem10);
            superTip14.Items.Add(toolTipTitleItem28);
            this.cbePartDay2.SuperTip = superTip14;
            this.cbePartDay2.TabIndex = 25;
            // 
            // impDetRadioButton
            // 
            this.impDetRadioButton.Enabled = false;
            this.impDetRadioButton.Location = new System.Drawing.Point(350, 378);
            this.impDetRadioButton.Name = "impDetRadioButton";
            this.impDetRadioButton.Size = new System.Drawing.Size(385, 25);
            this.impDetRadioButton.TabIndex = 7;
            this.impDetRadioButton.Text = "¿Mostrar Impuestos Detallados?";
            this.impDetRadioButton.UseVisualStyleBackColor = true;
            // 
            // ImpSumRadioButton
            // 
            this.ImpSumRadioButton.Checked = true;
            this.ImpSumRadioButton.Enabled = false;
            this.ImpSumRadioButton.Location = new System.Drawing.Point(151, 378);
            this.ImpSumRadioButton.Name = "ImpSumRadioButton";
            this.ImpSumRadioButton.Size = new System.Drawing.Size(195, 25);
            this.ImpSumRadioButton.TabIndex = 6;
            this.ImpSumRadioButton.TabStop = true;
            this.ImpSumRadioButton.Text = "¿Mostrar Impuestos Sumarizados?";
            this.ImpSumRadioButton.UseVisualStyleBackColor = true;
            // 
            // MostrarImpuestoscheckEdit
            // 
            this.MostrarImpuestoscheckEdit.Location = new System.Drawing.Point(24, 378);
            this.MostrarImpuestoscheckEdit.MenuManager = this.RibbonControl;
            this.MostrarImpuestoscheckEdit.Name = "MostrarImpuestoscheckEdit";
            this.MostrarImpuestoscheckEdit.Properties.Caption = "¿Mostrar Impuestos?";
            this.MostrarImpuestoscheckEdit.Size = new System.Drawing.Size(123, 19);
            this.MostrarImpuestoscheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem29.Text = "¿Mostrar Impuestos?";
            toolTipItem15.LeftIndent = 6;
            toolTipItem15.Text = "Muestra los valores correspondientes a los impuestos.\r\nSumarizados: Muestra el to" +
    "tal de la suma.\r\nDetallados: Muestra los impuestos desglosados.";
            toolTipTitleItem30.LeftIndent = 6;
            toolTipTitleItem30.Text = "RalleNia";
            superTip15.Items.Add(toolTipTitleItem29);
            superTip15.Items.Add(toolTipItem15);
            superTip15.Items.Add(toolTipSeparatorItem11);
            superTip15.Items.Add(toolTipTitleItem30);
            this.MostrarImpuestoscheckEdit.SuperTip = superTip15;
            this.MostrarImpuestoscheckEdit.TabIndex = 5;
            this.MostrarImpuestoscheckEdit.CheckedChanged += new System.EventHandler(this.MostrarImpuestoscheckEdit_CheckedChanged_1);
            // 
            // FormatOutputButtonEdit
            // 
            this.FormatOutputButtonEdit.Location = new System.Drawing.Point(202, 285);
            this.FormatOutputButtonEdit.MenuManager = this.RibbonControl;
            this.FormatOutputButtonEdit.Name = "FormatOutputButtonEdit";
            this.FormatOutputButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FormatOutputButtonEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.FormatOutputButtonEdit.Size = new System.Drawing.Size(533, 20);
            this.FormatOutputButtonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem31.Text = "Formato de Nombres a Exportar";
            toolTipItem16.LeftIndent = 6;
            toolTipItem16.Text = "Permite cambiar el formato del nombre al exportar los comprobantes.";
            toolTipTitleItem32.LeftIndent = 6;
            toolTipTitleItem32.Text = "RalleNia";
            superTip16.Items.Add(toolTipTitleItem31);
            superTip16.Items.Add(toolTipItem16);
            superTip16.Items.Add(toolTipSeparatorItem12);
            superTip16.Items.Add(toolTipTitleItem32);
            this.FormatOutputButtonEdit.SuperTip = superTip16;
            this.FormatOutputButtonEdit.TabIndex = 4;
            this.FormatOutputButtonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.FormatOutputButtonEdit_ButtonClick);
            this.FormatOutputButtonEdit.DoubleClick += new System.EventHandler(this.FormatOutputButtonEdit_DoubleClick);
            this.FormatOutputButtonEdit.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FormatOutputButtonEdit_KeyDown);
            // 
            // txtIDProyZalbeno
            // 
            this.txtIDProyZalbeno.Location = new System.Drawing.Point(308, -506);
            this.txtIDProyZalbeno.MenuManager = this.RibbonControl;
            this.txtIDProyZalbeno.Name = "txtIDProyZalbeno";
            this.txtIDProyZalbeno.Size = new System.Drawing.Size(157, 20);
            this.txtIDProyZalbeno.StyleController = this.layoutControl1;
            toolTipTitleItem33.Text = "ID Proyecto Zalbeno";
            toolTipItem17.LeftIndent = 6;
            toolTipItem17.Text = "ID que identifica al proyecto que contenga Zalbeno y se desee relacionar";
            toolTipTitleItem34.LeftIndent = 6;
            toolTipTitleItem34.Text = "RalleNia";
            superTip17.Items.Add(toolTipTitleItem33);
            superTip17.Items.Add(toolTipItem17);
            superTip17.Items.Add(toolTipSeparatorItem13);
            superTip17.Items.Add(toolTipTitleItem34);
            this.txtIDProyZalbeno.SuperTip = superTip17;
            this.txtIDProyZalbeno.TabIndex = 7;
            // 
            // TipoFechaComboBoxEdit
            // 
            this.TipoFechaComboBoxEdit.Location = new System.Drawing.Point(524, -575);
            this.TipoFechaComboBoxEdit.MenuManager = this.RibbonControl;
            this.TipoFechaComboBoxEdit.Name = "TipoFechaComboBoxEdit";
            this.TipoFechaComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TipoFechaComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Fecha de Timbrado",
            "Fecha de Facturación"});
            this.TipoFechaComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.TipoFechaComboBoxEdit.Size = new System.Drawing.Size(211, 20);
            this.TipoFechaComboBoxEdit.StyleController = this.layoutControl1;
            toolTipTitleItem35.Text = "Tipo de Fecha";
            toolTipItem18.LeftIndent = 6;
            toolTipItem18.Text = "Fecha que se considerara para el procesamiento de las facturas.";
            toolTipTitleItem36.LeftIndent = 6;
            toolTipTitleItem36.Text = "RalleNia";
            superTip18.Items.Add(toolTipTitleItem35);
            superTip18.Items.Add(toolTipItem18);
            superTip18.Items.Add(toolTipSeparatorItem14);
            superTip18.Items.Add(toolTipTitleItem36);
            this.TipoFechaComboBoxEdit.SuperTip = superTip18;
            this.TipoFechaComboBoxEdit.TabIndex = 4;
            this.TipoFechaComboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.TipoFechaComboBoxEdit_SelectedIndexChanged);
            // 
            // ContrasenaSATtextEdit
            // 
            this.ContrasenaSATtextEdit.Location = new System.Drawing.Point(202, -575);
            this.ContrasenaSATtextEdit.MenuManager = this.RibbonControl;
            this.ContrasenaSATtextEdit.Name = "ContrasenaSATtextEdit";
            this.ContrasenaSATtextEdit.Properties.MaxLength = 50;
            this.ContrasenaSATtextEdit.Properties.PasswordChar = '*';
            this.ContrasenaSATtextEdit.Size = new System.Drawing.Size(140, 20);
            this.ContrasenaSATtextEdit.StyleController = this.layoutControl1;
            toolTipTitleItem37.Text = "Contraseña SAT";
            toolTipItem19.LeftIndent = 6;
            toolTipItem19.Text = "Contraseña para ingresara al SAT (CIEC).";
            toolTipTitleItem38.LeftIndent = 6;
            toolTipTitleItem38.Text = "RalleNia";
            superTip19.Items.Add(toolTipTitleItem37);
            superTip19.Items.Add(toolTipItem19);
            superTip19.Items.Add(toolTipSeparatorItem15);
            superTip19.Items.Add(toolTipTitleItem38);
            this.ContrasenaSATtextEdit.SuperTip = superTip19;
            this.ContrasenaSATtextEdit.TabIndex = 5;
            // 
            // trabajadorProductcheckEdit
            // 
            this.trabajadorProductcheckEdit.Location = new System.Drawing.Point(497, 106);
            this.trabajadorProductcheckEdit.MenuManager = this.RibbonControl;
            this.trabajadorProductcheckEdit.Name = "trabajadorProductcheckEdit";
            this.trabajadorProductcheckEdit.Properties.Caption = "Productos Trabajador";
            this.trabajadorProductcheckEdit.Size = new System.Drawing.Size(238, 19);
            this.trabajadorProductcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem39.Text = "Productos Trabajadores";
            toolTipItem20.LeftIndent = 6;
            toolTipItem20.Text = "Actualiza la relación del producto con el trabajador al subir comprobantes.";
            toolTipTitleItem40.LeftIndent = 6;
            toolTipTitleItem40.Text = "RalleNia";
            superTip20.Items.Add(toolTipTitleItem39);
            superTip20.Items.Add(toolTipItem20);
            superTip20.Items.Add(toolTipSeparatorItem16);
            superTip20.Items.Add(toolTipTitleItem40);
            this.trabajadorProductcheckEdit.SuperTip = superTip20;
            this.trabajadorProductcheckEdit.TabIndex = 23;
            // 
            // SupplierProductcheckEdit
            // 
            this.SupplierProductcheckEdit.Location = new System.Drawing.Point(369, 106);
            this.SupplierProductcheckEdit.MenuManager = this.RibbonControl;
            this.SupplierProductcheckEdit.Name = "SupplierProductcheckEdit";
            this.SupplierProductcheckEdit.Properties.Caption = "Productos Proveedor";
            this.SupplierProductcheckEdit.Size = new System.Drawing.Size(124, 19);
            this.SupplierProductcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem41.Text = "Productos Proveedor";
            toolTipItem21.LeftIndent = 6;
            toolTipItem21.Text = "Actualiza la relación del producto con el proveedor al subir comprobantes.";
            toolTipTitleItem42.LeftIndent = 6;
            toolTipTitleItem42.Text = "RalleNia";
            superTip21.Items.Add(toolTipTitleItem41);
            superTip21.Items.Add(toolTipItem21);
            superTip21.Items.Add(toolTipSeparatorItem17);
            superTip21.Items.Add(toolTipTitleItem42);
            this.SupplierProductcheckEdit.SuperTip = superTip21;
            this.SupplierProductcheckEdit.TabIndex = 22;
            // 
            // ProductcheckEdit
            // 
            this.ProductcheckEdit.Location = new System.Drawing.Point(284, 106);
            this.ProductcheckEdit.MenuManager = this.RibbonControl;
            this.ProductcheckEdit.Name = "ProductcheckEdit";
            this.ProductcheckEdit.Properties.Caption = "Productos";
            this.ProductcheckEdit.Size = new System.Drawing.Size(81, 19);
            this.ProductcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem43.Text = "Productos";
            toolTipItem22.LeftIndent = 6;
            toolTipItem22.Text = "Agrega automáticamente al catalogo de productos, los que se detecten en los xml d" +
    "escargados.";
            toolTipTitleItem44.LeftIndent = 6;
            toolTipTitleItem44.Text = "RalleNia";
            superTip22.Items.Add(toolTipTitleItem43);
            superTip22.Items.Add(toolTipItem22);
            superTip22.Items.Add(toolTipSeparatorItem18);
            superTip22.Items.Add(toolTipTitleItem44);
            this.ProductcheckEdit.SuperTip = superTip22;
            this.ProductcheckEdit.TabIndex = 21;
            // 
            // TrabajadorcheckEdit
            // 
            this.TrabajadorcheckEdit.Location = new System.Drawing.Point(189, 106);
            this.TrabajadorcheckEdit.MenuManager = this.RibbonControl;
            this.TrabajadorcheckEdit.Name = "TrabajadorcheckEdit";
            this.TrabajadorcheckEdit.Properties.Caption = "Trabajadores";
            this.TrabajadorcheckEdit.Size = new System.Drawing.Size(91, 19);
            this.TrabajadorcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem45.Text = "Trabajadores";
            toolTipItem23.LeftIndent = 6;
            toolTipItem23.Text = "Agrega automáticamente al catalogo de trabajadores, los que se detecten en los x" +
    "ml descargados.";
            toolTipTitleItem46.LeftIndent = 6;
            toolTipTitleItem46.Text = "RalleNia";
            superTip23.Items.Add(toolTipTitleItem45);
            superTip23.Items.Add(toolTipItem23);
            superTip23.Items.Add(toolTipSeparatorItem19);
            superTip23.Items.Add(toolTipTitleItem46);
            this.TrabajadorcheckEdit.SuperTip = superTip23;
            this.TrabajadorcheckEdit.TabIndex = 20;
            // 
            // SuppliercheckEdit
            // 
            this.SuppliercheckEdit.Location = new System.Drawing.Point(93, 106);
            this.SuppliercheckEdit.MenuManager = this.RibbonControl;
            this.SuppliercheckEdit.Name = "SuppliercheckEdit";
            this.SuppliercheckEdit.Properties.Caption = "Proveedores";
            this.SuppliercheckEdit.Size = new System.Drawing.Size(92, 19);
            this.SuppliercheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem47.Text = "Proveedores";
            toolTipItem24.LeftIndent = 6;
            toolTipItem24.Text = "Agrega automáticamente al catalogo de proveedores, los que se detecten en los x" +
    "ml descargados.";
            toolTipTitleItem48.LeftIndent = 6;
            toolTipTitleItem48.Text = "RalleNia";
            superTip24.Items.Add(toolTipTitleItem47);
            superTip24.Items.Add(toolTipItem24);
            superTip24.Items.Add(toolTipSeparatorItem20);
            superTip24.Items.Add(toolTipTitleItem48);
            this.SuppliercheckEdit.SuperTip = superTip24;
            this.SuppliercheckEdit.TabIndex = 19;
            // 
            // ClientcheckEdit
            // 
            this.ClientcheckEdit.Location = new System.Drawing.Point(24, 106);
            this.ClientcheckEdit.MenuManager = this.RibbonControl;
            this.ClientcheckEdit.Name = "ClientcheckEdit";
            this.ClientcheckEdit.Properties.Caption = "Clientes";
            this.ClientcheckEdit.Size = new System.Drawing.Size(65, 19);
            this.ClientcheckEdit.StyleController = this.layoutControl1;
            toolTipTitleItem49.Text = "Clientes";
            toolTipItem25.LeftIndent = 6;
            toolTipItem25.Text = "Agrega automáticamente al catalogo de clientes, los que se detecten en los xml d" +
    "escargados.";
            toolTipTitleItem50.LeftIndent = 6;
            toolTipTitleItem50.Text = "RalleNia";
            superTip25.Items.Add(toolTipTitleItem49);
            superTip25.Items.Add(toolTipItem25);
            superTip25.Items.Add(toolTipSeparatorItem21);
            superTip25.Items.Add(toolTipTitleItem50);
            this.ClientcheckEdit.SuperTip = superTip25;
            this.ClientcheckEdit.TabIndex = 18;
            // 
            // ImportErrorPathbuttonEdit
            // 
            this.ImportErrorPathbuttonEdit.Location = new System.Drawing.Point(202, 37);
            this.ImportErrorPathbuttonEdit.MenuManager = this.RibbonControl;
            this.ImportErrorPathbuttonEdit.Name = "ImportErrorPathbuttonEdit";
            this.ImportErrorPathbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.ImportErrorPathbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.ImportErrorPathbuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem51.Text = "Directorio de Errrores";
            toolTipItem26.LeftIndent = 6;
            toolTipItem26.Text = "Directorio default en donde se moveran los comprobantes de la empresa procesados" +
    " con errores.";
            toolTipTitleItem52.LeftIndent = 6;
            toolTipTitleItem52.Text = "RalleNia";
            superTip26.Items.Add(toolTipTitleItem51);
            superTip26.Items.Add(toolTipItem26);
            superTip26.Items.Add(toolTipSeparatorItem22);
            superTip26.Items.Add(toolTipTitleItem52);
            this.ImportErrorPathbuttonEdit.SuperTip = superTip26;
            this.ImportErrorPathbuttonEdit.TabIndex = 17;
            this.ImportErrorPathbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.ImportErrorPathbuttonEdit_ButtonClick);
            // 
            // ImportProcessedPathbuttonEdit
            // 
            this.ImportProcessedPathbuttonEdit.Location = new System.Drawing.Point(202, 13);
            this.ImportProcessedPathbuttonEdit.MenuManager = this.RibbonControl;
            this.ImportProcessedPathbuttonEdit.Name = "ImportProcessedPathbuttonEdit";
            this.ImportProcessedPathbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.ImportProcessedPathbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.ImportProcessedPathbuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem53.Text = "Directorio de Procesado";
            toolTipItem27.LeftIndent = 6;
            toolTipItem27.Text = "Directorio default en donde se moveran los comprobantes de la empresa procesados" +
    ".";
            toolTipTitleItem54.LeftIndent = 6;
            toolTipTitleItem54.Text = "RalleNia";
            superTip27.Items.Add(toolTipTitleItem53);
            superTip27.Items.Add(toolTipItem27);
            superTip27.Items.Add(toolTipSeparatorItem23);
            superTip27.Items.Add(toolTipTitleItem54);
            this.ImportProcessedPathbuttonEdit.SuperTip = superTip27;
            this.ImportProcessedPathbuttonEdit.TabIndex = 16;
            this.ImportProcessedPathbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.ImportProcessedPathbuttonEdit_ButtonClick);
            // 
            // ImportXmlPathbuttonEdit
            // 
            this.ImportXmlPathbuttonEdit.Location = new System.Drawing.Point(202, -11);
            this.ImportXmlPathbuttonEdit.MenuManager = this.RibbonControl;
            this.ImportXmlPathbuttonEdit.Name = "ImportXmlPathbuttonEdit";
            this.ImportXmlPathbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.ImportXmlPathbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.ImportXmlPathbuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem55.Text = "Directorio de Importación";
            toolTipItem28.LeftIndent = 6;
            toolTipItem28.Text = "Directorio default de donde se tomaran los comprobantes de la empresa.";
            toolTipTitleItem56.LeftIndent = 6;
            toolTipTitleItem56.Text = "RalleNia";
            superTip28.Items.Add(toolTipTitleItem55);
            superTip28.Items.Add(toolTipItem28);
            superTip28.Items.Add(toolTipSeparatorItem24);
            superTip28.Items.Add(toolTipTitleItem56);
            this.ImportXmlPathbuttonEdit.SuperTip = superTip28;
            this.ImportXmlPathbuttonEdit.TabIndex = 15;
            this.ImportXmlPathbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.ImportXmlPathbuttonEdit_ButtonClick);
            // 
            // RRecibidasPathbuttonEdit
            // 
            this.RRecibidasPathbuttonEdit.Location = new System.Drawing.Point(202, -365);
            this.RRecibidasPathbuttonEdit.MenuManager = this.RibbonControl;
            this.RRecibidasPathbuttonEdit.Name = "RRecibidasPathbuttonEdit";
            this.RRecibidasPathbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.RRecibidasPathbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.RRecibidasPathbuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem57.Text = "Directorio de Retenciones Recibidas";
            toolTipItem29.LeftIndent = 6;
            toolTipItem29.Text = "Directorio donde se descargaran las retenciones recibidas.";
            toolTipTitleItem58.LeftIndent = 6;
            toolTipTitleItem58.Text = "RalleNia";
            superTip29.Items.Add(toolTipTitleItem57);
            superTip29.Items.Add(toolTipItem29);
            superTip29.Items.Add(toolTipSeparatorItem25);
            superTip29.Items.Add(toolTipTitleItem58);
            this.RRecibidasPathbuttonEdit.SuperTip = superTip29;
            this.RRecibidasPathbuttonEdit.TabIndex = 14;
            this.RRecibidasPathbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.RRecibidasPathbuttonEdit_ButtonClick);
            // 
            // REmitidasPathbuttonEdit
            // 
            this.REmitidasPathbuttonEdit.Location = new System.Drawing.Point(202, -389);
            this.REmitidasPathbuttonEdit.MenuManager = this.RibbonControl;
            this.REmitidasPathbuttonEdit.Name = "REmitidasPathbuttonEdit";
            this.REmitidasPathbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.REmitidasPathbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.REmitidasPathbuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem59.Text = "Directorio de Retenciones Emitidas";
            toolTipItem30.LeftIndent = 6;
            toolTipItem30.Text = "Directorio donde se descargaran las retenciones emitidas.";
            toolTipTitleItem60.LeftIndent = 6;
            toolTipTitleItem60.Text = "RalleNia";
            superTip30.Items.Add(toolTipTitleItem59);
            superTip30.Items.Add(toolTipItem30);
            superTip30.Items.Add(toolTipSeparatorItem26);
            superTip30.Items.Add(toolTipTitleItem60);
            this.REmitidasPathbuttonEdit.SuperTip = superTip30;
            this.REmitidasPathbuttonEdit.TabIndex = 13;
            this.REmitidasPathbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.REmitidasPathbuttonEdit_ButtonClick);
            // 
            // FRecibidasPathbuttonEdit
            // 
            this.FRecibidasPathbuttonEdit.Location = new System.Drawing.Point(202, -413);
            this.FRecibidasPathbuttonEdit.MenuManager = this.RibbonControl;
            this.FRecibidasPathbuttonEdit.Name = "FRecibidasPathbuttonEdit";
            this.FRecibidasPathbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FRecibidasPathbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.FRecibidasPathbuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem61.Text = "Directorio de Facturas Recibidas";
            toolTipItem31.LeftIndent = 6;
            toolTipItem31.Text = "Directorio donde se descargaran las facturas recibidas.";
            toolTipTitleItem62.LeftIndent = 6;
            toolTipTitleItem62.Text = "RalleNia";
            superTip31.Items.Add(toolTipTitleItem61);
            superTip31.Items.Add(toolTipItem31);
            superTip31.Items.Add(toolTipSeparatorItem27);
            superTip31.Items.Add(toolTipTitleItem62);
            this.FRecibidasPathbuttonEdit.SuperTip = superTip31;
            this.FRecibidasPathbuttonEdit.TabIndex = 12;
            this.FRecibidasPathbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.FRecibidasPathbuttonEdit_ButtonClick);
            // 
            // FEmitidasPathbuttonEdit
            // 
            this.FEmitidasPathbuttonEdit.Location = new System.Drawing.Point(202, -437);
            this.FEmitidasPathbuttonEdit.MenuManager = this.RibbonControl;
            this.FEmitidasPathbuttonEdit.Name = "FEmitidasPathbuttonEdit";
            this.FEmitidasPathbuttonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FEmitidasPathbuttonEdit.Size = new System.Drawing.Size(533, 20);
            this.FEmitidasPathbuttonEdit.StyleController = this.layoutControl1;
            toolTipTitleItem63.Text = "Directorio de Facturas Emitidas";
            toolTipItem32.LeftIndent = 6;
            toolTipItem32.Text = "Directorio donde se descargaran las facturas emitidas.";
            toolTipTitleItem64.LeftIndent = 6;
            toolTipTitleItem64.Text = "RalleNia";
            superTip32.Items.Add(toolTipTitleItem63);
            superTip32.Items.Add(toolTipItem32);
            superTip32.Items.Add(toolTipSeparatorItem28);
            superTip32.Items.Add(toolTipTitleItem64);
            this.FEmitidasPathbuttonEdit.SuperTip = superTip32;
            this.FEmitidasPathbuttonEdit.TabIndex = 11;
            this.FEmitidasPathbuttonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.FEmitidasPathbuttonEdit_ButtonClick);
            // 
            // FrecuenciaspinEdit
            // 
            this.FrecuenciaspinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.FrecuenciaspinEdit.Location = new System.Drawing.Point(202, -224);
            this.FrecuenciaspinEdit.MenuManager = this.RibbonControl;
            this.FrecuenciaspinEdit.Name = "FrecuenciaspinEdit";
            this.FrecuenciaspinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FrecuenciaspinEdit.Properties.IsFloatValue = false;
            this.FrecuenciaspinEdit.Properties.Mask.EditMask = "d";
            this.FrecuenciaspinEdit.Properties.MaxValue = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
            this.FrecuenciaspinEdit.Size = new System.Drawing.Size(353, 20);
            this.FrecuenciaspinEdit.StyleController = this.layoutControl1;
            toolTipTitleItem65.Text = "Frecuencia de Verificacion ";
            toolTipItem33.LeftIndent = 6;
            toolTipItem33.Text = "Indica el lapso (en minutos) entre cada verificación del estatus de las solicitud" +
    "es por medio del monitor. ";
            toolTipTitleItem66.LeftIndent = 6;
            toolTipTitleItem66.Text = "RalleNia";
            superTip33.Items.Add(toolTipTitleItem65);
            superTip33.Items.Add(toolTipItem33);
            superTip33.Items.Add(toolTipSeparatorItem29);
            superTip33.Items.Add(toolTipTitleItem66);
            this.FrecuenciaspinEdit.SuperTip = superTip33;
            this.FrecuenciaspinEdit.TabIndex = 31;
            // 
            // DescargacomboBoxEdit
            // 
            this.DescargacomboBoxEdit.Location = new System.Drawing.Point(202, -200);
            this.DescargacomboBoxEdit.MenuManager = this.RibbonControl;
            this.DescargacomboBoxEdit.Name = "DescargacomboBoxEdit";
            this.DescargacomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DescargacomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.DescargacomboBoxEdit.Size = new System.Drawing.Size(353, 20);
            this.DescargacomboBoxEdit.StyleController = this.layoutControl1;
            toolTipTitleItem67.Text = "Descarga Automatica";
            toolTipItem34.LeftIndent = 6;
            toolTipItem34.Text = resources.GetString("toolTipItem34.Text");
            toolTipTitleItem68.LeftIndent = 6;
            toolTipTitleItem68.Text = "RalleNia";
            superTip34.Items.Add(toolTipTitleItem67);
            superTip34.Items.Add(toolTipItem34);
            superTip34.Items.Add(toolTipSeparatorItem30);
            superTip34.Items.Add(toolTipTitleItem68);
            this.DescargacomboBoxEdit.SuperTip = superTip34;
            this.DescargacomboBoxEdit.TabIndex = 32;
            // 
            // EstadoDeCuentaCombustible
            // 
            this.EstadoDeCuentaCombustible.Location = new System.Drawing.Point(24, -317);
            this.EstadoDeCuentaCombustible.MenuManager = this.RibbonControl;
            this.EstadoDeCuentaCombustible.Name = "EstadoDeCuentaCombustible";
            this.EstadoDeCuentaCombustible.Properties.Caption = "Estado De Cuenta Combustible";
            this.EstadoDeCuentaCombustible.Size = new System.Drawing.Size(711, 20);
            this.EstadoDeCuentaCombustible.StyleController = this.layoutControl1;
            this.EstadoDeCuentaCombustible.TabIndex = 45;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.CustomizationFormText = "layoutControlGroup2";
            this.layoutControlGroup2.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup2.GroupBordersVisible = false;
            this.layoutControlGroup2.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlGroup5,
            this.layoutControlGroup6,
            this.layoutControlGroup7,
            this.layoutControlGroup9,
            this.layoutControlGroup4,
            this.layoutControlGroup8,
            this.gbOptimizaciones,
            this.layoutControlGroup11,
            this.layoutControlGroup10,
            this.layoutControlGroup12});
            this.layoutControlGroup2.Name = "Root";
            this.layoutControlGroup2.Size = new System.Drawing.Size(759, 1116);
            this.layoutControlGroup2.TextVisible = false;
            // 
            // layoutControlGroup5
            // 
            this.layoutControlGroup5.CustomizationFormText = "Opciones de Importación";
            this.layoutControlGroup5.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem2,
            this.layoutControlItem3,
            this.layoutControlItem4,
            this.layoutControlItem5,
            this.layoutControlItem35,
            this.EstadoDeCuentaCombustiblelayoutControlItem});
            this.layoutControlGroup5.Location = new System.Drawing.Point(0, 132);
            this.layoutControlGroup5.Name = "layoutControlGroup5";
            this.layoutControlGroup5.Size = new System.Drawing.Size(739, 184);
            this.layoutControlGroup5.Text = "Opciones de Importación SAT";
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.FEmitidasPathbuttonEdit;
            this.layoutControlItem2.CustomizationFormText = "Directorio de Facturas Emitidas:";
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem2.Text = "Directorio de Facturas Emitidas:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.FRecibidasPathbuttonEdit;
            this.layoutControlItem3.CustomizationFormText = "Directorio de Facturas Recibidas:";
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem3.Text = "Directorio de Facturas Recibidas:";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.REmitidasPathbuttonEdit;
            this.layoutControlItem4.CustomizationFormText = "Directorio de Retenciones Emitidas:";
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem4.Text = "Directorio de Retenciones Emitidas:";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.RRecibidasPathbuttonEdit;
            this.layoutControlItem5.CustomizationFormText = "Directorio de Retenciones Recibidas:";
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 72);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem5.Text = "Directorio de Retenciones Recibidas:";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem35
            // 
            this.layoutControlItem35.Control = this.VerResumencheckEdit;
            this.layoutControlItem35.Location = new System.Drawing.Point(0, 96);
            this.layoutControlItem35.Name = "layoutControlItem35";
            this.layoutControlItem35.Size = new System.Drawing.Size(715, 23);
            this.layoutControlItem35.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem35.TextVisible = false;
            // 
            // EstadoDeCuentaCombustiblelayoutControlItem
            // 
            this.EstadoDeCuentaCombustiblelayoutControlItem.Control = this.EstadoDeCuentaCombustible;
            this.EstadoDeCuentaCombustiblelayoutControlItem.Location = new System.Drawing.Point(0, 120);
            this.EstadoDeCuentaCombustiblelayoutControlItem.Name = "EstadoDeCuentaCombustiblelayoutControlItem";
            this.EstadoDeCuentaCombustiblelayoutControlItem.Size = new System.Drawing.Size(715, 24);
            this.EstadoDeCuentaCombustiblelayoutControlItem.Text = "EstadoDeCuentaCombustible";
            this.EstadoDeCuentaCombustiblelayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.EstadoDeCuentaCombustiblelayoutControlItem.TextVisible = false;
            // 
            // layoutControlGroup6
            // 
            this.layoutControlGroup6.CustomizationFormText = "Opciones de Importación Empresa";
            this.layoutControlGroup6.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem6,
            this.layoutControlItem8,
            this.layoutControlItem9});
            this.layoutControlGroup6.Location = new System.Drawing.Point(0, 548);
            this.layoutControlGroup6.Name = "layoutControlGroup6";
            this.layoutControlGroup6.Size = new System.Drawing.Size(739, 114);
            this.layoutControlGroup6.Text = "Opciones de Importación Empresa";
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.ImportXmlPathbuttonEdit;
            this.layoutControlItem6.CustomizationFormText = "Directorio de importación:";
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem6.Text = "Directorio de importación:";
            this.layoutControlItem6.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem8
            // 
            this.layoutControlItem8.Control = this.ImportProcessedPathbuttonEdit;
            this.layoutControlItem8.CustomizationFormText = "Directorio de Procesado:";
            this.layoutControlItem8.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem8.Name = "layoutControlItem8";
            this.layoutControlItem8.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem8.Text = "Directorio de Procesado:";
            this.layoutControlItem8.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem9
            // 
            this.layoutControlItem9.Control = this.ImportErrorPathbuttonEdit;
            this.layoutControlItem9.CustomizationFormText = "Directorio de Errores:";
            this.layoutControlItem9.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem9.Name = "layoutControlItem9";
            this.layoutControlItem9.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem9.Text = "Directorio de Errores:";
            this.layoutControlItem9.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlGroup7
            // 
            this.layoutControlGroup7.CustomizationFormText = "Importación automática de:";
            this.layoutControlGroup7.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem13,
            this.layoutControlItem10,
            this.layoutControlItem11,
            this.layoutControlItem12,
            this.layoutControlItem14,
            this.layoutControlItem15});
            this.layoutControlGroup7.Location = new System.Drawing.Point(0, 662);
            this.layoutControlGroup7.Name = "layoutControlGroup7";
            this.layoutControlGroup7.Size = new System.Drawing.Size(739, 65);
            this.layoutControlGroup7.Text = "Importación automática de:";
            // 
            // layoutControlItem13
            // 
            this.layoutControlItem13.Control = this.ProductcheckEdit;
            this.layoutControlItem13.CustomizationFormText = "layoutControlItem13";
            this.layoutControlItem13.Location = new System.Drawing.Point(260, 0);
            this.layoutControlItem13.Name = "layoutControlItem13";
            this.layoutControlItem13.Size = new System.Drawing.Size(85, 23);
            this.layoutControlItem13.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem13.TextVisible = false;
            // 
            // layoutControlItem10
            // 
            this.layoutControlItem10.Control = this.ClientcheckEdit;
            this.layoutControlItem10.CustomizationFormText = "layoutControlItem10";
            this.layoutControlItem10.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem10.Name = "layoutControlItem10";
            this.layoutControlItem10.Size = new System.Drawing.Size(69, 23);
            this.layoutControlItem10.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem10.TextVisible = false;
            // 
            // layoutControlItem11
            // 
            this.layoutControlItem11.Control = this.SuppliercheckEdit;
            this.layoutControlItem11.CustomizationFormText = "layoutControlItem11";
            this.layoutControlItem11.Location = new System.Drawing.Point(69, 0);
            this.layoutControlItem11.Name = "layoutControlItem11";
            this.layoutControlItem11.Size = new System.Drawing.Size(96, 23);
            this.layoutControlItem11.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem11.TextVisible = false;
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.TrabajadorcheckEdit;
            this.layoutControlItem12.CustomizationFormText = "layoutControlItem12";
            this.layoutControlItem12.Location = new System.Drawing.Point(165, 0);
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.Size = new System.Drawing.Size(95, 23);
            this.layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem12.TextVisible = false;
            // 
            // layoutControlItem14
            // 
            this.layoutControlItem14.Control = this.SupplierProductcheckEdit;
            this.layoutControlItem14.CustomizationFormText = "layoutControlItem14";
            this.layoutControlItem14.Location = new System.Drawing.Point(345, 0);
            this.layoutControlItem14.Name = "layoutControlItem14";
            this.layoutControlItem14.Size = new System.Drawing.Size(128, 23);
            this.layoutControlItem14.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem14.TextVisible = false;
            // 
            // layoutControlItem15
            // 
            this.layoutControlItem15.Control = this.trabajadorProductcheckEdit;
            this.layoutControlItem15.CustomizationFormText = "layoutControlItem15";
            this.layoutControlItem15.Location = new System.Drawing.Point(473, 0);
            this.layoutControlItem15.Name = "layoutControlItem15";
            this.layoutControlItem15.Size = new System.Drawing.Size(242, 23);
            this.layoutControlItem15.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem15.TextVisible = false;
            // 
            // layoutControlGroup9
            // 
            this.layoutControlGroup9.CustomizationFormText = "layoutControlGroup9";
            this.layoutControlGroup9.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.ContrasenaSATlayoutControlItem,
            this.layoutControlItem7});
            this.layoutControlGroup9.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup9.Name = "layoutControlGroup9";
            this.layoutControlGroup9.Size = new System.Drawing.Size(739, 66);
            this.layoutControlGroup9.Text = "General";
            // 
            // ContrasenaSATlayoutControlItem
            // 
            this.ContrasenaSATlayoutControlItem.AppearanceItemCaption.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.ContrasenaSATlayoutControlItem.AppearanceItemCaption.ForeColor = System.Drawing.Color.Red;
            this.ContrasenaSATlayoutControlItem.AppearanceItemCaption.Options.UseFont = true;
            this.ContrasenaSATlayoutControlItem.AppearanceItemCaption.Options.UseForeColor = true;
            this.ContrasenaSATlayoutControlItem.Control = this.ContrasenaSATtextEdit;
            this.ContrasenaSATlayoutControlItem.CustomizationFormText = "Contraseña SAT:";
            this.ContrasenaSATlayoutControlItem.Location = new System.Drawing.Point(0, 0);
            this.ContrasenaSATlayoutControlItem.Name = "ContrasenaSATlayoutControlItem";
            this.ContrasenaSATlayoutControlItem.Size = new System.Drawing.Size(322, 24);
            this.ContrasenaSATlayoutControlItem.Text = "Contraseña SAT:";
            this.ContrasenaSATlayoutControlItem.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem7
            // 
            this.layoutControlItem7.Control = this.TipoFechaComboBoxEdit;
            this.layoutControlItem7.CustomizationFormText = "layoutControlItem7";
            this.layoutControlItem7.Location = new System.Drawing.Point(322, 0);
            this.layoutControlItem7.Name = "layoutControlItem7";
            this.layoutControlItem7.Size = new System.Drawing.Size(393, 24);
            this.layoutControlItem7.Text = "Tipo de Fecha:";
            this.layoutControlItem7.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlGroup4
            // 
            this.layoutControlGroup4.CustomizationFormText = "layoutControlGroup4";
            this.layoutControlGroup4.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem18,
            this.layoutControlItem33});
            this.layoutControlGroup4.Location = new System.Drawing.Point(0, 834);
            this.layoutControlGroup4.Name = "layoutControlGroup4";
            this.layoutControlGroup4.Size = new System.Drawing.Size(739, 90);
            this.layoutControlGroup4.Text = "Personalización";
            // 
            // layoutControlItem18
            // 
            this.layoutControlItem18.Control = this.FormatOutputButtonEdit;
            this.layoutControlItem18.CustomizationFormText = "Formato de Nombres a Exportar: ";
            this.layoutControlItem18.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem18.Name = "layoutControlItem18";
            this.layoutControlItem18.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem18.Text = "Formato de Nombres a Exportar: ";
            this.layoutControlItem18.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem33
            // 
            this.layoutControlItem33.Control = this.PathOutputbuttonEdit;
            this.layoutControlItem33.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem33.Name = "layoutControlItem33";
            this.layoutControlItem33.Size = new System.Drawing.Size(715, 24);
            this.layoutControlItem33.Text = "Directorio de exportación:";
            this.layoutControlItem33.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlGroup8
            // 
            this.layoutControlGroup8.CustomizationFormText = "Mostrar / Ocultar";
            this.layoutControlGroup8.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem17,
            this.layoutControlItem21});
            this.layoutControlGroup8.Location = new System.Drawing.Point(0, 924);
            this.layoutControlGroup8.Name = "layoutControlGroup8";
            this.layoutControlGroup8.Size = new System.Drawing.Size(739, 71);
            this.layoutControlGroup8.Text = "Mostrar / Ocultar";
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.MostrarImpuestoscheckEdit;
            this.layoutControlItem1.CustomizationFormText = "layoutControlItem1";
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(127, 29);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem17
            // 
            this.layoutControlItem17.Control = this.ImpSumRadioButton;
            this.layoutControlItem17.CustomizationFormText = "layoutControlItem17";
            this.layoutControlItem17.Location = new System.Drawing.Point(127, 0);
            this.layoutControlItem17.Name = "layoutControlItem17";
            this.layoutControlItem17.Size = new System.Drawing.Size(199, 29);
            this.layoutControlItem17.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem17.TextVisible = false;
            // 
            // layoutControlItem21
            // 
            this.layoutControlItem21.Control = this.impDetRadioButton;
            this.layoutControlItem21.CustomizationFormText = "layoutControlItem21";
            this.layoutControlItem21.Location = new System.Drawing.Point(326, 0);
            this.layoutControlItem21.Name = "layoutControlItem21";
            this.layoutControlItem21.Size = new System.Drawing.Size(389, 29);
            this.layoutControlItem21.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem21.TextVisible = false;
            // 
            // gbOptimizaciones
            // 
            this.gbOptimizaciones.CustomizationFormText = "Optimizaciones";
            this.gbOptimizaciones.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.IntervalDaylayoutControlItem16,
            this.layoutControlItem16,
            this.PartDay2,
            this.PartDay1,
            this.emptySpaceItem3,
            this.emptySpaceItem1,
            this.emptySpaceItem6,
            this.emptySpaceItem5,
            this.layoutControlItem22,
            this.emptySpaceItem2,
            this.layoutControlItem23,
            this.emptySpaceItem4,
            this.emptySpaceItem7});
            this.gbOptimizaciones.Location = new System.Drawing.Point(0, 727);
            this.gbOptimizaciones.Name = "gbOptimizaciones";
            this.gbOptimizaciones.Size = new System.Drawing.Size(739, 107);
            this.gbOptimizaciones.Text = "Opciones de Optimización";
            // 
            // IntervalDaylayoutControlItem16
            // 
            this.IntervalDaylayoutControlItem16.Control = this.IntervalDayspinEdit1;
            this.IntervalDaylayoutControlItem16.CustomizationFormText = "Intervalo de dias";
            this.IntervalDaylayoutControlItem16.Location = new System.Drawing.Point(21, 17);
            this.IntervalDaylayoutControlItem16.Name = "IntervalDaylayoutControlItem16";
            this.IntervalDaylayoutControlItem16.Size = new System.Drawing.Size(336, 24);
            this.IntervalDaylayoutControlItem16.Text = "Intervalo de dias";
            this.IntervalDaylayoutControlItem16.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem16
            // 
            this.layoutControlItem16.Control = this.chkTryMonth;
            this.layoutControlItem16.CustomizationFormText = "layoutControlItem16";
            this.layoutControlItem16.Location = new System.Drawing.Point(388, 17);
            this.layoutControlItem16.Name = "layoutControlItem16";
            this.layoutControlItem16.Size = new System.Drawing.Size(327, 23);
            this.layoutControlItem16.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem16.TextVisible = false;
            // 
            // PartDay2
            // 
            this.PartDay2.Control = this.cbePartDay1;
            this.PartDay2.CustomizationFormText = "Partir Dia 2";
            this.PartDay2.Location = new System.Drawing.Point(21, 41);
            this.PartDay2.Name = "PartDay2";
            this.PartDay2.Size = new System.Drawing.Size(336, 24);
            this.PartDay2.Text = "Numero de Divisiones de Dia";
            this.PartDay2.TextSize = new System.Drawing.Size(175, 13);
            // 
            // PartDay1
            // 
            this.PartDay1.Control = this.cbePartDay2;
            this.PartDay1.CustomizationFormText = "Partir Dia 1";
            this.PartDay1.Location = new System.Drawing.Point(392, 40);
            this.PartDay1.Name = "PartDay1";
            this.PartDay1.Size = new System.Drawing.Size(323, 25);
            this.PartDay1.Text = "Numero de Divisiones de Dia";
            this.PartDay1.TextSize = new System.Drawing.Size(175, 13);
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.AllowHotTrack = false;
            this.emptySpaceItem3.CustomizationFormText = "emptySpaceItem3";
            this.emptySpaceItem3.Location = new System.Drawing.Point(43, 0);
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Size = new System.Drawing.Size(324, 17);
            this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.CustomizationFormText = "emptySpaceItem1";
            this.emptySpaceItem1.Location = new System.Drawing.Point(367, 17);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(21, 23);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem6
            // 
            this.emptySpaceItem6.AllowHotTrack = false;
            this.emptySpaceItem6.CustomizationFormText = "emptySpaceItem6";
            this.emptySpaceItem6.Location = new System.Drawing.Point(367, 40);
            this.emptySpaceItem6.Name = "emptySpaceItem6";
            this.emptySpaceItem6.Size = new System.Drawing.Size(25, 25);
            this.emptySpaceItem6.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem5
            // 
            this.emptySpaceItem5.AllowHotTrack = false;
            this.emptySpaceItem5.CustomizationFormText = "emptySpaceItem5";
            this.emptySpaceItem5.Location = new System.Drawing.Point(357, 17);
            this.emptySpaceItem5.Name = "emptySpaceItem5";
            this.emptySpaceItem5.Size = new System.Drawing.Size(10, 48);
            this.emptySpaceItem5.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem22
            // 
            this.layoutControlItem22.Control = this.EmitidoslabelControl;
            this.layoutControlItem22.CustomizationFormText = "layoutControlItem22";
            this.layoutControlItem22.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem22.Name = "layoutControlItem22";
            this.layoutControlItem22.Size = new System.Drawing.Size(43, 17);
            this.layoutControlItem22.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem22.TextVisible = false;
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.CustomizationFormText = "emptySpaceItem2";
            this.emptySpaceItem2.Location = new System.Drawing.Point(416, 0);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(299, 17);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem23
            // 
            this.layoutControlItem23.Control = this.RecibidoslabelControl;
            this.layoutControlItem23.CustomizationFormText = "layoutControlItem23";
            this.layoutControlItem23.Location = new System.Drawing.Point(367, 0);
            this.layoutControlItem23.Name = "layoutControlItem23";
            this.layoutControlItem23.Size = new System.Drawing.Size(49, 17);
            this.layoutControlItem23.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem23.TextVisible = false;
            // 
            // emptySpaceItem4
            // 
            this.emptySpaceItem4.AllowHotTrack = false;
            this.emptySpaceItem4.CustomizationFormText = "emptySpaceItem4";
            this.emptySpaceItem4.Location = new System.Drawing.Point(0, 17);
            this.emptySpaceItem4.Name = "emptySpaceItem4";
            this.emptySpaceItem4.Size = new System.Drawing.Size(21, 24);
            this.emptySpaceItem4.TextSize = new System.Drawing.Size(0, 0);
            // 
            // emptySpaceItem7
            // 
            this.emptySpaceItem7.AllowHotTrack = false;
            this.emptySpaceItem7.CustomizationFormText = "emptySpaceItem7";
            this.emptySpaceItem7.Location = new System.Drawing.Point(0, 41);
            this.emptySpaceItem7.Name = "emptySpaceItem7";
            this.emptySpaceItem7.Size = new System.Drawing.Size(21, 24);
            this.emptySpaceItem7.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup11
            // 
            this.layoutControlGroup11.CustomizationFormText = "Configuraciones WebService SAT";
            this.layoutControlGroup11.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem24,
            this.layoutControlItem27,
            this.simpleLabelItem1,
            this.emptySpaceItem8,
            this.layoutControlItem25,
            this.layoutControlItem26,
            this.layoutControlItem28,
            this.layoutControlItem29,
            this.layoutControlItem19,
            this.layoutControlItem34,
            this.emptySpaceItem10});
            this.layoutControlGroup11.Location = new System.Drawing.Point(0, 316);
            this.layoutControlGroup11.Name = "layoutControlGroup11";
            this.layoutControlGroup11.Size = new System.Drawing.Size(739, 232);
            this.layoutControlGroup11.Text = "Configuraciones WebService SAT";
            // 
            // layoutControlItem24
            // 
            this.layoutControlItem24.Control = this.FrecuenciaspinEdit;
            this.layoutControlItem24.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem24.Name = "layoutControlItem24";
            this.layoutControlItem24.Size = new System.Drawing.Size(535, 24);
            this.layoutControlItem24.Text = "Frecuencia de verificacion";
            this.layoutControlItem24.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem27
            // 
            this.layoutControlItem27.Control = this.DescargacomboBoxEdit;
            this.layoutControlItem27.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem27.Name = "layoutControlItem27";
            this.layoutControlItem27.Size = new System.Drawing.Size(535, 24);
            this.layoutControlItem27.Text = "Inicio de Descarga";
            this.layoutControlItem27.TextSize = new System.Drawing.Size(175, 13);
            // 
            // simpleLabelItem1
            // 
            this.simpleLabelItem1.AllowHotTrack = false;
            this.simpleLabelItem1.Location = new System.Drawing.Point(535, 24);
            this.simpleLabelItem1.Name = "simpleLabelItem1";
            this.simpleLabelItem1.Size = new System.Drawing.Size(180, 24);
            this.simpleLabelItem1.Text = "Minutos";
            this.simpleLabelItem1.TextSize = new System.Drawing.Size(175, 13);
            // 
            // emptySpaceItem8
            // 
            this.emptySpaceItem8.AllowHotTrack = false;
            this.emptySpaceItem8.Location = new System.Drawing.Point(535, 48);
            this.emptySpaceItem8.Name = "emptySpaceItem8";
            this.emptySpaceItem8.Size = new System.Drawing.Size(180, 142);
            this.emptySpaceItem8.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem25
            // 
            this.layoutControlItem25.Control = this.VisualizarcheckEdit;
            this.layoutControlItem25.Location = new System.Drawing.Point(0, 144);
            this.layoutControlItem25.Name = "layoutControlItem25";
            this.layoutControlItem25.Size = new System.Drawing.Size(535, 23);
            this.layoutControlItem25.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem25.TextVisible = false;
            // 
            // layoutControlItem26
            // 
            this.layoutControlItem26.Control = this.DescargaDirectoriobuttonEdit;
            this.layoutControlItem26.Location = new System.Drawing.Point(0, 96);
            this.layoutControlItem26.Name = "layoutControlItem26";
            this.layoutControlItem26.Size = new System.Drawing.Size(535, 24);
            this.layoutControlItem26.Text = "Directorio de Descarga";
            this.layoutControlItem26.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem28
            // 
            this.layoutControlItem28.Control = this.RespaldocomboBoxEdit;
            this.layoutControlItem28.Location = new System.Drawing.Point(0, 120);
            this.layoutControlItem28.Name = "layoutControlItem28";
            this.layoutControlItem28.Size = new System.Drawing.Size(535, 24);
            this.layoutControlItem28.Text = "Respaldo de las Descargas";
            this.layoutControlItem28.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem29
            // 
            this.layoutControlItem29.Control = this.ForceAnalysisCheckEdit;
            this.layoutControlItem29.Location = new System.Drawing.Point(0, 167);
            this.layoutControlItem29.Name = "layoutControlItem29";
            this.layoutControlItem29.Size = new System.Drawing.Size(535, 23);
            this.layoutControlItem29.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem29.TextVisible = false;
            // 
            // layoutControlItem19
            // 
            this.layoutControlItem19.Control = this.TipoImportacionComboBoxEdit;
            this.layoutControlItem19.Location = new System.Drawing.Point(0, 72);
            this.layoutControlItem19.Name = "layoutControlItem19";
            this.layoutControlItem19.Size = new System.Drawing.Size(535, 24);
            this.layoutControlItem19.Text = "Inicio de Importación";
            this.layoutControlItem19.TextSize = new System.Drawing.Size(175, 13);
            // 
            // layoutControlItem34
            // 
            this.layoutControlItem34.Control = this.MonitorComboBoxEdit;
            this.layoutControlItem34.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem34.Name = "layoutControlItem34";
            this.layoutControlItem34.Size = new System.Drawing.Size(535, 24);
            this.layoutControlItem34.Text = "Lanzar Monitor";
            this.layoutControlItem34.TextSize = new System.Drawing.Size(175, 13);
            // 
            // emptySpaceItem10
            // 
            this.emptySpaceItem10.AllowHotTrack = false;
            this.emptySpaceItem10.Location = new System.Drawing.Point(535, 0);
            this.emptySpaceItem10.Name = "emptySpaceItem10";
            this.emptySpaceItem10.Size = new System.Drawing.Size(180, 24);
            this.emptySpaceItem10.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlGroup10
            // 
            this.layoutControlGroup10.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem30,
            this.layoutControlItem20,
            this.layoutControlItem36});
            this.layoutControlGroup10.Location = new System.Drawing.Point(0, 66);
            this.layoutControlGroup10.Name = "layoutControlGroup10";
            this.layoutControlGroup10.Size = new System.Drawing.Size(739, 66);
            this.layoutControlGroup10.Text = "Modulos";
            // 
            // layoutControlItem30
            // 
            this.layoutControlItem30.Control = this.chkImportarZalbeno;
            this.layoutControlItem30.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem30.Name = "layoutControlItem30";
            this.layoutControlItem30.Size = new System.Drawing.Size(190, 24);
            this.layoutControlItem30.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem30.TextVisible = false;
            // 
            // layoutControlItem20
            // 
            this.layoutControlItem20.Control = this.txtIDProyZalbeno;
            this.layoutControlItem20.CustomizationFormText = "ID Proyecto Zalbeno";
            this.layoutControlItem20.Location = new System.Drawing.Point(190, 0);
            this.layoutControlItem20.Name = "layoutControlItem20";
            this.layoutControlItem20.Size = new System.Drawing.Size(255, 24);
            this.layoutControlItem20.Text = "ID Proyecto Zalbeno";
            this.layoutControlItem20.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.layoutControlItem20.TextSize = new System.Drawing.Size(89, 13);
            this.layoutControlItem20.TextToControlDistance = 5;
            // 
            // layoutControlItem36
            // 
            this.layoutControlItem36.Control = this.comboBoxEditTipoMigracion;
            this.layoutControlItem36.CustomizationFormText = "Tipo Migracion";
            this.layoutControlItem36.Location = new System.Drawing.Point(445, 0);
            this.layoutControlItem36.Name = "layoutControlItem36";
            this.layoutControlItem36.Size = new System.Drawing.Size(270, 24);
            this.layoutControlItem36.Text = "Tipo Migración";
            this.layoutControlItem36.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.layoutControlItem36.TextSize = new System.Drawing.Size(68, 13);
            this.layoutControlItem36.TextToControlDistance = 5;
            // 
            // layoutControlGroup12
            // 
            this.layoutControlGroup12.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem31,
            this.layoutControlItem32,
            this.emptySpaceItem9});
            this.layoutControlGroup12.Location = new System.Drawing.Point(0, 995);
            this.layoutControlGroup12.Name = "layoutControlGroup12";
            this.layoutControlGroup12.Size = new System.Drawing.Size(739, 66);
            this.layoutControlGroup12.Text = "Limpieza de Bitácora SAT";
            // 
            // layoutControlItem31
            // 
            this.layoutControlItem31.Control = this.LimpiarBitacoracheckEdit;
            this.layoutControlItem31.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem31.Name = "layoutControlItem31";
            this.layoutControlItem31.Size = new System.Drawing.Size(139, 24);
            this.layoutControlItem31.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem31.TextVisible = false;
            // 
            // layoutControlItem32
            // 
            this.layoutControlItem32.Control = this.DiasAntiguedadspinEdit;
            this.layoutControlItem32.Location = new System.Drawing.Point(139, 0);
            this.layoutControlItem32.Name = "layoutControlItem32";
            this.layoutControlItem32.Size = new System.Drawing.Size(155, 24);
            this.layoutControlItem32.Text = "Días de Antigüedad";
            this.layoutControlItem32.TextAlignMode = DevExpress.XtraLayout.TextAlignModeItem.CustomSize;
            this.layoutControlItem32.TextSize = new System.Drawing.Size(93, 13);
            this.layoutControlItem32.TextToControlDistance = 5;
            // 
            // emptySpaceItem9
            // 
            this.emptySpaceItem9.AllowHotTrack = false;
            this.emptySpaceItem9.Location = new System.Drawing.Point(294, 0);
            this.emptySpaceItem9.Name = "emptySpaceItem9";
            this.emptySpaceItem9.Size = new System.Drawing.Size(421, 24);
            this.emptySpaceItem9.TextSize = new System.Drawing.Size(0, 0);
            // 
            // ToolsribbonPage
            // 
            this.ToolsribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.OptionsribbonPageGroup});
            this.ToolsribbonPage.Name = "ToolsribbonPage";
            this.ToolsribbonPage.Text = "Herramientas";
            // 
            // OptionsribbonPageGroup
            // 
            this.OptionsribbonPageGroup.ItemLinks.Add(this.SavebarButtonItem);
            this.OptionsribbonPageGroup.Name = "OptionsribbonPageGroup";
            this.OptionsribbonPageGroup.Text = "Opciones";
            // 
            // SavebarButtonItem
            // 
            this.SavebarButtonItem.Caption = "Guardar";
            this.SavebarButtonItem.Id = 9;
            this.SavebarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.SavebarButtonItem.Name = "SavebarButtonItem";
            this.SavebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SavebarButtonItem_ItemClick);
            // 
            // LargeimageCollection
            // 
            this.LargeimageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeimageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeimageCollection.ImageStream")));
            this.LargeimageCollection.Images.SetKeyName(0, "Save 2.png");
            // 
            // groupControl4
            // 
            this.groupControl4.Location = new System.Drawing.Point(190, 423);
            this.groupControl4.Name = "groupControl4";
            this.groupControl4.Size = new System.Drawing.Size(196, 42);
            this.groupControl4.TabIndex = 25;
            this.groupControl4.Text = "groupControl4";
            // 
            // simpleSeparator1
            // 
            this.simpleSeparator1.AllowHotTrack = false;
            this.simpleSeparator1.Location = new System.Drawing.Point(0, 0);
            this.simpleSeparator1.Name = "simpleSeparator1";
            this.simpleSeparator1.Size = new System.Drawing.Size(715, 2);
            // 
            // xANC130010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 686);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANC130010.IconOptions.Icon")));
            this.Name = "xANC130010";
            this.Text = "Configuración General";
            this.Load += new System.EventHandler(this.xANC130010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl1)).EndInit();
            this.groupControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.comboBoxEditTipoMigracion.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.VerResumencheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonitorComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PathOutputbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DiasAntiguedadspinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LimpiarBitacoracheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoImportacionComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkImportarZalbeno.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ForceAnalysisCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RespaldocomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DescargaDirectoriobuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.VisualizarcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbePartDay1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chkTryMonth.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervalDayspinEdit1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbePartDay2.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MostrarImpuestoscheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FormatOutputButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.txtIDProyZalbeno.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoFechaComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ContrasenaSATtextEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trabajadorProductcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SupplierProductcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProductcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TrabajadorcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SuppliercheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportErrorPathbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportProcessedPathbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportXmlPathbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RRecibidasPathbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.REmitidasPathbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FRecibidasPathbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FEmitidasPathbuttonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FrecuenciaspinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DescargacomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoDeCuentaCombustible.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem35)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoDeCuentaCombustiblelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem14)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem15)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ContrasenaSATlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem18)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem33)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem17)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem21)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gbOptimizaciones)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervalDaylayoutControlItem16)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem16)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDay2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PartDay1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem22)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem23)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup11)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem24)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem27)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleLabelItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem8)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem25)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem26)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem28)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem29)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem19)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem34)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup10)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem30)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem20)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem36)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem31)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem32)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem9)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeimageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private DevExpress.XtraEditors.GroupControl groupControl1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraBars.Ribbon.RibbonPage ToolsribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OptionsribbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem SavebarButtonItem;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private DevExpress.XtraEditors.ButtonEdit DescargaDirectoriobuttonEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem9;
        private DevExpress.XtraEditors.ButtonEdit FormatOutputButtonEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup7;
        private DevExpress.XtraEditors.CheckEdit trabajadorProductcheckEdit;
        private DevExpress.XtraEditors.CheckEdit SupplierProductcheckEdit;
        private DevExpress.XtraEditors.CheckEdit ProductcheckEdit;
        private DevExpress.XtraEditors.CheckEdit TrabajadorcheckEdit;
        private DevExpress.XtraEditors.CheckEdit SuppliercheckEdit;
        private DevExpress.XtraEditors.CheckEdit ClientcheckEdit;
        private DevExpress.XtraEditors.ButtonEdit ImportErrorPathbuttonEdit;
        private DevExpress.XtraEditors.ButtonEdit ImportProcessedPathbuttonEdit;
        private DevExpress.XtraEditors.ButtonEdit ImportXmlPathbuttonEdit;
        private DevExpress.XtraEditors.ButtonEdit RRecibidasPathbuttonEdit;
        private DevExpress.XtraEditors.ButtonEdit REmitidasPathbuttonEdit;
        private DevExpress.XtraEditors.ButtonEdit FRecibidasPathbuttonEdit;
        private DevExpress.XtraEditors.ButtonEdit FEmitidasPathbuttonEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem13;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem14;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem15;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup9;
        private DevExpress.XtraEditors.TextEdit ContrasenaSATtextEdit;
        private DevExpress.XtraLayout.LayoutControlItem ContrasenaSATlayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraEditors.ComboBoxEdit TipoFechaComboBoxEdit;
        private DevExpress.XtraEditors.TextEdit txtIDProyZalbeno;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem17;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem21;
        private DevExpress.XtraLayout.LayoutControlGroup gbOptimizaciones;
        private DevExpress.XtraLayout.LayoutControlItem IntervalDaylayoutControlItem16;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem16;
        private DevExpress.XtraLayout.LayoutControlItem PartDay2;
        private DevExpress.XtraLayout.LayoutControlItem PartDay1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem6;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem22;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem23;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem4;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem7;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup11;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem24;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem27;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem25;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem26;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem28;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem29;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem19;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem33;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem18;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem34;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem10;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup10;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem30;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem20;
        private DevExpress.XtraEditors.CheckEdit chkImportarZalbeno;
        private DevExpress.XtraEditors.CheckEdit VisualizarcheckEdit;
        private DevExpress.XtraEditors.LabelControl RecibidoslabelControl;
        private DevExpress.XtraEditors.LabelControl EmitidoslabelControl;
        private DevExpress.XtraEditors.ComboBoxEdit cbePartDay1;
        private DevExpress.XtraEditors.CheckEdit chkTryMonth;
        private DevExpress.XtraEditors.SpinEdit IntervalDayspinEdit1;
        private DevExpress.XtraEditors.ComboBoxEdit cbePartDay2;
        private System.Windows.Forms.RadioButton impDetRadioButton;
        private System.Windows.Forms.RadioButton ImpSumRadioButton;
        private DevExpress.XtraEditors.CheckEdit MostrarImpuestoscheckEdit;
        private DevExpress.XtraEditors.ComboBoxEdit RespaldocomboBoxEdit;
        private DevExpress.XtraEditors.CheckEdit ForceAnalysisCheckEdit;
        private DevExpress.XtraEditors.ComboBoxEdit TipoImportacionComboBoxEdit;
        private DevExpress.XtraEditors.CheckEdit LimpiarBitacoracheckEdit;
        private DevExpress.XtraEditors.SpinEdit DiasAntiguedadspinEdit;
        private DevExpress.XtraEditors.ButtonEdit PathOutputbuttonEdit;
        private DevExpress.XtraEditors.SpinEdit FrecuenciaspinEdit;
        private DevExpress.XtraEditors.ComboBoxEdit DescargacomboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup4;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup12;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem31;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem32;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem9;
        private DevExpress.XtraEditors.ComboBoxEdit MonitorComboBoxEdit;
        private DevExpress.XtraEditors.CheckEdit VerResumencheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem35;
        private DevExpress.Utils.ImageCollection LargeimageCollection;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEditTipoMigracion;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem36;
        private DevExpress.XtraEditors.GroupControl groupControl4;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator1;
        private DevExpress.XtraEditors.CheckEdit EstadoDeCuentaCombustible;
        private DevExpress.XtraLayout.LayoutControlItem EstadoDeCuentaCombustiblelayoutControlItem;
    }
}
