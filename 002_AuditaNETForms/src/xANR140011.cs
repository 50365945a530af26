/*
 * Shows a yearly payment summary in a pivot grid, with behaviour that depends on the
 * CurrentSatellite value. On Load the year box is set to the current year, the window title is
 * chosen and LoadUserPermissions writes the permitted origins into OrigenlabelControl as a quoted,
 * comma-separated list. Pressing the year box button passes the year, that list and a date-column
 * choice to the business layer, and binds the result to the pivot grid. The ribbon month-view
 * buttons go through ExcecuteOption, which uses the bEnableEvents flag to block re-entry while an
 * option runs.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using DevExpress.XtraPivotGrid;
using DevExpress.XtraBars;
using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using AuditaNET.Classes;

namespace AuditaNET.Forms
{
    /// <summary>
    /// Muestra un resumen anual de pagos efectuados a Clientes, Proveedores y Empleados, por Mes y por Tipo de agrupación
    /// </summary>
    public class xANR140011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        private IContainer components;
        private BarButtonItem ShowMonthViewbarButtonItem;
        private BarButtonItem ShowbarButtonItem;
        private BarButtonItem PrintPreviewbarButtonItem;
        private BarButtonItem Export2ExcelbarButtonItem;
        private BarEditItem aniobarEditItem;
        private DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit repositoryItemButtonEdit1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup VistasPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup HerramientasPageGroup;
        private DevExpress.XtraEditors.ButtonEdit Año2ButtonEdit;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        internal DevExpress.Utils.ImageCollection LargeImageCollection;
        /// <summary>
        /// Rows are Anio, Mes and Fuente, filters are Origen, TipoComprobante, MetodoPago and
        /// Agrupacion, and data cells are Comprobantes and Total, as set in InitializeComponent.
        /// </summary>
        private PivotGridControl ResultpivotGridControl;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private PivotGridField AniopivotGridField;
        private PivotGridField MespivotGridField;
        private PivotGridField OrigenpivotGridField;
        private PivotGridField TipoComprobantepivotGridField;
        private PivotGridField AgrupacionpivotGridField;
        private PivotGridField ComprobantespivotGridField;
        private PivotGridField SubtotalpivotGridField;
        private PivotGridField IvapivotGridField;
        private PivotGridField TotalpivotGridField;
        /// <summary>
        /// Holds the origin filter built by LoadUserPermissions and sent to the query, for example
        /// 'Clientes','Recibos de Nómina'.
        /// </summary>
        private DevExpress.XtraEditors.LabelControl OrigenlabelControl;
        private PivotGridField FuentepivotGridField;
        private BarButtonItem ShowMonthViewReceivedBarButtonItem;
        private System.Windows.Forms.RadioButton FhaPagoRadioButton;
        private System.Windows.Forms.RadioButton FhaEmisionRadioButton;
        private PivotGridField MetodoPagoPivotGridField;
        private PivotGridField RetencionespivotGridField;
        private PivotGridField pivotGridField1;
        private PivotGridField pivotGridField2;
        private PivotGridField pivotGridField3;

        public xANR140011()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Runs the menu option for the monthly view of issued documents. The option key depends on
        /// CurrentSatellite.
        /// </summary>
        private void ShowMonthViewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.CurrentSatellite == SatelliteType.AuditaNET)
            {
                this.ExcecuteOption("ANBY");//AuditaNET
            }

            if (this.CurrentSatellite == SatelliteType.Guardata)
            {
                this.ExcecuteOption("ANCD");//GuardaData
            }
        }

        /// <summary>
        /// Same as the issued view, but runs the option keys for received documents.
        /// </summary>
        private void ShowMonthViewReceivedBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.CurrentSatellite == SatelliteType.AuditaNET)
            {
                this.ExcecuteOption("ANBX");//AuditaNET
            }

            if (this.CurrentSatellite == SatelliteType.Guardata)
            {
                this.ExcecuteOption("ANCE");//GuardaData
            }
        }

        private void ShowbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
           
        }

        /// <summary>
        /// Sets up the form once it is shown; any exception is shown with its stack trace instead
        /// of stopping the form.
        /// </summary>
        private void xANR100010_Load(object sender, EventArgs e)
        {
            try
            {
                // The year is stored as an int, which Convert.ToInt32 in the search handler reads
                // back unchanged.
                this.Año2ButtonEdit.EditValue = DateTime.Now.Year;
                this.FormNameBarStaticItem.Caption = this.Name;

                // The enum has only two values, so exactly one of these titles applies.
                if (this.CurrentSatellite == SatelliteType.AuditaNET)
                {
                    this.Text = "Resumen de pagos anual SAT";
                }
                if (this.CurrentSatellite == SatelliteType.Guardata)
                {
                    this.Text = " Resumen de pagos anual";
                }

                // Must run here, before any search, because the search reads the origin list that
                // this call builds.
                this.LoadUserPermissions();//Carga los permisos del Usuario
            }
            catch (Exception fail)
            { MessageBox.Show(fail.Message + Environment.NewLine + fail.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
        }

        /// <summary>
        /// Loads the summary for the typed year; if the text is not a number, Convert.ToInt32
        /// throws and the catch shows the message.
        /// </summary>
        private void Año2ButtonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                this.Cursor = Cursors.WaitCursor;
                // Lets the wait cursor paint before the blocking query starts.
                Application.DoEvents();
                CLS_gMaestraSAT_BAL mymaestraBAL = new CLS_gMaestraSAT_BAL();
                if (this.CurrentSatellite == SatelliteType.AuditaNET)
                {
                    // When Fecha Pago is selected, the payment-date column name is passed.
                    // Otherwise an empty string is passed, which matches the Fecha Emisión
                    // default.
                    ResultpivotGridControl.DataSource = mymaestraBAL.GetResumenAnualPagos2(Convert.ToInt32(this.Año2ButtonEdit.EditValue),
                        OrigenlabelControl.Text, this.FhaPagoRadioButton.Checked ? "FechaPagoSAT" : string.Empty);
                }
                if (this.CurrentSatellite == SatelliteType.Guardata)
                {
                    ResultpivotGridControl.DataSource = mymaestraBAL.GetResumenAnualPagosG(Convert.ToInt32(this.Año2ButtonEdit.EditValue),
                        OrigenlabelControl.Text, this.FhaPagoRadioButton.Checked ? "FechaPago" : string.Empty);
                }
            }
            catch (Exception fail)
            { MessageBox.Show(fail.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
            finally
            { this.Cursor = Cursors.Default; }
        }

        /// <summary>
        /// Not set in this form; if no caller assigns it before Load, it keeps the enum default
        /// Guardata, the member with value 0.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }

        private void PrintPreviewbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            ResultpivotGridControl.ShowPrintPreview();
        }

        private void Export2ExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            CLS_Excel.ExportAndOpenExcelFile(ResultpivotGridControl);
        }

        /// <summary>
        /// Appends one quoted origin for each granted permission and puts a comma before every
        /// entry except the first. It only appends, so it relies on being called once; a second
        /// call would repeat the entries. A null permission set leaves the label empty.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL myPermissionBAL = new CLS_PermissionBAL();
                if (this.CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_PERMISOS myPermission = myPermissionBAL.GetUserPermissionsOverAuditaNet();//Verifica Permisos de AuditaNET
                    if (myPermission != null)
                    {
                        // For AuditaNET, indexes 0, 1 and 2 grant Clientes, Proveedores and
                        // Recibos de Nómina.
                        if (myPermission[0])//Clientes
                        { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'"; }
                        if (myPermission[1])//Proveedores
                        { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'"; }
                        if (myPermission[2])//Empleados, RecibosNomina
                        { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'"; }

                    }
                }
                if (this.CurrentSatellite == SatelliteType.Guardata)
                {
                    CLS_PERMISOS myPermission = myPermissionBAL.GetUserPermissionsOverGuardata();//Verifica Permisos de GuardaData
                    if (myPermission != null)
                    {
                        // For Guardata, the same three origins come from indexes 2, 3 and 4.
                        if (myPermission[2])//Clientes
                        { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'"; }
                        if (myPermission[3])//Proveedores
                        { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'"; }
                        if (myPermission[4])//Recibos de Nómina
                        { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'"; }
                    }
                }
            }
            catch (Exception fail)
            { MessageBox.Show(string.Format("LoadUserPermissions: {0}", fail.Message)); }
        }

        /// <summary>
        /// Ejecuta las Opciones seleccionables por el Usuario
        /// </summary>
        /// <param name="Option">Clave de Opción</param>
        private void ExcecuteOption(string Option)
        {
            // Ignores a click while another option is still running.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;//Pone en Espera a la Aplicación
                try
                {
                    new CLS_MenuOptions(Option)//Ejecuta las opciones del Menu
                    { ParentForm = this }.PerformOption();
                }
                catch (Exception fail)
                { MessageBox.Show(fail.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information); }
                finally
                {
                    // The finally block resets the status message, the flag and the cursor even
                    // when PerformOption throws, so later clicks are not blocked.
                    this.SetProgramMessage(string.Empty);
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;//Restaura el Cursor
                }
            }
        }

        /// <summary>
        /// Paints negative Total, IVA and SubTotal cells red. Comprobantes and Retenciones are
        /// never recoloured.
        /// </summary>
        private void ResultpivotGridControl_CustomDrawCell(object sender, PivotCustomDrawCellEventArgs e)
        {
            if (e != null)
            {
                // The comparison ignores case, so the IVA field, whose caption is "IVA", matches
                // "Iva".
                if ((string.Compare(e.DataField.Caption, "Total", true) == 0) || (string.Compare(e.DataField.Caption, "Iva", true) == 0) || (string.Compare(e.DataField.Caption, "SubTotal", true) == 0))
                {
                    // Empty and DBNull cells are skipped first, because Convert.ToDecimal throws
                    // on DBNull.
                    if ((e.Value != null) && (e.Value != DBNull.Value) && (Convert.ToDecimal(e.Value) < 0))
                    { e.Appearance.ForeColor = Color.Red; }
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Frees the designer components container, including LargeImageCollection, before the
            // base form disposes its controls.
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
            this.components = new System.ComponentModel.Container();
            DevExpress.XtraEditors.Controls.EditorButtonImageOptions editorButtonImageOptions1 = new DevExpress.XtraEditors.Controls.EditorButtonImageOptions();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject1 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject2 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject3 = new DevExpress.Utils.SerializableAppearanceObject();
            DevExpress.Utils.SerializableAppearanceObject serializableAppearanceObject4 = new DevExpress.Utils.SerializableAppearanceObject();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANR140010));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.VistasPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ShowMonthViewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowMonthViewReceivedBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.HerramientasPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Export2ExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.aniobarEditItem = new DevExpress.XtraBars.BarEditItem();
            this.repositoryItemButtonEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.Año2ButtonEdit = new DevExpress.XtraEditors.ButtonEdit();
            this.LargeImageCollection = new DevExpress.Utils.ImageCollection(this.components);
            this.ResultpivotGridControl = new DevExpress.XtraPivotGrid.PivotGridControl();
            this.AniopivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MespivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.OrigenpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.TipoComprobantepivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.MetodoPagoPivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.AgrupacionpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.ComprobantespivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.SubtotalpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.IvapivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.TotalpivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.FuentepivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.FhaPagoRadioButton = new System.Windows.Forms.RadioButton();
            this.FhaEmisionRadioButton = new System.Windows.Forms.RadioButton();
            this.OrigenlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.pivotGridField1 = new DevExpress.XtraPivotGrid.PivotGridField();
            this.pivotGridField2 = new DevExpress.XtraPivotGrid.PivotGridField();
            this.pivotGridField3 = new DevExpress.XtraPivotGrid.PivotGridField();
            this.RetencionespivotGridField = new DevExpress.XtraPivotGrid.PivotGridField();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Año2ButtonEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultpivotGridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            // 
            // 
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.ShowMonthViewbarButtonItem,
            this.ShowbarButtonItem,
            this.PrintPreviewbarButtonItem,
            this.Export2ExcelbarButtonItem,
            this.aniobarEditItem,
            this.ShowMonthViewReceivedBarButtonItem});
            this.RibbonControl.LargeImages = this.LargeImageCollection;
            this.RibbonControl.MaxItemId = 15;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.repositoryItemButtonEdit1});
            this.RibbonControl.Size = new System.Drawing.Size(780, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.ResultpivotGridControl);
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(780, 418);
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
            this.VistasPageGroup,
            this.HerramientasPageGroup});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Resumen Anual";
            // 
            // VistasPageGroup
            // 
            this.VistasPageGroup.ItemLinks.Add(this.ShowMonthViewbarButtonItem);
            this.VistasPageGroup.ItemLinks.Add(this.ShowbarButtonItem);
            this.VistasPageGroup.ItemLinks.Add(this.ShowMonthViewReceivedBarButtonItem);
            this.VistasPageGroup.Name = "VistasPageGroup";
            this.VistasPageGroup.Text = "Vistas";
            // 
            // ShowMonthViewbarButtonItem
            // 
            this.ShowMonthViewbarButtonItem.Caption = "Vista Mensual de Emitidos";
            this.ShowMonthViewbarButtonItem.Id = 9;
            this.ShowMonthViewbarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ShowMonthViewbarButtonItem.Name = "ShowMonthViewbarButtonItem";
            this.ShowMonthViewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowMonthViewbarButtonItem_ItemClick);
            // 
            // ShowbarButtonItem
            // 
            this.ShowbarButtonItem.Caption = "Mostrar Gráfica";
            this.ShowbarButtonItem.Id = 10;
            this.ShowbarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.ShowbarButtonItem.Name = "ShowbarButtonItem";
            this.ShowbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.ShowbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowbarButtonItem_ItemClick);
            // 
            // ShowMonthViewReceivedBarButtonItem
            // 
            this.ShowMonthViewReceivedBarButtonItem.Caption = "Vista Mensual de Recibidos";
            this.ShowMonthViewReceivedBarButtonItem.Id = 14;
            this.ShowMonthViewReceivedBarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ShowMonthViewReceivedBarButtonItem.Name = "ShowMonthViewReceivedBarButtonItem";
            this.ShowMonthViewReceivedBarButtonItem.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText;
            this.ShowMonthViewReceivedBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowMonthViewReceivedBarButtonItem_ItemClick);
            // 
            // HerramientasPageGroup
            // 
            this.HerramientasPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.HerramientasPageGroup.ItemLinks.Add(this.Export2ExcelbarButtonItem);
            this.HerramientasPageGroup.Name = "HerramientasPageGroup";
            this.HerramientasPageGroup.Text = "Herramientas";
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 11;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // Export2ExcelbarButtonItem
            // 
            this.Export2ExcelbarButtonItem.Caption = "Exportar a Excel";
            this.Export2ExcelbarButtonItem.Id = 12;
            this.Export2ExcelbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.Export2ExcelbarButtonItem.Name = "Export2ExcelbarButtonItem";
            this.Export2ExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.Export2ExcelbarButtonItem_ItemClick);
            // 
            // aniobarEditItem
            // 
            this.aniobarEditItem.Caption = "Año:";
            this.aniobarEditItem.Edit = this.repositoryItemButtonEdit1;
            this.aniobarEditItem.Id = 13;
            this.aniobarEditItem.Name = "aniobarEditItem";
            // 
            // repositoryItemButtonEdit1
            // 
            this.repositoryItemButtonEdit1.AutoHeight = false;
            this.repositoryItemButtonEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.repositoryItemButtonEdit1.Name = "repositoryItemButtonEdit1";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(224, 12);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(23, 13);
            this.labelControl1.TabIndex = 9;
            this.labelControl1.Text = "Año:";
            // 
            // Año2ButtonEdit
            // 
            this.Año2ButtonEdit.Location = new System.Drawing.Point(253, 8);
            this.Año2ButtonEdit.MenuManager = this.RibbonControl;
            this.Año2ButtonEdit.Name = "Año2ButtonEdit";
            editorButtonImageOptions1.Image = global::AuditaNET.Properties.Resources.Search;
            this.Año2ButtonEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo, "", -1, true, true, false, editorButtonImageOptions1, new DevExpress.Utils.KeyShortcut(System.Windows.Forms.Keys.None), serializableAppearanceObject1, serializableAppearanceObject2, serializableAppearanceObject3, serializableAppearanceObject4, "", null, null, DevExpress.Utils.ToolTipAnchor.Default)});
            this.Año2ButtonEdit.Size = new System.Drawing.Size(129, 22);
            this.Año2ButtonEdit.TabIndex = 10;
            this.Año2ButtonEdit.ButtonClick += new DevExpress.XtraEditors.Controls.ButtonPressedEventHandler(this.Año2ButtonEdit_ButtonClick);
            // 
            // LargeImageCollection
            // 
            this.LargeImageCollection.ImageSize = new System.Drawing.Size(32, 32);
            this.LargeImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("LargeImageCollection.ImageStream")));
            this.LargeImageCollection.Images.SetKeyName(0, "Save.png");
            this.LargeImageCollection.Images.SetKeyName(1, "Excel.png");
            this.LargeImageCollection.Images.SetKeyName(2, "Printer.png");
            this.LargeImageCollection.Images.SetKeyName(3, "Search.png");
            this.LargeImageCollection.Images.SetKeyName(4, "Filter.png");
            this.LargeImageCollection.Images.SetKeyName(5, "1416879282_Mac_Chart-128.png");
            this.LargeImageCollection.Images.SetKeyName(6, "1416982887_Calender_Month.png");
            // 
            // ResultpivotGridControl
            // 
            this.ResultpivotGridControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ResultpivotGridControl.Fields.AddRange(new DevExpress.XtraPivotGrid.PivotGridField[] {
            this.AniopivotGridField,
            this.MespivotGridField,
            this.OrigenpivotGridField,
            this.TipoComprobantepivotGridField,
            this.MetodoPagoPivotGridField,
            this.AgrupacionpivotGridField,
            this.ComprobantespivotGridField,
            this.SubtotalpivotGridField,
            this.IvapivotGridField,
            this.TotalpivotGridField,
            this.FuentepivotGridField,
            this.RetencionespivotGridField});
            this.ResultpivotGridControl.Location = new System.Drawing.Point(0, 36);
            this.ResultpivotGridControl.Name = "ResultpivotGridControl";
            this.ResultpivotGridControl.OptionsView.ShowColumnTotals = false;
            this.ResultpivotGridControl.Size = new System.Drawing.Size(780, 382);
            this.ResultpivotGridControl.TabIndex = 11;
            this.ResultpivotGridControl.CustomDrawCell += new DevExpress.XtraPivotGrid.PivotCustomDrawCellEventHandler(this.ResultpivotGridControl_CustomDrawCell);
            // 
            // AniopivotGridField
            // 
            this.AniopivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.AniopivotGridField.AreaIndex = 0;
            this.AniopivotGridField.Caption = "Año";
            this.AniopivotGridField.FieldName = "Anio";
            this.AniopivotGridField.Name = "AniopivotGridField";
            this.AniopivotGridField.Options.AllowEdit = false;
            this.AniopivotGridField.Options.ReadOnly = true;
            // 
            // MespivotGridField
            // 
            this.MespivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.MespivotGridField.AreaIndex = 1;
            this.MespivotGridField.Caption = "Mes";
            this.MespivotGridField.FieldName = "Mes";
            this.MespivotGridField.Name = "MespivotGridField";
            this.MespivotGridField.Options.AllowEdit = false;
            this.MespivotGridField.Options.ReadOnly = true;
            // 
            // OrigenpivotGridField
            // 
            this.OrigenpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.FilterArea;
            this.OrigenpivotGridField.AreaIndex = 0;
            this.OrigenpivotGridField.Caption = "Origen";
            this.OrigenpivotGridField.FieldName = "Origen";
            this.OrigenpivotGridField.Name = "OrigenpivotGridField";
            this.OrigenpivotGridField.Options.AllowEdit = false;
            this.OrigenpivotGridField.Options.ReadOnly = true;
            // 
            // TipoComprobantepivotGridField
            // 
            this.TipoComprobantepivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.FilterArea;
            this.TipoComprobantepivotGridField.AreaIndex = 1;
            this.TipoComprobantepivotGridField.Caption = "TipoComprobante";
            this.TipoComprobantepivotGridField.FieldName = "TipoComprobante";
            this.TipoComprobantepivotGridField.Name = "TipoComprobantepivotGridField";
            this.TipoComprobantepivotGridField.Options.AllowEdit = false;
            this.TipoComprobantepivotGridField.Options.ReadOnly = true;
            // 
            // MetodoPagoPivotGridField
            // 
            this.MetodoPagoPivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.FilterArea;
            this.MetodoPagoPivotGridField.AreaIndex = 2;
            this.MetodoPagoPivotGridField.Caption = "MétodoPago";
            this.MetodoPagoPivotGridField.FieldName = "MetodoPago";
            this.MetodoPagoPivotGridField.Name = "MetodoPagoPivotGridField";
            // 
            // AgrupacionpivotGridField
            // 
            this.AgrupacionpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.FilterArea;
            this.AgrupacionpivotGridField.AreaIndex = 3;
            this.AgrupacionpivotGridField.Caption = "Agrupación";
            this.AgrupacionpivotGridField.FieldName = "Agrupacion";
            this.AgrupacionpivotGridField.Name = "AgrupacionpivotGridField";
            this.AgrupacionpivotGridField.Options.AllowEdit = false;
            this.AgrupacionpivotGridField.Options.ReadOnly = true;
            // 
            // ComprobantespivotGridField
            // 
            this.ComprobantespivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.ComprobantespivotGridField.AreaIndex = 0;
            this.ComprobantespivotGridField.Caption = "Comprobantes";
            this.ComprobantespivotGridField.CellFormat.FormatString = "{0:N0}";
            this.ComprobantespivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.ComprobantespivotGridField.FieldName = "Comprobantes";
            this.ComprobantespivotGridField.Name = "ComprobantespivotGridField";
            this.ComprobantespivotGridField.Options.AllowEdit = false;
            this.ComprobantespivotGridField.Options.ReadOnly = true;
            // 
            // SubtotalpivotGridField
            // 
            this.SubtotalpivotGridField.AreaIndex = 0;
            this.SubtotalpivotGridField.Caption = "SubTotal";
            this.SubtotalpivotGridField.CellFormat.FormatString = "{0:c2}";
            this.SubtotalpivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.SubtotalpivotGridField.FieldName = "SubTotal";
            this.SubtotalpivotGridField.Name = "SubtotalpivotGridField";
            // 
            // IvapivotGridField
            // 
            this.IvapivotGridField.AreaIndex = 1;
            this.IvapivotGridField.Caption = "IVA";
            this.IvapivotGridField.CellFormat.FormatString = "{0:c2}";
            this.IvapivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.IvapivotGridField.FieldName = "Iva";
            this.IvapivotGridField.Name = "IvapivotGridField";
            this.IvapivotGridField.Options.AllowEdit = false;
            this.IvapivotGridField.Options.ReadOnly = true;
            // 
            // TotalpivotGridField
            // 
            this.TotalpivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.TotalpivotGridField.AreaIndex = 1;
            this.TotalpivotGridField.Caption = "Total";
            this.TotalpivotGridField.CellFormat.FormatString = "{0:c2}";
            this.TotalpivotGridField.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.TotalpivotGridField.FieldName = "Total";
            this.TotalpivotGridField.Name = "TotalpivotGridField";
            this.TotalpivotGridField.Options.AllowEdit = false;
            this.TotalpivotGridField.Options.ReadOnly = true;
            // 
            // FuentepivotGridField
            // 
            this.FuentepivotGridField.Area = DevExpress.XtraPivotGrid.PivotArea.RowArea;
            this.FuentepivotGridField.AreaIndex = 2;
            this.FuentepivotGridField.Caption = "Fuente";
            this.FuentepivotGridField.FieldName = "Fuente";
            this.FuentepivotGridField.Name = "FuentepivotGridField";
            this.FuentepivotGridField.Options.AllowEdit = false;
            this.FuentepivotGridField.Options.ReadOnly = true;
            // 
            // panelControl1
            // 
            this.panelControl1.Controls.Add(this.FhaPagoRadioButton);
            this.panelControl1.Controls.Add(this.FhaEmisionRadioButton);
            this.panelControl1.Controls.Add(this.OrigenlabelControl);
            this.panelControl1.Controls.Add(this.labelControl1);
            this.panelControl1.Controls.Add(this.Año2ButtonEdit);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(780, 36);
            this.panelControl1.TabIndex = 12;
            // 
            // FhaPagoRadioButton
            // 
            this.FhaPagoRadioButton.AutoSize = true;
            this.FhaPagoRadioButton.Location = new System.Drawing.Point(103, 10);
            this.FhaPagoRadioButton.Name = "FhaPagoRadioButton";
            this.FhaPagoRadioButton.Size = new System.Drawing.Size(81, 17);
            this.FhaPagoRadioButton.TabIndex = 13;
            this.FhaPagoRadioButton.Text = "Fecha Pago";
            this.FhaPagoRadioButton.UseVisualStyleBackColor = true;
            // 
            // FhaEmisionRadioButton
            // 
            this.FhaEmisionRadioButton.AutoSize = true;
            this.FhaEmisionRadioButton.Checked = true;
            this.FhaEmisionRadioButton.Location = new System.Drawing.Point(5, 10);
            this.FhaEmisionRadioButton.Name = "FhaEmisionRadioButton";
            this.FhaEmisionRadioButton.Size = new System.Drawing.Size(92, 17);
            this.FhaEmisionRadioButton.TabIndex = 12;
            this.FhaEmisionRadioButton.TabStop = true;
            this.FhaEmisionRadioButton.Text = "Fecha Emisión";
            this.FhaEmisionRadioButton.UseVisualStyleBackColor = true;
            // 
            // OrigenlabelControl
            // 
            this.OrigenlabelControl.Location = new System.Drawing.Point(408, 12);
            this.OrigenlabelControl.Name = "OrigenlabelControl";
            this.OrigenlabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenlabelControl.TabIndex = 11;
            // 
            // pivotGridField1
            // 
            this.pivotGridField1.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.pivotGridField1.AreaIndex = 0;
            this.pivotGridField1.Caption = "Comprobantes";
            this.pivotGridField1.CellFormat.FormatString = "{0:N0}";
            this.pivotGridField1.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.pivotGridField1.FieldName = "Comprobantes";
            this.pivotGridField1.Name = "pivotGridField1";
            this.pivotGridField1.Options.AllowEdit = false;
            this.pivotGridField1.Options.ReadOnly = true;
            // 
            // pivotGridField2
            // 
            this.pivotGridField2.Area = DevExpress.XtraPivotGrid.PivotArea.DataArea;
            this.pivotGridField2.AreaIndex = 0;
            this.pivotGridField2.Caption = "Comprobantes";
            this.pivotGridField2.CellFormat.FormatString = "{0:N0}";
            this.pivotGridField2.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.pivotGridField2.FieldName = "Comprobantes";
            this.pivotGridField2.Name = "pivotGridField2";
            this.pivotGridField2.Options.AllowEdit = false;
            this.pivotGridField2.Options.ReadOnly = true;
            // 
            // pivotGridField3
            // 
            this.pivotGridField3.AreaIndex = 0;
            this.pivotGridField3.Caption = "SubTotal";
            this.pivotGridField3.CellFormat.FormatString = "{0:c2}";
            this.pivotGridField3.CellFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.pivotGridField3.FieldName = "SubTotal";
            this.pivotGridField3.Name = "pivotGridField3";
            // 
            // RetencionespivotGridField
            // 
            this.RetencionespivotGridField.AreaIndex = 2;
            this.RetencionespivotGridField.Caption = "Retenciones";
            this.RetencionespivotGridField.FieldName = "Retenciones";
            this.RetencionespivotGridField.Name = "RetencionespivotGridField";
            // 
            // xANR140011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(780, 579);
            this.Name = "xANR140010";
            this.Text = "Resumen de pagos anual SAT";
            this.Load += new System.EventHandler(this.xANR100010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemButtonEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Año2ButtonEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.LargeImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ResultpivotGridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            this.panelControl1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// Tells the form which module it belongs to. It selects the title, option keys, permission
        /// indexes, query method and date-column name.
        /// </summary>
        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }

    }

}
