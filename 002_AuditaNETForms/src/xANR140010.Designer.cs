namespace AuditaNET.Forms
{
    partial class xANR140010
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

        private DevExpress.XtraBars.BarButtonItem ShowMonthViewbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem Export2ExcelbarButtonItem;
        private DevExpress.XtraBars.BarEditItem aniobarEditItem;
        private DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit repositoryItemButtonEdit1;

        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup VistasPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup HerramientasPageGroup;
        private DevExpress.XtraEditors.ButtonEdit Año2ButtonEdit;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        private DevExpress.XtraPivotGrid.PivotGridControl ResultpivotGridControl;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraPivotGrid.PivotGridField AniopivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField MespivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField OrigenpivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField TipoComprobantepivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField AgrupacionpivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField ComprobantespivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField SubtotalpivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField IvapivotGridField;
        private DevExpress.XtraPivotGrid.PivotGridField TotalpivotGridField;
        private DevExpress.XtraEditors.LabelControl OrigenlabelControl;
        private DevExpress.XtraPivotGrid.PivotGridField FuentepivotGridField;
        private DevExpress.XtraBars.BarButtonItem ShowMonthViewReceivedBarButtonItem;
        private System.Windows.Forms.RadioButton FhaPagoRadioButton;
        private System.Windows.Forms.RadioButton FhaEmisionRadioButton;
        private DevExpress.XtraPivotGrid.PivotGridField MetodoPagoPivotGridField;
    }
}
