/*
 * Shows cancelled tax receipts for a chosen month and year. The Buscar button loads every matching
 * record into m_gMaestraList and feeds a monthly summary to the grouping control on the left. Each
 * change of that control's focused group filters the list into the detail grid on the right, after
 * converting amounts and picking a column layout by origin. Ribbon actions then work on the rows
 * checked in the detail grid: they view, download or print XML and PDF, regroup, move or cancel
 * records, or check the export database. The Load handler must run first, because it builds the
 * check-box selector and, by CurrentSatellite, the business objects, field-name sets and report
 * names that the search and download handlers use.
 */
using AuditaNET.Controls;
using AuditaNET.Properties;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Base;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Classes;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml;

namespace AuditaNET.Forms
{
    /// <summary>
    /// The form uses the inherited bEnableEvents flag as a guard. A guarded handler runs only while
    /// the flag is true, sets it false while it works and sets it back in finally, so a guarded
    /// handler fired during another one, for example through PerformClick, returns at once. Code
    /// that must run a guarded handler from inside another, such as reloadData and the cancel
    /// action, sets the flag true around that call.
    /// </summary>
    public class xANC280010 : eBookGeneralRibbonForm
    {
        public int SesionId { get; set; }

        /// <summary>
        /// The search copies this into the grouping control's IsCancelledVisible before loading the
        /// summary. The Load handler resets it to false and the show-cancelled button toggles it.
        /// </summary>
        public bool m_IsCancelledVisible { get; set; }
        /// <summary>
        /// The Lis containing all the loaded Entities in From
        /// </summary>
        private List<CLS_gMaestraInfo> m_gMaestraList;
        /// <summary>
        /// member of maestra business object
        /// </summary>
        private CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Campos de pago
        /// </summary>
        private CLS_ComplementosPagosBAL PagosBAL;

        /// <summary>
        /// Decides which business objects, field names and report names Load picks, and which
        /// permission flags LoadUserPermissions reads. It must be set before the form loads; left
        /// unset it holds the enum's zero value, Guardata.
        /// </summary>
        public xANC280010.SatelliteType CurrentSatellite { get; set; }
        /// <summary>
        /// The temporal var of GridCheckBoxRowSelector
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;

        /// <summary>
        /// Result of the last connection check run by either export button.
        /// </summary>
        public bool ExisteConexion = false;

        /// <summary>
        /// Result of the last emptiness check; it is only set when the connection check succeeded.
        /// </summary>
        public bool BaseVacia = false;

        /// <summary>
        /// The field-name sets are chosen per satellite in Load, and AuditaNET stores SAT
        /// subclasses in these base-typed fields. FieldsMaestra is passed to the monthly list
        /// query.
        /// </summary>
        private CLS_gMaestraInfo.FieldNames FieldsMaestra;

        private CLS_Pago.FieldNames FieldsPago;

        private CLS_DoctoRelacionado.FieldNames FieldsDocto;

        private CLS_gComprobanteInfo.FieldNames FieldsComprobante;

        private DataTable dtImpuestos = new DataTable();

        /// <summary>
        /// Lookup table for the unbound tax columns: rows are matched on ID and IMP, and the
        /// IMPORTE column gives the value.
        /// </summary>
        private DataTable dtFacturasImpuestos = new DataTable();

        /// <summary>
        /// Field names of grid columns whose values come from dtFacturasImpuestos instead of from
        /// the bound record.
        /// </summary>
        private List<string> columnasNuevas = new List<string>();

        /// <summary>
        /// Origin name under which the Layout handler saves the view's layout. It must name the
        /// layout currently shown, so code that restores another origin's layout sets this first.
        /// </summary>
        public string OrigenSeleccionado = "Clientes".Trim();

        /// <summary>
        /// Pattern handed to GetMaestraOutputFileName to name downloaded XML and PDF files. Load
        /// reads it from the satellite's general configuration.
        /// </summary>
        private string OutputNameFormat = string.Empty;

        /// <summary>
        /// Report names are looked up with CLS_ReportBAL.GetReport, and Load sets the Guardata or
        /// the SAT names. The comprobante and recibo reports are picked by record origin when
        /// printing or exporting PDFs.
        /// </summary>
        private string ReportNameComprobante = string.Empty;

        private string ReportNameRecibo = string.Empty;

        private string ReportNameGenericPayments = string.Empty;

        private CLS_ReportBAL ReportBal = new CLS_ReportBAL();

        /// <summary>
        /// Loaded in Load from the generic payments report name of the current satellite.
        /// </summary>
        private CLS_ReportInfo ReportInfo;

        /// <summary>
        /// Report name passed to the monthly summary query of cancelled records.
        /// </summary>
        private string ReportNameCancelled = string.Empty;

        /// <summary>
        /// Holds designer components; Dispose releases them.
        /// </summary>
        private IContainer components;

        internal RibbonPage RibbonPage1;

        private SplitContainerControl splitContainerControl1;

        /// <summary>
        /// Detail grid. Its data source is cleared at the start of each search and replaced with a
        /// filtered list on each group change.
        /// </summary>
        internal DevExpress.XtraGrid.GridControl ImportGrid2Control1;

        /// <summary>
        /// Main view of the detail grid. Its layout is saved per origin whenever it changes, and it
        /// groups by its first two sorted columns, origin and receipt type.
        /// </summary>
        internal DevExpress.XtraGrid.Views.Grid.GridView ImportGrid1View;

        internal DevExpress.XtraGrid.Columns.GridColumn IdGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn OrigenGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn SerieGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn FolioGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn FechaTimbradoGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn RFCEmisorGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn RFCReceptorGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn TotalGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn AgrupacionGridColumn;

        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit AgrupacionRepositoryItemLookUpEdit;

        internal DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn RazonSocialReceptorGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn UUIDGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn SubTotalGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn IvaGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn MonedaGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn IsCancelledGridColumn;

        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit IsCancelledRepositoryItemCheckEdit;

        internal DevExpress.XtraGrid.Columns.GridColumn MessageGridColumn;

        internal DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit RepositoryItemMemoEdit1;

        internal DevExpress.XtraGrid.Columns.GridColumn IsValidGridColumn;

        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit IsValidRepositoryItemCheckEdit;

        internal DevExpress.XtraGrid.Columns.GridColumn TipoNominaGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn PeriodicidadGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn FechaPagoGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn PolizaGeneradaGridColumn;

        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit PolizaGeneradaRepositoryItemCheckEdit;

        internal DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit RPTRepositoryItemLookUpEdit;

        /// <summary>
        /// Month picker holding twelve items from Enero to Diciembre. SelectedIndex + 1 gives the
        /// month number, so index 2 (Marzo) gives 3.
        /// </summary>
        internal DevExpress.XtraEditors.ComboBoxEdit MonthComboBoxEdit;

        internal DevExpress.XtraEditors.LabelControl LabelControl2;

        internal DevExpress.XtraEditors.LabelControl LabelControl1;

        /// <summary>
        /// Year editor. Searches for a year below 2011 are refused.
        /// </summary>
        internal DevExpress.XtraEditors.SpinEdit AnioSpinEdit;

        private RibbonPage OpcionesribbonPage;

        private RibbonPageGroup VisoresribbonPageGroup;

        private BarButtonItem SeleccionarSINFbarButtonItem;

        private BarButtonItem VerXMLbarButtonItem;

        private ImageCollection Largeimage;

        /// <summary>
        /// Left-hand grouping control. It receives the monthly summary and raises
        /// FocuserRowChanged, and its AgrupacionIdList selects which records fill the detail grid.
        /// </summary>
        private CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion1;

        private BarButtonItem VerPrintFormatBarButtonItem;

        private BarButtonItem DownloadXMLbarButtonItem;

        private BarButtonItem AgrupacionBarButtonItem;

        private BarButtonItem CambiarañoBarButtonItem;

        private BarButtonItem CancelarbarButtonItem;

        private BarButtonItem ShowCancelledbarButtonItem;

        private BarButtonItem ShowInfobarButtonItem;

        private BarButtonItem ExpandbarButtonItem;

        private BarButtonItem ColapsebarButtonItem;

        private BarButtonItem FilterbarButtonItem;

        private BarButtonItem SearchbarButtonItem;

        private BarButtonItem ExportExcelbarButtonItem;

        private BarButtonItem PrintPreviewbarButtonItem;

        private RibbonPageGroup DownloadsribbonPageGroup;

        private RibbonPageGroup ToolsribbonPageGroup;

        private RibbonPageGroup OptionsribbonPageGroup;

        private DevExpress.XtraGrid.Columns.GridColumn FechaEmisiongridColumn;

        private DevExpress.XtraGrid.Columns.GridColumn DescuentoGridColumn;

        private DevExpress.XtraGrid.Columns.GridColumn PorcentajeISHGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn ImporteISHGridColumn;

        /// <summary>
        /// Its text is the comma-separated, quoted list of origins the user may see.
        /// LoadUserPermissions builds it, and both search queries take it as the origin filter.
        /// </summary>
        private DevExpress.XtraEditors.LabelControl OrigenlabelControl;

        private BarButtonItem DownLoadPDFbarButtonItem;

        internal DevExpress.XtraGrid.Columns.GridColumn VersionGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn FormaDePagoGridColumn;

        internal DevExpress.XtraGrid.Columns.GridColumn MetodoDePagoGridColumn;

        private BarButtonItem ExportarZalbenobarButtonItem;

        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;

        private DevExpress.XtraGrid.Columns.GridColumn AddendagridColumn;

        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;

        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoGridColumn;

        private BarButtonItem TrabajadoresZalbenobarButtonItem;

        private DevExpress.XtraGrid.Columns.GridColumn FechaCambioEstatusGridColumn;

        private DevExpress.XtraGrid.Columns.GridColumn FechaCancelacionGridColumn;

        private DevExpress.XtraEditors.Repository.RepositoryItemDateEdit repositoryItemDateEdit1;

        /// <summary>
        /// Shows the wait form during searches and PDF export. IsSplashFormVisible is checked
        /// before each show and each close.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;

        /// <summary>
        /// Constructor
        /// </summary>
        public xANC280010()
        {
            // Only builds the controls; the data objects are created later in the Load handler.
            InitializeComponent();
        }

        /// <summary>
        /// Asigna el año y mes actual en cada caja de texto.
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            // SelectedIndex is zero-based, so the current month is shifted down by one: in March,
            // month 3 selects index 2.
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        /// <summary>
        /// Recarga el grid luego de cancelar.
        /// </summary>
        private void reloadData()
        {
            // The Load handler and the search handler both return at once while bEnableEvents is
            // false, and callers of this method hold it false. It is therefore forced true here
            // and set false again at the end, which leaves the caller's finally to restore it.
            bEnableEvents = true;
            // Year and month are captured first because the Load handler calls loadActualDate,
            // which would otherwise reset both to today before the search.
            string mes = MonthComboBoxEdit.SelectedItem.ToString();
            int year = Convert.ToInt32(AnioSpinEdit.EditValue);
            //simulamos la carga inical para que se recargen datos de usuario, y muestre a cada usuario solo los permisos que le corresponden
            xANC110010_Load(this, new EventArgs());
            // Restoring the saved period before the click makes the search run for the period the
            // user was viewing, not for the current month.
            AnioSpinEdit.EditValue = year;
            MonthComboBoxEdit.SelectedItem = mes;
            // PerformClick runs the search handler synchronously, which rebuilds both the record
            // list and the summary.
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Verifica el layout para el grid de detalle
        /// </summary>
        /// <param name="origen"></param>
        /// <param name="tipoComprobante"></param>
        private void verifyGridLayout(string origen, string tipoComprobante)
        {
            // Ensures a layout file exists in the working directory, seeding it from an embedded
            // resource when missing, and restores the detail view from it. The payroll origin
            // enables both Zalbeno buttons, and any other origin disables them.
            string currentDirectory = Environment.CurrentDirectory;
            string FILE_NAME_RECIBO = Path.Combine(currentDirectory, "Recibo1.xml");
            string FILE_NAME_FACTURA_EGRESO = Path.Combine(currentDirectory, "Factura11.xml");
            string FILE_NAME_FACTURA_INGRESO_ = Path.Combine(currentDirectory, "Factura11.xml");
            // The XmlDocument only parses the resource text and writes it out. An existing file is
            // never overwritten, so later changes saved to it survive.
            XmlDocument doc = new XmlDocument();
            // The origin is trimmed before the compare, so trailing spaces in a stored origin
            // still select the payroll branch.
            if (string.Equals(origen.Trim(), "Recibos de Nómina".Trim()))
            {
                ExportarZalbenobarButtonItem.Enabled = true;
                TrabajadoresZalbenobarButtonItem.Enabled = true;
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(FILE_NAME_RECIBO))
                    {
                        doc.LoadXml(Resources.Recibo);
                        doc.Save(FILE_NAME_RECIBO);
                    }
                }
                else
                {
                    if (!File.Exists(FILE_NAME_RECIBO))
                    {
                        doc.LoadXml(Resources.Recibo);
                        doc.Save(FILE_NAME_RECIBO);
                    }
                }
                this.ImportGrid1View.RestoreLayoutFromXml(FILE_NAME_RECIBO);
            }
            else
            {
                ExportarZalbenobarButtonItem.Enabled = false;
                TrabajadoresZalbenobarButtonItem.Enabled = false;
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(FILE_NAME_FACTURA_EGRESO))
                    {
                        doc.LoadXml(Resources.FacturaEgreso);
                        doc.Save(FILE_NAME_FACTURA_EGRESO);
                    }
                    this.ImportGrid1View.RestoreLayoutFromXml(FILE_NAME_FACTURA_EGRESO);
                }
                else
                {
                    if (!File.Exists(FILE_NAME_FACTURA_INGRESO_))
                    {
                        doc.LoadXml(Resources.FacturaIngreso);
                        doc.Save(FILE_NAME_FACTURA_INGRESO_);
                    }
                    this.ImportGrid1View.RestoreLayoutFromXml(FILE_NAME_FACTURA_INGRESO_);
                }
            }
        }

        /// <summary>
        /// Verifica el layout para el grid de detalle
        /// </summary>
        /// <param name="origen"></param>
        private void verifyGridLayout(string origen)
        {
            // Sets OrigenSeleccionado before each restore, so that any Layout event raised during
            // the restore saves under this origin's name and not over the previous origin's
            // layout.
            CLS_xtraGridControl xtraGridControl = new CLS_xtraGridControl();
            // Matching is exact and case-sensitive. An origin other than the three listed changes
            // neither OrigenSeleccionado nor the layout, and only the best-fit below runs.
            if (string.Equals(origen, "Recibos de Nómina".Trim()))
            {
                OrigenSeleccionado = "Recibos de Nómina".Trim();
                xtraGridControl.RestoreDevexpressLayout(this.GetNameLayout("Recibos de Nómina"), this.ImportGrid1View);
            }
            else if (string.Equals(origen, "Clientes".Trim()))
            {
                OrigenSeleccionado = "Clientes".Trim();
                xtraGridControl.RestoreDevexpressLayout(this.GetNameLayout("Clientes"), this.ImportGrid1View);
                // Customer records show the receiver's RFC and name and hide the issuer's.
                // Supplier records get the opposite.
                this.RFCEmisorGridColumn.Visible = false;
                this.RazonSocialEmisorGridColumn.Visible = false;
                this.RFCReceptorGridColumn.Visible = true;
                this.RazonSocialReceptorGridColumn.Visible = true;            
            }
            else if (string.Equals(origen, "Proveedores".Trim()))
            {
                OrigenSeleccionado = "Proveedores".Trim();
                xtraGridControl.RestoreDevexpressLayout(this.GetNameLayout("Proveedores"), this.ImportGrid1View);
                this.RFCEmisorGridColumn.Visible = true;
                this.RazonSocialEmisorGridColumn.Visible = true;
                this.RFCReceptorGridColumn.Visible = false;
                this.RazonSocialReceptorGridColumn.Visible = false;
            }
            // Column widths are fitted after the restore and the visibility changes.
            this.ImportGrid1View.BestFitColumns();
        }

        /// <summary>
        /// Carga los permisos por Usuario
        /// </summary>
        private void LoadUserPermissions()
        {
            // Appends each permitted origin to OrigenlabelControl.Text as a quoted name, separated
            // by commas. Under AuditaNET with flags 0 and 2 set, the text becomes
            // 'Clientes','Recibos de Nómina'. The text is appended to, not replaced, and the
            // search uses its final value as the origin filter.
            try
            {
                CLS_PermissionBAL permissionBAL = new CLS_PermissionBAL();
                if (this.CurrentSatellite == SatelliteType.AuditaNET)
                {
                    // AuditaNET reads flags 0, 1 and 2 for customers, suppliers and payroll. A
                    // null permission object adds nothing.
                    CLS_PERMISOS userPermission = permissionBAL.GetUserPermissionsOverAuditaNet();
                    if (userPermission != null)
                    {
                        if (userPermission[0])
                            this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                        if (userPermission[1])
                            this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                        if (userPermission[2])
                            this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }

                if (this.CurrentSatellite == SatelliteType.Guardata)
                {
                    // Guardata reads flags 2, 3 and 4 for the same three origins.
                    CLS_PERMISOS userPermission = permissionBAL.GetUserPermissionsOverGuardata();
                    if (userPermission != null)
                    {
                        if (userPermission[2])
                            this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                        if (userPermission[3])
                            this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                        if (userPermission[4])
                            this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure is only reported; the form goes on loading with whatever origins were
                // added before it.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene el nombre del layout del grid
        /// </summary>
        private string GetNameLayout(string Origen)
        {
            string returnValue = string.Empty;
            // Joins the satellite's numeric enum value and the origin, so AuditaNET with Clientes
            // gives 1_Clientes. It passes that with the form name to GetLayoutName, so each
            // satellite keeps its own layout per origin.
            returnValue = CLS_xtraGridControl.GetLayoutName(this.Name, string.Format("{0}_{1}", (int)this.CurrentSatellite, Origen));
            return returnValue;
        }

        /// <summary>
        /// Obtiene el path del archivo del layout
        /// </summary>
        private string GetPathFileLayout(string Origen)
        {
            string returnValue = string.Empty;
            // Builds working directory\Temp\v plus the layout name plus .xml. Load only tests this
            // path for existence before saving a default layout.
            returnValue = Path.Combine(Environment.CurrentDirectory, "Temp", string.Format("v{0}.xml", this.GetNameLayout(Origen)));
            return returnValue;
        }

        /// <summary>
        /// Formatea los campos monetarios
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, CustomColumnDisplayTextEventArgs e)
        {
            // A fresh en-US number format is cloned on each call and given a custom
            // negative-currency pattern. With en-US, a positive 1234.5 shows as $1,234.50.
            NumberFormatInfo numberFormatInfo = (NumberFormatInfo)CultureInfo.CreateSpecificCulture("en-US").NumberFormat.Clone();
            numberFormatInfo.CurrencyNegativePattern = 14;

            string valor = string.Format(numberFormatInfo, "{0:c2}", e.Value);

            // Only the Total, Subtotal and Iva fields take this text, so they show en-US currency
            // whatever the machine's regional settings are. Other columns keep the grid's own
            // display text, and a null value formats to an empty string.
            if (e.Column.FieldName == "Total" || e.Column.FieldName == "Subtotal" || e.Column.FieldName == "Iva")
                e.DisplayText = valor;
        }

        /// <summary>
        /// Captura el evento de cerrado de forma
        /// </summary>
        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only sets and resets the wait cursor and the status message. It does not cancel the
            // close, and it does nothing while events are disabled.
            if (this.bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Recoge las propiedades iniciales de configueurcion de forma
        /// </summary>
        private void xANC110010_Load(object sender, EventArgs e)
        {
            // reloadData also calls this handler, after a cancelled or changed record set. Like
            // the other guarded handlers, it returns at once when bEnableEvents is false.
            if (this.bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    //modifica las propiedades para el manejo de datos nulos en la columna DateEdit de las fecha de cancelacion
                    this.repositoryItemDateEdit1.NullDate = DateTime.MinValue;
                    // A date equal to DateTime.MinValue is treated as the null date and drawn as
                    // an empty cell.
                    this.repositoryItemDateEdit1.NullText = string.Empty;

                    // Each load starts with cancelled records hidden from the summary and both
                    // export buttons hidden. Later code only toggles the buttons' Enabled state,
                    // not their Visibility.
                    m_IsCancelledVisible = false;
                    ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    this.SetProgramMessage("Cargando información");

                    // The selector must exist before any row action; those handlers test it for
                    // null before reading the selection.
                    TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);

                    this.FormNameBarStaticItem.Caption = this.Name;
                    // The current period is set before permissions are loaded. No search runs
                    // here, so both grids stay empty until Buscar is clicked.
                    this.loadActualDate();
                    this.LoadUserPermissions();

                    #region DefaultLayout
                    // Saves a layout for each of the three origins when its file is missing, then
                    // shows the customer layout. Errors here are swallowed, so a layout problem
                    // never stops the form from loading.
                    try
                    {
                        CLS_xtraGridControl xtraGridControl = new CLS_xtraGridControl();
                        // For customers and suppliers, the default saved is whatever layout the
                        // view has at this point.
                        if (!System.IO.File.Exists(string.Format("{0}", this.GetPathFileLayout("Clientes"))))
                            xtraGridControl.SaveDevexpressLayout(this.GetNameLayout("Clientes"), this.ImportGrid1View);

                        if (!System.IO.File.Exists(string.Format("{0}", this.GetPathFileLayout("Proveedores"))))
                            xtraGridControl.SaveDevexpressLayout(this.GetNameLayout("Proveedores"), this.ImportGrid1View);

                        if (!System.IO.File.Exists(string.Format("{0}", this.GetPathFileLayout("Recibos de Nómina"))))
                        {
                            // The origin is switched to payroll while the resource layout is
                            // restored, so any Layout event raised by the restore saves under the
                            // payroll name and not over the customer layout. Finally switches it
                            // back, even when the restore fails.
                            string origenPrevio = this.OrigenSeleccionado;
                            this.OrigenSeleccionado = "Recibos de Nómina".Trim();
                            try
                            {
                                // The Recibo resource text is read as UTF-8 bytes into a stream,
                                // restored into the view and then saved under the payroll layout
                                // name.
                                System.IO.MemoryStream ms = new MemoryStream(System.Text.Encoding.UTF8.GetBytes(Resources.Recibo));
                                ms.Seek(0, SeekOrigin.Begin);
                                this.ImportGrid1View.RestoreLayoutFromStream(ms);
                                xtraGridControl.SaveDevexpressLayout(this.GetNameLayout("Recibos de Nómina"), this.ImportGrid1View);
                            }
                            finally
                            {
                                this.OrigenSeleccionado = origenPrevio;
                            }
                        }

                        // The customer layout is the one shown first.
                        xtraGridControl.RestoreDevexpressLayout(this.GetNameLayout("Clientes"), this.ImportGrid1View);
                        this.ImportGrid1View.BestFitColumns();
                    }
                    catch
                    {
                    }
                    #endregion

                    // Both branches set the same members, so the rest of the form works the same
                    // for either satellite. The tests are independent ifs, and exactly one of them
                    // matches for each of the two enum values.
                    if (this.CurrentSatellite == SatelliteType.Guardata)
                    {
                        this.Text = "Comprobantes Cancelados";

                        #region Def of field Names Var

                        this.FieldsComprobante = new CLS_gComprobanteInfo.FieldNames();
                        this.FieldsMaestra = new CLS_gMaestraInfo.FieldNames();
                        this.FieldsPago = new CLS_Pago.FieldNames();
                        this.FieldsDocto = new CLS_DoctoRelacionado.FieldNames();

                        #endregion

                        // The base business objects serve Guardata. The AuditaNET branch assigns
                        // subclasses to the same fields, so later calls go through these fields
                        // for either satellite.
                        m_gMaestraBAL = new CLS_gMaestraBAL();
                        PagosBAL = new CLS_ComplementosPagosBAL();

                        // Guardata reads its export name format from CLS_GeneralConfigBAL;
                        // AuditaNET reads it from CLS_GeneralConfig_BAL.
                        CLS_GeneralConfigInfo ObjGeneralConfig = new CLS_GeneralConfigBAL().GetGeneralConfig();
                        this.OutputNameFormat = ObjGeneralConfig.ExportNameFormat;
                        this.ReportNameComprobante = "GetComprobantes";
                        this.ReportNameRecibo = "GetRecibos";
                        this.ReportNameCancelled = "Guardata_ResumenMensualCancelados";
                        this.ReportNameGenericPayments = "Guardata_GetGenericPayments";
                        // Only the generic payments report is fetched now; the other report names
                        // are looked up when a report is needed.
                        this.ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
                    }

                    if (this.CurrentSatellite == SatelliteType.AuditaNET)
                    {
                        this.Text = "Comprobantes Cancelados SAT";

                        #region Def of field Names Var

                        // The SAT field-name subclasses are stored in the base-typed fields.
                        this.FieldsComprobante = new CLS_gComprobanteSATFieldNames();
                        this.FieldsMaestra = new CLS_gMaestraSATFieldNames();
                        this.FieldsPago = new CLS_PagoSATFieldsName();
                        this.FieldsDocto = new CLS_DoctoRelacionadoSATFieldsName();

                        #endregion

                        m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                        PagosBAL = new CLS_ComplementosPagosSATBAL();

                        CLS_GeneralConfig_Info ObjGeneralConfig = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                        this.OutputNameFormat = ObjGeneralConfig.FormatOutputName;
                        this.ReportNameComprobante = "GetComprobantesSAT";
                        this.ReportNameRecibo = "GetRecibosSAT";
                        this.ReportNameCancelled = "AuditaNET_ResumenMensualCancelados";
                        this.ReportNameGenericPayments = "AuditaNET_GetGenericPayments";
                        this.ReportInfo = ReportBal.GetReport(ReportNameGenericPayments);
                    }
                }
                catch (Exception ex)
                {
                    // A failure leaves any field not yet assigned null. The later handlers then
                    // report the resulting error in their own message boxes.
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Recibe el evento de Activacion de la forma
        /// </summary>
        private void xANC110010_Activated(object sender, EventArgs e)
        {
            // bStart is cleared on the first activation, so the block runs once. The guarded body
            // is empty, so it only toggles bEnableEvents.
            if (this.bStart)
            {
                this.bStart = false;
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    try
                    {
                    }
                    finally
                    {
                        this.bStart = false;
                        this.bEnableEvents = true;
                    }
                }
            }
        }

        /// <summary>
        /// Recibe el evento Clic del boton Buscar
        /// </summary>
        private void SearchSimpleButton_Click(object sender, EventArgs e)
        {
            // Validates the period, clears the detail grid, and loads every cancelled record of
            // the month into m_gMaestraList. It then feeds the month's summary to the grouping
            // control; the detail grid is filled later from that list when the control's focused
            // group changes.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    // The wait form is shown only if it is not already up, and finally closes it
                    // on every path.
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    // DoEvents lets the wait form and the cursor paint before the blocking
                    // queries.
                    Application.DoEvents();
                    // This check runs before any query: a year of 2010 or earlier aborts with a
                    // message and leaves both grids as they were.
                    if (Convert.ToInt32(AnioSpinEdit.EditValue) < 2011)
                        throw new Exception("Debe establecer un año superior al 2010");

                    if (string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))
                        throw new Exception("Debe establecer un mes");
                    // The detail grid is emptied before loading, so rows of the previous period do
                    // not stay on screen during or after the query.
                    ImportGrid2Control1.DataSource = null;
                    ImportGrid2Control1.RefreshDataSource();
                    splashScreenManager1.SetWaitFormDescription("Obtener información del mes y año seleccionados...");
                    // The month goes as a string, so index 0 gives "1"; the year goes as an int.
                    // FieldsMaestra is passed unchanged, and the permitted-origins text is the
                    // origin filter.
                    m_gMaestraList = m_gMaestraBAL.GetCancelledEntityObjectsbyMesAño((MonthComboBoxEdit.SelectedIndex + 1).ToString(), Convert.ToInt32(AnioSpinEdit.EditValue), false, this.FieldsMaestra, OrigenlabelControl.Text);
                    splashScreenManager1.SetWaitFormDescription("Obteniendo el resumen mensual...");
                    // The period and the cancelled flag are copied to the control before
                    // LoadPivotGridData. The summary query takes the month as a number (index + 1)
                    // and the satellite's cancelled-summary report name.
                    this.ctrL_GeneralAgrupacion1.m_anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                    this.ctrL_GeneralAgrupacion1.m_Mes = MonthComboBoxEdit.SelectedItem.ToString();
                    this.ctrL_GeneralAgrupacion1.IsCancelledVisible = this.m_IsCancelledVisible;
                    this.ctrL_GeneralAgrupacion1.LoadPivotGridData(
                        m_gMaestraBAL.GetResumenMensualCancelados(Convert.ToInt32(AnioSpinEdit.EditValue), MonthComboBoxEdit.SelectedIndex + 1, OrigenlabelControl.Text, this.ReportNameCancelled));

                    // Called only after the summary is loaded, on the same control whose
                    // FocuserRowChanged event fills the detail grid.
                    this.ctrL_GeneralAgrupacion1.FocusedCellChanged();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                    bEnableEvents = true;
                    SetProgramMessage("");
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Recibe el evento Clic del boton Vista XML
        /// </summary>
        private void VerXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Shows the XML of the first checked row only. The XML is fetched again by UUID and
            // stored on the record, and an empty or whitespace-only result is refused with a
            // message.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        using (xANV100010 ObjGenericxml = new xANV100010())
                        {
                            //signar xml anterior
                            CLS_gMaestraInfo ObjgMaestraInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                            //signar el xml
                            
                            ObjgMaestraInfo.XML = this.m_gMaestraBAL.GetGenericXML(ObjgMaestraInfo.uuid);
                            // IsNullOrEmpty catches a missing XML, and the trimmed compare catches
                            // one made only of whitespace.
                            if (string.IsNullOrEmpty(ObjgMaestraInfo.XML)
                                || string.Compare(ObjgMaestraInfo.XML.Trim(), string.Empty, true) == 0)
                            {
                                throw new Exception("El registro seleccionado no contiene el XML. Algunas ocaciones el SAT no regresa el XML verique el UUID seleccionado en el portal de contribuyente del SAT.");
                            }

                            ObjGenericxml.gMaestraInfo = ObjgMaestraInfo;
                            ObjGenericxml.ShowDialog();
                            // Returning here skips the message below, which is reached only when
                            // no row is checked. Finally still runs and clears the selection.
                            return;
                        }
                    }
                    throw new Exception("Solo debe seleccionar un xml para poder visualizarlo.");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    // The selection is cleared on every path, including after an error.
                    TempGridCheckMarkSelection.ClearSelection();
                }
            }
        }

        /// <summary>
        /// Carga los datos del grid de detalle cuando se cambia de Fila de grupo
        /// </summary>
        private void ctrL_GeneralAgrupacion1_FocuserRowChanged(object sender, EventArgs e)
        {
            // Rebuilds the detail grid from m_gMaestraList for the groups in the control's
            // AgrupacionIdList. Rows are collected group by group in list order, and their amounts
            // are converted and given a sign. The last row processed decides the layout and the
            // visible columns.
            try
            {
                // The grid is emptied first, so it stays empty whenever the record list or the
                // group list is empty.
                ImportGrid2Control1.DataSource = null;
                // With no groups selected, the Zalbeno export buttons are disabled before anything
                // else runs. Nothing is loaded into the grid in that case.
                if (ctrL_GeneralAgrupacion1.AgrupacionIdList.Count == 0)
                {
                    ExportarZalbenobarButtonItem.Enabled = false;
                    TrabajadoresZalbenobarButtonItem.Enabled = false;
                }

                // Both stay empty when no record matches, and then the layout and the columns are
                // left as they were.
                String origen = "";
                String tipoComprobante = "";
                if (m_gMaestraList != null && m_gMaestraList.Count > 0 && ctrL_GeneralAgrupacion1.AgrupacionIdList != null && ctrL_GeneralAgrupacion1.AgrupacionIdList.Count > 0)
                {
                    this.Cursor = Cursors.WaitCursor;
                    // Checked rows are cleared because they belong to the previous set of rows.
                    TempGridCheckMarkSelection.ClearSelection();
                    List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                    foreach (int Agrupacion in ctrL_GeneralAgrupacion1.AgrupacionIdList)
                    {
                        // FindAll returns a new list, but it holds the same record objects, so the
                        // changes below also alter the entries in m_gMaestraList.
                        List<CLS_gMaestraInfo> gMaestraFilter = m_gMaestraList.FindAll(x => x.AgrupacionId == Agrupacion);

                        if (gMaestraFilter != null && gMaestraFilter.Count > 0)
                        {
                            foreach (CLS_gMaestraInfo row in gMaestraFilter)
                            {
                                // This check runs for every row, so the final enabled state of the
                                // Zalbeno buttons is decided by the last row processed. It does
                                // not depend on whether any row matched.
                                if (row.Origen.Trim() == "Recibos de Nómina" && string.Equals(row.TipoComprobante, "egreso"))
                                {
                                    ExportarZalbenobarButtonItem.Enabled = true;
                                    TrabajadoresZalbenobarButtonItem.Enabled = true;
                                }
                                else
                                {
                                    ExportarZalbenobarButtonItem.Enabled = false;
                                    TrabajadoresZalbenobarButtonItem.Enabled = false;
                                }

                                string[] pesos = new string[] { "MXN", "PESOS" };
                                // An exchange rate of 0, 1, 10, 100 or 1000, or a currency of MXN
                                // or PESOS in any case, becomes 1; any other rate is kept. A USD
                                // record at 17.5 keeps 17.5, while an MXN record at 20 is read as
                                // 1.
                                row.TipoDeCambio = row.TipoDeCambio == 0 || row.TipoDeCambio == 1 || row.TipoDeCambio == 10 || row.TipoDeCambio == 100 || row.TipoDeCambio == 1000 || (row.Moneda != null && pesos.Contains(row.Moneda.Trim().ToUpper())) ? 1 : row.TipoDeCambio;

                                // && binds tighter than ||, so this reads as (customer and
                                // ingreso) or (supplier and egreso). Those totals are only
                                // converted and keep their sign; a customer ingreso of 100 at 17.5
                                // becomes 1750. The origin is trimmed, and the type must be
                                // lowercase to match.
                                if (string.Equals(row.Origen.Trim(), "Clientes".Trim()) && string.Equals(row.TipoComprobante, "ingreso") || (string.Equals(row.Origen.Trim(), "Proveedores".Trim()) && string.Equals(row.TipoComprobante, "egreso")))
                                {
                                    row.Total = row.Total * row.TipoDeCambio;
                                }
                                else if (string.Compare(row.Origen.Trim(), "Recibos de Nómina".Trim(), true) == 0 && string.Compare(row.TipoComprobante, "egreso", true) == 0)
                                {
                                    // Payroll egreso totals, compared without case, are made
                                    // negative after conversion: 500 at rate 1 becomes -500, and
                                    // -500 stays -500.
                                    row.Total = row.Total < 0 ? (row.Total * row.TipoDeCambio) : (row.Total * row.TipoDeCambio) * -1;
                                }
                                else
                                {
                                    // Every other case makes Total, Subtotal and Iva negative
                                    // after conversion. A customer egreso with Subtotal 100, Iva
                                    // 16 and Total 116 at rate 1 shows -100, -16 and -116.
                                    row.Total = row.Total < 0 ? (row.Total * row.TipoDeCambio) : (row.Total * row.TipoDeCambio) * -1;
                                    row.Subtotal = row.Subtotal < 0 ? (row.Subtotal * row.TipoDeCambio) : (row.Subtotal * row.TipoDeCambio) * -1;
                                    row.Iva = row.Iva < 0 ? (row.Iva * row.TipoDeCambio) : (row.Iva * row.TipoDeCambio) * -1;
                                }
                                // Resetting the rate to 1 keeps a later pass over the same shared
                                // record from converting it again. With rate 1 and the signs
                                // already set, a repeat pass leaves the amounts unchanged.
                                row.TipoDeCambio = 1;

                                gMaestraInfoList.Add(row);
                                origen = row.Origen;
                                // The origin is kept as stored, but the type is trimmed and
                                // upper-cased, so the PAGO test below matches any case.
                                tipoComprobante = row.TipoComprobante.Trim().ToUpper();
                            }
                        }
                    }

                    // Layout and columns follow the last row collected, so when the selected
                    // groups hold different origins, that row's origin applies to all of them.
                    if (!string.IsNullOrEmpty(origen))
                    {
                        this.verifyGridLayout(origen);
                        // Payment records hide the discount, total, currency, version, payment
                        // form, payment method and addenda columns, and show the payment date and
                        // amount.
                        if (tipoComprobante == "PAGO")
                        {
                            this.DescuentoGridColumn.Visible = false;
                            this.TotalGridColumn.Visible = false;
                            this.MonedaGridColumn.Visible = false;
                            this.VersionGridColumn.Visible = false;
                            this.FormaDePagoGridColumn.Visible = false;
                            this.MetodoDePagoGridColumn.Visible = false;
                            this.AddendagridColumn.Visible = false;
                            this.FechaPagoGridColumn.Visible = true;
                            this.MontoPagoGridColumn.Visible = true;
                        }
                        else
                        {
                            this.DescuentoGridColumn.Visible = true;
                            this.TotalGridColumn.Visible = true;
                            this.MonedaGridColumn.Visible = true;
                            this.VersionGridColumn.Visible = true;
                            this.FormaDePagoGridColumn.Visible = true;
                            this.MetodoDePagoGridColumn.Visible = true;

                            // Only the FechaPago line belongs to this if. MontoPago is hidden for
                            // every non-payment type, and FechaPago stays visible for payroll.
                            if (!string.Equals(origen, "Recibos de Nómina".Trim()))
                                this.FechaPagoGridColumn.Visible = false;
                            this.MontoPagoGridColumn.Visible = false;
                        }
                    }
                    // The new list is bound only after the layout and the column visibility are
                    // set, and all groups are then expanded.
                    ImportGrid2Control1.DataSource = gMaestraInfoList;
                    ImportGrid1View.ExpandAllGroups();
                    ImportGrid2Control1.RefreshDataSource();
                    SetProgramMessage("");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                this.Cursor = Cursors.Default;
            }
        }

        /// <summary>
        /// Rellena la columna de impuestos de retenciones o trasladados
        /// </summary>
        private void ImportGrid1View_CustomUnboundColumnData(object sender, CustomColumnDataEventArgs e)
        {
            // Supplies the values of columns named in columnasNuevas when the grid asks for data.
            // Each value is the IMPORTE of the first dtFacturasImpuestos row whose ID equals the
            // record's ID and whose IMP equals the column's field name; for record 42 and column
            // IVA the filter is ID= 42 AND IMP='IVA'. With no match, the cell keeps the grid's
            // default value.
            if (columnasNuevas.Contains(e.Column.FieldName) && e.IsGetData)
            {
                CLS_gMaestraInfo row = (CLS_gMaestraInfo)e.Row;
                if (row != null)
                {
                    DataRow[] stockInfo = dtFacturasImpuestos.Select("ID= " + row.ID.ToString() + " AND IMP='" + e.Column.FieldName.Trim() + "'");
                    if (stockInfo.Count() > 0)
                    {
                        // IMPORTE is converted through its string form, so it must parse as a
                        // decimal in the current culture.
                        e.Value = Convert.ToDecimal(stockInfo[0]["IMPORTE"].ToString());
                    }
                }
            }
        }

        /// <summary>
        /// Visualizar el reporte.
        /// </summary>
        private void VerPrintFormatBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Prints one report for all checked rows. The report is chosen by the first checked
            // row's origin, and the IDs of every checked row are joined into one comma-separated
            // filter, so rows 5, 9 and 12 give "5,9,12".
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        //get id entityObject
                        CLS_gMaestraInfo eObjectInfo;
                        CLS_gMaestraInfo ObjgMaestraInfo = eObjectInfo = TempGridCheckMarkSelection.GetSelectedRow(0) as CLS_gMaestraInfo;
                        //get report
                        CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                        CLS_ReportInfo reportInfo = null;
                        // Payroll origins use the recibo report and every other origin the
                        // comprobante report. A missing report stops the action before anything is
                        // printed.
                        if (string.Equals(eObjectInfo.Origen.Trim(), "Recibos de Nómina".Trim()))
                        {
                            reportInfo = reportBAL.GetReport(this.ReportNameRecibo);
                        }
                        else
                        {
                            reportInfo = reportBAL.GetReport(this.ReportNameComprobante);
                        }
                        if (reportInfo == null)
                            throw new Exception("No se ha encontrado el reporte.");

                        // The joined IDs go as the single element of this list, which
                        // PerformReport receives as its where argument.
                        ArrayList whereid = new ArrayList();
                        string wheredin = string.Empty;

                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                        {
                            eObjectInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                            if (string.IsNullOrEmpty(wheredin))
                                wheredin = eObjectInfo.ID.ToString();
                            else
                                wheredin = string.Format("{0},{1}", wheredin, eObjectInfo.ID);
                        }

                        //agregar el campo where
                        whereid.Add(wheredin);
                        //print
                        CLS_Report reportTo = new CLS_Report();
                        // The report connects with the system connection string from the global
                        // configuration.
                        reportTo.connectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;

                        //agregando el qr-code
                        CLS_QRCodeBAL oQRCodeBAL = new CLS_QRCodeBAL();
                        // The satellite number keys both the QR insert and its delete: 99 for
                        // AuditaNET and 98 for Guardata.
                        int satelliteId = 0;
                        CLS_gComprobanteInfo ObjComprobanteInfo = null;
                        if (CurrentSatellite == SatelliteType.AuditaNET)
                        {
                            satelliteId = 99;
                            // The full comprobante is read only for its SelloCFD, which the QR
                            // code needs. The SAT business object is used through its base type.
                            ObjComprobanteInfo = ((CLS_gComprobanteBAL)new CLS_gComproanteSAT_BAL()).GetEntityObject(ObjgMaestraInfo.ID);
                        }
                        else
                        {
                            satelliteId = 98;
                            ObjComprobanteInfo = (new CLS_gComprobanteBAL()).GetEntityObject(ObjgMaestraInfo.ID);
                        }
                        // Only the first checked row gets a QR code, and it gets none when its
                        // comprobante is not found.
                        if (ObjComprobanteInfo != null)
                        {
                            // The QR code is inserted only for the duration of the report run and
                            // removed right after it. The delete also runs when the report throws.
                            oQRCodeBAL.BuildAndInsertQRCode(
                                satelliteId,
                                ObjgMaestraInfo.ID,
                                ObjgMaestraInfo.Total,
                                ObjgMaestraInfo.TipoDeCambio,
                                ObjgMaestraInfo.VersionCFDI,
                                ObjComprobanteInfo.SelloCFD,
                                ObjgMaestraInfo.RFCEmisor,
                                ObjgMaestraInfo.RFCReceptor,
                                ObjgMaestraInfo.uuid,
                                2);
                        }
                        try
                        {
                            //performReport
                            reportTo.PerformReport(reportInfo.Id, whereid, 0);
                        }
                        finally
                        {
                            //borrar el qr-code
                            oQRCodeBAL.DeleteQRCode(satelliteId, ObjgMaestraInfo.ID);
                        }
                        // The selection is cleared only after a successful print, so an error
                        // leaves the rows checked.
                        TempGridCheckMarkSelection.ClearSelection();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Descarga los XMLS del grid.
        /// </summary>
        private void DownloadXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Writes the XML of every checked row into a folder the user picks. A save dialog
            // serves as the picker and only the directory of the chosen path is kept, so the
            // suggested name Save Here is never written.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    string MsgError = "";
                    CLS_gMaestraSAT_BAL oMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                    if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string path = string.Empty;
                        SaveFileDialog folderBrowserDialog1 = new SaveFileDialog();
                        folderBrowserDialog1.FileName = "Save Here";
                        if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                        {
                            path = Path.GetDirectoryName(folderBrowserDialog1.FileName);
                        }

                        // Cancelling the dialog leaves the path empty, and the handler then ends
                        // without a message.
                        if (!string.IsNullOrEmpty(path))
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo eObjectInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;
                                if (eObjectInfo != null)
                                {
                                    try
                                    {
                                        // Each row's XML is fetched again by UUID and stored on
                                        // the record before it is written.
                                        eObjectInfo.XML = this.m_gMaestraBAL.GetGenericXML(eObjectInfo.uuid);
                                        string xmlFile = eObjectInfo.XML.Trim();
                                        // Whitespace between tags is removed: "<a>", a line break
                                        // and two spaces, then "<b/>" become "<a><b/>". Text
                                        // inside elements that holds other characters is left
                                        // alone.
                                        xmlFile = Regex.Replace(xmlFile, @">\s+<", "><");
                                        // The name comes from GetMaestraOutputFileName with the
                                        // configured format, plus .xml. StreamWriter writes UTF-8
                                        // and overwrites an existing file of the same name.
                                        using (StreamWriter sw = new StreamWriter(System.IO.Path.Combine(path, string.Format("{0}.xml", m_gMaestraBAL.GetMaestraOutputFileName(eObjectInfo, this.OutputNameFormat)))))
                                        {
                                            sw.Write(xmlFile);
                                        }
                                        // Each successful file is logged under its Serie-Folio
                                        // name, not under the name of the written file.
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", eObjectInfo.Serie, eObjectInfo.Folio), "", 0, "Descarga OK", eObjectInfo.Origen, "");
                                    }
                                    catch (Exception exData)
                                    {
                                        // A failing row does not stop the loop. The message is
                                        // overwritten each time, so only the last failure is
                                        // reported, after all the other files have been written.
                                        MsgError = string.Format("La factura con UUID [{0}] no contiene XML. Algunas veces el SAT no devuelve el XML de las facturas. Favor de revisar en el portal de contribuyente del SAT. {1}", eObjectInfo.uuid, exData.Message);
                                    }
                                }
                            }
                            // Any failure turns into one message box at the end in place of the
                            // success message.
                            if (!String.IsNullOrEmpty(MsgError))
                            {
                                throw new Exception(MsgError);
                            }
                            else
                            {
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Descarga los PDFs del grid.
        /// </summary>
        private void DownLoadPDFbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Writes a PDF for each checked row into a folder the user picks. A record with a
            // stored PDF (IdPDF above 0) gets the stored bytes; any other record gets a PDF
            // exported from its Crystal report, run for that record's ID alone.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor.Current = Cursors.WaitCursor;
                try
                {
                    string MsgError = "";
                    if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        string path = string.Empty;
                        SaveFileDialog folderBrowserDialog1 = new SaveFileDialog();
                        folderBrowserDialog1.FileName = "Save Here";

                        if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                            path = Path.GetDirectoryName(folderBrowserDialog1.FileName);

                        if (!string.IsNullOrEmpty(path))
                        {
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.ShowWaitForm();
                                splashScreenManager1.SetWaitFormCaption("Exportando PDF");
                                splashScreenManager1.SetWaitFormDescription("...");
                            }
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                // Progress shows as the position out of the total, for example 3
                                // de 10.
                                splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));

                                CLS_gMaestraInfo eObjectInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;

                                // The file name follows the same format as the XML download, with
                                // .PDF at the end.
                                string outPutPDFfileName = string.Format("{0}.PDF", m_gMaestraBAL.GetMaestraOutputFileName(eObjectInfo, this.OutputNameFormat));
                                string FilePDFToWrite = Path.Combine(path, outPutPDFfileName);

                                //pregunta si el documento tiene asociado un PDF, almacenado en Stream, DB antes de creado
                                if (eObjectInfo.IdPDF > 0)
                                {
                                    CLS_FileAttachInfo ObjFileAttachInfo = new CLS_FileAttachInfo();
                                    ObjFileAttachInfo = (new CLS_FileAttach()).GetFileAttach(eObjectInfo.IdPDF, true);
                                    // If the attachment is not found or has Id 0, the row is
                                    // skipped silently, with no file and no log entry.
                                    if (ObjFileAttachInfo != null && ObjFileAttachInfo.Id > 0)
                                    {
                                        LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(FilePDFToWrite, ObjFileAttachInfo.FileData);
                                        CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", eObjectInfo.Serie, eObjectInfo.Folio), "", 0, "Descarga OK", eObjectInfo.Origen, "");
                                    }
                                }
                                else
                                {
                                    //get report
                                    CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                                    // Payroll records use the recibo report and the others the
                                    // comprobante report. A missing report aborts the remaining
                                    // rows, and the files already written stay.
                                    CLS_ReportInfo reportInfo = string.Compare(eObjectInfo.Origen, "Recibos de Nómina") == 0 ? reportBAL.GetReport(ReportNameRecibo) : reportBAL.GetReport(ReportNameComprobante);
                                    //exist report
                                    if (reportInfo == null)
                                    {
                                        throw new Exception("No se encuentra el reporte");
                                    }

                                    // The .rpt file is located by report id under the RPT folder
                                    // of the working directory.
                                    string filename = reportBAL.GetRPTFilePath(System.IO.Path.Combine(Environment.CurrentDirectory, "RPT"), reportInfo.Id);
                                    //printer settings
                                    Hashtable ReportOptions = new Hashtable();
                                    // The report is limited to this one record through the
                                    // @gMaestraIds parameter.
                                    ReportOptions.Add("@gMaestraIds", eObjectInfo.ID.ToString());
                                    using (CrystalDecisions.CrystalReports.Engine.ReportDocument document = CLS_Report.LoadRPT(filename, ReportOptions))
                                    {
                                        //exportando el reporte a PDF
                                        document.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, FilePDFToWrite);
                                    }
                                }
                            }

                            // The wait form is closed before the result message is shown. Finally
                            // checks visibility again, so the close is not repeated.
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                splashScreenManager1.CloseWaitForm();
                            }

                            if (!String.IsNullOrEmpty(MsgError))
                            {
                                throw new Exception(MsgError);
                            }
                            else
                            {
                                MessageBox.Show("Archivos descargados correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + "\n" + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Captura el evento clic del boton que expande los grupos del grid
        /// </summary>
        private void ExpandbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Expands every group of the detail view; it groups by origin and by receipt type.
            this.ImportGrid1View.ExpandAllGroups();
        }

        /// <summary>
        /// Captura el evento clic del boton que colapsa los grupos del grid
        /// </summary>
        private void ColapsebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.ImportGrid1View.CollapseAllGroups();
        }

        /// <summary>
        /// Captura el evento clic del boton que muestra u oculta el filtro del grid
        /// </summary>
        private void FilterbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.ImportGrid1View.OptionsView.ShowAutoFilterRow = !this.ImportGrid1View.OptionsView.ShowAutoFilterRow;
        }

        /// <summary>
        /// Tool para buscar en el devexpress
        /// </summary>
        private void SearchbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (this.ImportGrid1View.IsFindPanelVisible)
                this.ImportGrid1View.HideFindPanel();
            else
                this.ImportGrid1View.ShowFindPanel();
        }

        /// <summary>
        /// Tool para exportar a excel
        /// </summary>
        private void ExportExcelbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_Excel.ExportAndOpenExcelFile(this.ImportGrid2Control1);
        }

        /// <summary>
        /// Tool para printer preview
        /// </summary>
        private void PrintPreviewbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            ImportGrid1View.ShowPrintPreview();
        }

        /// <summary>
        /// Captura el evento clic del boton que cambiar la agrupacion
        /// </summary>
        private void AgrupacionBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                // Inside the check the flag is true, so negating it sets it false.
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // The checked rows go to the grouping dialog. After the dialog closes, the
                    // data is reloaded for the period shown, whatever the user did in it.
                    if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                        for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            gMaestraInfoList.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);

                        if (gMaestraInfoList.Count > 0)
                        {
                            using (xANC140010 ObjAgrupacionForm = new xANC140010())
                            {
                                ObjAgrupacionForm.gMaestraInfoList = gMaestraInfoList;
                                ObjAgrupacionForm.ShowDialog();
                            }
                            // bEnableEvents is false here, so reloadData forces it true for its
                            // own calls and sets it false again; the finally below restores it.
                            this.reloadData();
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Captura el evento clik del boton que cambia de año
        /// </summary>
        private void CambiarañoBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        // Nothing happens unless the user answers Yes. The checked rows then go to
                        // the period dialog, and the data is reloaded for the period shown before.
                        if (MessageBox.Show("Confirma que desea mover los registros seleccionados a otro ejercicio?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                            == DialogResult.Yes)
                        {
                            List<CLS_gMaestraInfo> gMaestraInfoList = new List<CLS_gMaestraInfo>();
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                                gMaestraInfoList.Add(TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo);

                            if (gMaestraInfoList.Count > 0)
                            {
                                using (xANC150010 ObjCambiarAñoForm = new xANC150010())
                                {
                                    ObjCambiarAñoForm.gMaestraInfoList = gMaestraInfoList;
                                    ObjCambiarAñoForm.ShowDialog();
                                }
                                this.reloadData();
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Captura el evento clic del boton que ver informacion
        /// </summary>
        private void ShowInfobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Toggles the view's preview section under each row.
            if (ImportGrid1View.OptionsView.ShowPreview)
                ImportGrid1View.OptionsView.ShowPreview = false;
            else
                ImportGrid1View.OptionsView.ShowPreview = true;
        }

        /// <summary>
        /// Captura el evento click del boto que cancela los comprobantes validos
        /// </summary>
        private void CancelarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = !bEnableEvents;
                this.Cursor = Cursors.WaitCursor;

                try
                {
                    // Cancelling needs at least one checked row, is refused when all rows are
                    // checked, and must also be confirmed by the user.
                    if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0 && !TempGridCheckMarkSelection.IsSelectedAll)
                    {
                        CLS_gMaestraSAT_BAL m_gMaestraSAT_BAL = new CLS_gMaestraSAT_BAL();
                        if (MessageBox.Show("Confirma que desea cancelar los documentos seleccionados?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                            == DialogResult.Yes)
                        {
                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                CLS_gMaestraInfo eObjectInfo = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_gMaestraInfo;

                                if (eObjectInfo != null)
                                {
                                    // Each record is marked invalid and cancelled, with
                                    // Informacion set to Cancelado. It is saved through the
                                    // satellite's business object and then logged.
                                    eObjectInfo.IsValid = false;
                                    eObjectInfo.Cancelado = true;
                                    eObjectInfo.Informacion = "Cancelado";
                                    m_gMaestraBAL.Save(eObjectInfo, null, null);
                                    CLS_BitacoraBAL.PushBitacora("Canceladas", string.Format("{0}{1}.xml", eObjectInfo.Serie, eObjectInfo.Folio), "", 0, "Cancelada OK", eObjectInfo.Origen, "");
                                }
                            }

                            // The search handler is guarded by bEnableEvents, so the flag is set
                            // true around the click to let it run; the finally below restores it.
                            this.bEnableEvents = true;
                            this.SearchSimpleButton.PerformClick();
                            this.bEnableEvents = false;
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + System.Environment.NewLine + ex.StackTrace, "Infromación", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Captura el evento click del boton que muestra las canceladas
        /// </summary>
        private void ShowCancelledbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // The new state takes effect through a fresh search, which copies it into the grouping
            // control.
            if (m_IsCancelledVisible)
            {
                m_IsCancelledVisible = false;
                ShowCancelledbarButtonItem.Caption = "Mostrar canceladas";
            }
            else
            {
                m_IsCancelledVisible = true;
                ShowCancelledbarButtonItem.Caption = "Ocultar canceladas";
            }

            // This handler has no guard, so the click runs the search only while bEnableEvents is
            // true.
            this.SearchSimpleButton.PerformClick();
        }

        /// <summary>
        /// Pinta de rojo el rengron de los comprobantes cancelados
        /// </summary>
        private void ImportGrid1View_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            // Negative handles belong to group rows and other non-data rows, so only data rows are
            // tested. A null Cancelado converts to false.
            if (e.RowHandle >= 0 && Convert.ToBoolean(this.ImportGrid1View.GetRowCellValue(e.RowHandle, this.ImportGrid1View.Columns["Cancelado"])))
            {
                e.Appearance.BackColor = Color.Salmon;
                e.Appearance.BackColor2 = Color.SeaShell;
            }
        }

        /// <summary>
        /// Exportar criterios Importacion Zalbeno
        /// </summary>
        private void ExportarZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            // Runs three checks in order and stops at the first failure with a message. A
            // connection string must be found for the configured project, it must pass
            // VerificaConexionZalbeno, and the database must pass the emptiness check. When all
            // three pass, no message is shown and the results stay in ExisteConexion and
            // BaseVacia.
            CLS_GeneralConfig_BAL oGeneralConfig_BAL = new CLS_GeneralConfig_BAL();
            CLS_GeneralConfig_Info oGeneralConfig_Info = oGeneralConfig_BAL.GetGeneralConfigInfo();
            // The Zalbeno project ID comes from the general AuditaNET configuration, even when the
            // form runs under Guardata.
            string StringConexionZalbeno = BuscaConexionZalbeno(Convert.ToInt32(oGeneralConfig_Info.IDProyZalbeno));

            // An empty string means no project was found for the configured ID.
            if (!string.IsNullOrEmpty(StringConexionZalbeno))
            {
                ExisteConexion = VerificaConexionZalbeno(StringConexionZalbeno);
                if (ExisteConexion)
                {
                    BaseVacia = CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
                    // The Zalbeno database must be empty. A database that already holds data stops
                    // the process with a message.
                    if (!BaseVacia)
                    {
                        MessageBox.Show("Error la Base de Datos Zalbeno no Esta Vacia o no es la Base para Exportar XML.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                    }
                }
                else
                {
                    MessageBox.Show("Error en Conexion a Base de Datos Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }
            else
            {
                MessageBox.Show("No fue Posible Obtener la Información del Proyecto Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }

        }

        /// <summary>
        /// Proceso Exportar a Zalbeno
        /// </summary>
        private void ProcesoExportarZalbeno(string StringConexionZalbeno)
        {
        }

        /// <summary>
        /// Busca la cade de cone3xion en estelite
        /// </summary>
        private string BuscaConexionZalbeno(int IDproy)
        {
            try
            {
                // Looks the project up by ID through the license service proxy, after calling
                // LicenseServiceActive, and returns the project's system connection string. An
                // unknown project gives an empty string.
                CLS_Project oProject = new CLS_Project();
                CLS_LicenseServiceProxy proxy = new CLS_LicenseServiceProxy();
                proxy.LicenseServiceActive();
                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo proyecto = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                proyecto = proxy.GetProject(IDproy);

                if (proyecto != null)
                {
                    new CLS_Config99();
                    return oProject.GetConnectionStringsObject(proyecto).SystemConnectionString;
                }
                else
                {
                    return "";
                }
            }
            catch (Exception ex)
            {
                // Rethrows a new exception that carries only the message, so callers lose the
                // original type and stack trace.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Verifica la conexion a la base Zalbeno
        /// </summary>
        private bool VerificaConexionZalbeno(string StringConexionZalbeno)
        {
            // A new business object is created for each check and receives the connection string
            // to test.
            CLS_ExportarZalbeno_BAL oExportarZalbeno_BAL = new CLS_ExportarZalbeno_BAL();
            return oExportarZalbeno_BAL.VerificaConexionZalbeno(StringConexionZalbeno);
        }

        /// <summary>
        /// Busca si la base esta vacia
        /// </summary>
        private bool CompruebaBaseVaciaZalbeno(string StringConexionZalbeno)
        {
            CLS_ExportarZalbeno_BAL oExportarZalbeno_BAL = new CLS_ExportarZalbeno_BAL();
            return oExportarZalbeno_BAL.CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
        }

        /// <summary>
        /// Exportar Cuentas Zalbeno
        /// </summary>
        private void TrabajadoresZalbenobarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Runs the same three checks as the export button, with the same messages.
            CLS_GeneralConfig_BAL oGeneralConfig_BAL = new CLS_GeneralConfig_BAL();
            CLS_GeneralConfig_Info oGeneralConfig_Info = oGeneralConfig_BAL.GetGeneralConfigInfo();
            string StringConexionZalbeno = BuscaConexionZalbeno(Convert.ToInt32(oGeneralConfig_Info.IDProyZalbeno));

            if (!string.IsNullOrEmpty(StringConexionZalbeno))
            {
                ExisteConexion = VerificaConexionZalbeno(StringConexionZalbeno);
                if (ExisteConexion)
                {
                    BaseVacia = CompruebaBaseVaciaZalbeno(StringConexionZalbeno);
                    if (!BaseVacia)
                    {
                        MessageBox.Show("Error la Base de Datos Zalbeno no Esta Vacia o no es la Base para Exportar XML.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                    }
                }
                else
                {
                    MessageBox.Show("Error en Conexion a Base de Datos Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Stop);
                }
            }
            else
            {
                MessageBox.Show("No fue Posible Obtener la Información del Proyecto Zalbeno.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }

        /// <summary>
        /// Guarda la configuracion de los columnas
        /// </summary>
        private void ImportGrid1View_Layout(object sender, EventArgs e)
        {
            // Saves the view's layout under the name of OrigenSeleccionado whenever the layout
            // changes, so column moves and resizes persist per origin. Failures are ignored, so a
            // save error never interrupts the grid.
            try
            {
                CLS_xtraGridControl xtraGridControl = new CLS_xtraGridControl();
                xtraGridControl.SaveDevexpressLayout(this.GetNameLayout(this.OrigenSeleccionado), this.ImportGrid1View);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer components are disposed here; the base form's cleanup then runs.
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC280010));
            this.RibbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.MonthComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.LabelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.LabelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.AnioSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.splitContainerControl1 = new DevExpress.XtraEditors.SplitContainerControl();
            this.ctrL_GeneralAgrupacion1 = new AuditaNET.Controls.CTRL_GeneralAgrupacion();
            this.ImportGrid2Control1 = new DevExpress.XtraGrid.GridControl();
            this.ImportGrid1View = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.IdGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.OrigenGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SerieGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FolioGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaCambioEstatusGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemDateEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemDateEdit();
            this.FechaCancelacionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaEmisiongridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FechaTimbradoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RFCReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.DescuentoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.TotalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AgrupacionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AgrupacionRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.TipoComprobanteGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialEmisorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RazonSocialReceptorGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.UUIDGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.SubTotalGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IvaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MonedaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsCancelledGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsCancelledRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.MessageGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RepositoryItemMemoEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit();
            this.IsValidGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.IsValidRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.TipoNominaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PeriodicidadGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PolizaGeneradaGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.PolizaGeneradaRepositoryItemCheckEdit = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.PorcentajeISHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.ImporteISHGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.VersionGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.FormaDePagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.MetodoDePagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.AddendagridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.repositoryItemCheckEdit1 = new DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit();
            this.MontoPagoGridColumn = new DevExpress.XtraGrid.Columns.GridColumn();
            this.RPTRepositoryItemLookUpEdit = new DevExpress.XtraEditors.Repository.RepositoryItemLookUpEdit();
            this.OpcionesribbonPage = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.VisoresribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.VerXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.VerPrintFormatBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.DownloadXMLbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownLoadPDFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ToolsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.AgrupacionBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CambiarañoBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.CancelarbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowCancelledbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ShowInfobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportarZalbenobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.TrabajadoresZalbenobarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.OptionsribbonPageGroup = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.ExpandbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ColapsebarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.FilterbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SearchbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.ExportExcelbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.PrintPreviewbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.SeleccionarSINFbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.Largeimage = new DevExpress.Utils.ImageCollection();
            this.splashScreenManager1 = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(global::LORVAVEX.MINETRA.WinForms.WaitForm1), true, true);
            this.OrigenlabelControl = new DevExpress.XtraEditors.LabelControl();
            this.SearchSimpleButton = new DevExpress.XtraEditors.SimpleButton();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).BeginInit();
            this.splitContainerControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid2Control1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid1View)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgrupacionRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsCancelledRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemMemoEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsValidRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PolizaGeneradaRepositoryItemCheckEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RPTRepositoryItemLookUpEdit)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.SeleccionarSINFbarButtonItem,
            this.VerXMLbarButtonItem,
            this.VerPrintFormatBarButtonItem,
            this.DownloadXMLbarButtonItem,
            this.AgrupacionBarButtonItem,
            this.CambiarañoBarButtonItem,
            this.CancelarbarButtonItem,
            this.ShowCancelledbarButtonItem,
            this.ShowInfobarButtonItem,
            this.ExpandbarButtonItem,
            this.ColapsebarButtonItem,
            this.FilterbarButtonItem,
            this.SearchbarButtonItem,
            this.ExportExcelbarButtonItem,
            this.PrintPreviewbarButtonItem,
            this.DownLoadPDFbarButtonItem,
            this.ExportarZalbenobarButtonItem,
            this.TrabajadoresZalbenobarButtonItem});
            this.RibbonControl.LargeImages = this.Largeimage;
            this.RibbonControl.MaxItemId = 29;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.OpcionesribbonPage});
            this.RibbonControl.Size = new System.Drawing.Size(1018, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.OrigenlabelControl);
            this.ClientPanel.Controls.Add(this.splitContainerControl1);
            this.ClientPanel.Controls.Add(this.MonthComboBoxEdit);
            this.ClientPanel.Controls.Add(this.LabelControl2);
            this.ClientPanel.Controls.Add(this.LabelControl1);
            this.ClientPanel.Controls.Add(this.SearchSimpleButton);
            this.ClientPanel.Controls.Add(this.AnioSpinEdit);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(1018, 417);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(5, "filter.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(6, "toggle_collapse_alt.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(7, "toggle_expand_alt.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(8, "download.png");
            // 
            // RibbonPage1
            // 
            this.RibbonPage1.Name = "RibbonPage1";
            this.RibbonPage1.Text = "Opciones";
            // 
            // MonthComboBoxEdit
            // 
            this.MonthComboBoxEdit.Location = new System.Drawing.Point(192, 6);
            this.MonthComboBoxEdit.MenuManager = this.RibbonControl;
            this.MonthComboBoxEdit.Name = "MonthComboBoxEdit";
            this.MonthComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonthComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Enero",
            "Febrero",
            "Marzo",
            "Abril",
            "Mayo",
            "Junio",
            "Julio",
            "Agosto",
            "Septiembre",
            "Octubre",
            "Noviembre",
            "Diciembre"});
            this.MonthComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MonthComboBoxEdit.Size = new System.Drawing.Size(100, 20);
            this.MonthComboBoxEdit.TabIndex = 17;
            // 
            // LabelControl2
            // 
            this.LabelControl2.Location = new System.Drawing.Point(163, 9);
            this.LabelControl2.Name = "LabelControl2";
            this.LabelControl2.Size = new System.Drawing.Size(23, 13);
            this.LabelControl2.TabIndex = 16;
            this.LabelControl2.Text = "Mes:";
            // 
            // LabelControl1
            // 
            this.LabelControl1.Location = new System.Drawing.Point(9, 9);
            this.LabelControl1.Name = "LabelControl1";
            this.LabelControl1.Size = new System.Drawing.Size(23, 13);
            this.LabelControl1.TabIndex = 15;
            this.LabelControl1.Text = "Año:";
            // 
            // AnioSpinEdit
            // 
            this.AnioSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AnioSpinEdit.Location = new System.Drawing.Point(41, 6);
            this.AnioSpinEdit.MenuManager = this.RibbonControl;
            this.AnioSpinEdit.Name = "AnioSpinEdit";
            this.AnioSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.AnioSpinEdit.Properties.DisplayFormat.FormatString = "{0:F0}";
            this.AnioSpinEdit.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.AnioSpinEdit.Properties.IsFloatValue = false;
            this.AnioSpinEdit.Properties.Mask.EditMask = "F00";
            this.AnioSpinEdit.Size = new System.Drawing.Size(100, 20);
            this.AnioSpinEdit.TabIndex = 13;
            // 
            // splitContainerControl1
            // 
            this.splitContainerControl1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.splitContainerControl1.Location = new System.Drawing.Point(0, 32);
            this.splitContainerControl1.Name = "splitContainerControl1";
            // 
            // splitContainerControl1.Panel1
            // 
            this.splitContainerControl1.Panel1.Controls.Add(this.ctrL_GeneralAgrupacion1);
            this.splitContainerControl1.Panel1.Text = "Panel1";
            // 
            // splitContainerControl1.Panel2
            // 
            this.splitContainerControl1.Panel2.Controls.Add(this.ImportGrid2Control1);
            this.splitContainerControl1.Panel2.Text = "Panel2";
            this.splitContainerControl1.Size = new System.Drawing.Size(1018, 382);
            this.splitContainerControl1.SplitterPosition = 493;
            this.splitContainerControl1.TabIndex = 18;
            this.splitContainerControl1.Text = "splitContainerControl1";
            // 
            // ctrL_GeneralAgrupacion1
            // 
            this.ctrL_GeneralAgrupacion1.AgrupacionIdList = null;
            this.ctrL_GeneralAgrupacion1.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(235)))), ((int)(((byte)(236)))), ((int)(((byte)(239)))));
            this.ctrL_GeneralAgrupacion1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ctrL_GeneralAgrupacion1.IsCancelledVisible = false;
            this.ctrL_GeneralAgrupacion1.IsResumenAnual = false;
            this.ctrL_GeneralAgrupacion1.Location = new System.Drawing.Point(0, 0);
            this.ctrL_GeneralAgrupacion1.Name = "ctrL_GeneralAgrupacion1";
            this.ctrL_GeneralAgrupacion1.Size = new System.Drawing.Size(493, 382);
            this.ctrL_GeneralAgrupacion1.TabIndex = 0;
            this.ctrL_GeneralAgrupacion1.FocuserRowChanged += new LORVAVEX.MINETRA.Satelites.Guardata.CTRL_GeneralAgrupaciones.FocuserRowChangedEventHandler(this.ctrL_GeneralAgrupacion1_FocuserRowChanged);
            // 
            // ImportGrid2Control1
            // 
            this.ImportGrid2Control1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ImportGrid2Control1.Location = new System.Drawing.Point(0, 0);
            this.ImportGrid2Control1.MainView = this.ImportGrid1View;
            this.ImportGrid2Control1.MenuManager = this.RibbonControl;
            this.ImportGrid2Control1.Name = "ImportGrid2Control1";
            this.ImportGrid2Control1.RepositoryItems.AddRange(new DevExpress.XtraEditors.Repository.RepositoryItem[] {
            this.AgrupacionRepositoryItemLookUpEdit,
            this.RPTRepositoryItemLookUpEdit,
            this.IsCancelledRepositoryItemCheckEdit,
            this.RepositoryItemMemoEdit1,
            this.IsValidRepositoryItemCheckEdit,
            this.PolizaGeneradaRepositoryItemCheckEdit,
            this.repositoryItemCheckEdit1,
            this.repositoryItemDateEdit1});
            this.ImportGrid2Control1.Size = new System.Drawing.Size(520, 382);
            this.ImportGrid2Control1.TabIndex = 16;
            this.ImportGrid2Control1.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.ImportGrid1View});
            // 
            // ImportGrid1View
            // 
            this.ImportGrid1View.Columns.AddRange(new DevExpress.XtraGrid.Columns.GridColumn[] {
            this.IdGridColumn,
            this.OrigenGridColumn,
            this.SerieGridColumn,
            this.FolioGridColumn,
            this.FechaCambioEstatusGridColumn,
            this.FechaCancelacionGridColumn,
            this.FechaPagoGridColumn,
            this.FechaEmisiongridColumn,
            this.FechaTimbradoGridColumn,
            this.RFCEmisorGridColumn,
            this.RFCReceptorGridColumn,
            this.DescuentoGridColumn,
            this.TotalGridColumn,
            this.AgrupacionGridColumn,
            this.TipoComprobanteGridColumn,
            this.RazonSocialEmisorGridColumn,
            this.RazonSocialReceptorGridColumn,
            this.UUIDGridColumn,
            this.SubTotalGridColumn,
            this.IvaGridColumn,
            this.MonedaGridColumn,
            this.IsCancelledGridColumn,
            this.MessageGridColumn,
            this.IsValidGridColumn,
            this.TipoNominaGridColumn,
            this.PeriodicidadGridColumn,
            this.PolizaGeneradaGridColumn,
            this.PorcentajeISHGridColumn,
            this.ImporteISHGridColumn,
            this.VersionGridColumn,
            this.FormaDePagoGridColumn,
            this.MetodoDePagoGridColumn,
            this.AddendagridColumn,
            this.MontoPagoGridColumn});
            this.ImportGrid1View.CustomizationFormBounds = new System.Drawing.Rectangle(816, 516, 208, 168);
            this.ImportGrid1View.GridControl = this.ImportGrid2Control1;
            this.ImportGrid1View.GroupCount = 2;
            this.ImportGrid1View.GroupSummary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", this.TotalGridColumn, "{0:C}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "Id", this.IdGridColumn, "{0} Registros"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", this.SubTotalGridColumn, "{0:C}"),
            new DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", this.IvaGridColumn, "{0:C}")});
            this.ImportGrid1View.Name = "ImportGrid1View";
            this.ImportGrid1View.OptionsBehavior.Editable = false;
            this.ImportGrid1View.OptionsBehavior.ReadOnly = true;
            this.ImportGrid1View.OptionsView.ShowFooter = true;
            this.ImportGrid1View.SortInfo.AddRange(new DevExpress.XtraGrid.Columns.GridColumnSortInfo[] {
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.OrigenGridColumn, DevExpress.Data.ColumnSortOrder.Ascending),
            new DevExpress.XtraGrid.Columns.GridColumnSortInfo(this.TipoComprobanteGridColumn, DevExpress.Data.ColumnSortOrder.Ascending)});
            this.ImportGrid1View.RowStyle += new DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler(this.ImportGrid1View_RowStyle);
            this.ImportGrid1View.CustomColumnDisplayText += new DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventHandler(this.ImportGrid1View_CustomColumnDisplayText);
            this.ImportGrid1View.Layout += new System.EventHandler(this.ImportGrid1View_Layout);
            // 
            // IdGridColumn
            // 
            this.IdGridColumn.Caption = "Id";
            this.IdGridColumn.FieldName = "ID";
            this.IdGridColumn.Name = "IdGridColumn";
            this.IdGridColumn.OptionsColumn.ReadOnly = true;
            this.IdGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Count, "ID", "{0} Registros")});
            this.IdGridColumn.Visible = true;
            this.IdGridColumn.VisibleIndex = 0;
            this.IdGridColumn.Width = 62;
            // 
            // OrigenGridColumn
            // 
            this.OrigenGridColumn.Caption = "Origen";
            this.OrigenGridColumn.FieldName = "Origen";
            this.OrigenGridColumn.Name = "OrigenGridColumn";
            this.OrigenGridColumn.OptionsColumn.ReadOnly = true;
            this.OrigenGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.OrigenGridColumn.Visible = true;
            this.OrigenGridColumn.VisibleIndex = 0;
            // 
            // SerieGridColumn
            // 
            this.SerieGridColumn.Caption = "Serie";
            this.SerieGridColumn.FieldName = "Serie";
            this.SerieGridColumn.Name = "SerieGridColumn";
            this.SerieGridColumn.OptionsColumn.ReadOnly = true;
            this.SerieGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.SerieGridColumn.Visible = true;
            this.SerieGridColumn.VisibleIndex = 1;
            this.SerieGridColumn.Width = 31;
            // 
            // FolioGridColumn
            // 
            this.FolioGridColumn.Caption = "Folio";
            this.FolioGridColumn.FieldName = "Folio";
            this.FolioGridColumn.Name = "FolioGridColumn";
            this.FolioGridColumn.OptionsColumn.ReadOnly = true;
            this.FolioGridColumn.Visible = true;
            this.FolioGridColumn.VisibleIndex = 2;
            this.FolioGridColumn.Width = 28;
            // 
            // FechaCambioEstatusGridColumn
            // 
            this.FechaCambioEstatusGridColumn.Caption = "Cancelado en Sistema";
            this.FechaCambioEstatusGridColumn.ColumnEdit = this.repositoryItemDateEdit1;
            this.FechaCambioEstatusGridColumn.DisplayFormat.FormatString = "G";
            this.FechaCambioEstatusGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaCambioEstatusGridColumn.FieldName = "FechaCambioEstatus";
            this.FechaCambioEstatusGridColumn.Name = "FechaCambioEstatusGridColumn";
            this.FechaCambioEstatusGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaCambioEstatusGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaCambioEstatusGridColumn.Visible = true;
            this.FechaCambioEstatusGridColumn.VisibleIndex = 3;
            // 
            // repositoryItemDateEdit1
            // 
            this.repositoryItemDateEdit1.AutoHeight = false;
            this.repositoryItemDateEdit1.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.repositoryItemDateEdit1.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.repositoryItemDateEdit1.Name = "repositoryItemDateEdit1";
            // 
            // FechaCancelacionGridColumn
            // 
            this.FechaCancelacionGridColumn.Caption = "Cancelado en SAT";
            this.FechaCancelacionGridColumn.ColumnEdit = this.repositoryItemDateEdit1;
            this.FechaCancelacionGridColumn.DisplayFormat.FormatString = "G";
            this.FechaCancelacionGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaCancelacionGridColumn.FieldName = "FechaCancelacion";
            this.FechaCancelacionGridColumn.Name = "FechaCancelacionGridColumn";
            this.FechaCancelacionGridColumn.OptionsColumn.AllowEdit = false;
            this.FechaCancelacionGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaCancelacionGridColumn.Visible = true;
            this.FechaCancelacionGridColumn.VisibleIndex = 4;
            // 
            // FechaPagoGridColumn
            // 
            this.FechaPagoGridColumn.Caption = "Fecha Pago";
            this.FechaPagoGridColumn.FieldName = "FechaPago";
            this.FechaPagoGridColumn.Name = "FechaPagoGridColumn";
            this.FechaPagoGridColumn.Visible = true;
            this.FechaPagoGridColumn.VisibleIndex = 5;
            // 
            // FechaEmisiongridColumn
            // 
            this.FechaEmisiongridColumn.Caption = "Fecha Emisión";
            this.FechaEmisiongridColumn.DisplayFormat.FormatString = "G";
            this.FechaEmisiongridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaEmisiongridColumn.FieldName = "FechaFacturacion";
            this.FechaEmisiongridColumn.Name = "FechaEmisiongridColumn";
            this.FechaEmisiongridColumn.OptionsColumn.ReadOnly = true;
            this.FechaEmisiongridColumn.Visible = true;
            this.FechaEmisiongridColumn.VisibleIndex = 6;
            this.FechaEmisiongridColumn.Width = 29;
            // 
            // FechaTimbradoGridColumn
            // 
            this.FechaTimbradoGridColumn.Caption = "Fecha Timbrado";
            this.FechaTimbradoGridColumn.DisplayFormat.FormatString = "G";
            this.FechaTimbradoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
            this.FechaTimbradoGridColumn.FieldName = "FechaTimbrado";
            this.FechaTimbradoGridColumn.Name = "FechaTimbradoGridColumn";
            this.FechaTimbradoGridColumn.OptionsColumn.ReadOnly = true;
            this.FechaTimbradoGridColumn.Visible = true;
            this.FechaTimbradoGridColumn.VisibleIndex = 7;
            this.FechaTimbradoGridColumn.Width = 28;
            // 
            // RFCEmisorGridColumn
            // 
            this.RFCEmisorGridColumn.Caption = "RFC Emisor";
            this.RFCEmisorGridColumn.FieldName = "RFCEmisor";
            this.RFCEmisorGridColumn.Name = "RFCEmisorGridColumn";
            this.RFCEmisorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCEmisorGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.RFCEmisorGridColumn.Visible = true;
            this.RFCEmisorGridColumn.VisibleIndex = 8;
            this.RFCEmisorGridColumn.Width = 28;
            // 
            // RFCReceptorGridColumn
            // 
            this.RFCReceptorGridColumn.Caption = "RFC Receptor";
            this.RFCReceptorGridColumn.FieldName = "RFCReceptor";
            this.RFCReceptorGridColumn.Name = "RFCReceptorGridColumn";
            this.RFCReceptorGridColumn.OptionsColumn.ReadOnly = true;
            this.RFCReceptorGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.RFCReceptorGridColumn.Visible = true;
            this.RFCReceptorGridColumn.VisibleIndex = 10;
            this.RFCReceptorGridColumn.Width = 28;
            // 
            // DescuentoGridColumn
            // 
            this.DescuentoGridColumn.Caption = "Descuento";
            this.DescuentoGridColumn.DisplayFormat.FormatString = "C";
            this.DescuentoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.DescuentoGridColumn.FieldName = "Descuento";
            this.DescuentoGridColumn.Name = "DescuentoGridColumn";
            this.DescuentoGridColumn.OptionsColumn.ReadOnly = true;
            this.DescuentoGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Descuento", "{0:C}")});
            this.DescuentoGridColumn.Visible = true;
            this.DescuentoGridColumn.VisibleIndex = 13;
            this.DescuentoGridColumn.Width = 29;
            // 
            // TotalGridColumn
            // 
            this.TotalGridColumn.Caption = "Total";
            this.TotalGridColumn.DisplayFormat.FormatString = "C";
            this.TotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.TotalGridColumn.FieldName = "Total";
            this.TotalGridColumn.Name = "TotalGridColumn";
            this.TotalGridColumn.OptionsColumn.ReadOnly = true;
            this.TotalGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Total", "{0:C}")});
            this.TotalGridColumn.Visible = true;
            this.TotalGridColumn.VisibleIndex = 14;
            this.TotalGridColumn.Width = 29;
            // 
            // AgrupacionGridColumn
            // 
            this.AgrupacionGridColumn.Caption = "Agrupación";
            this.AgrupacionGridColumn.ColumnEdit = this.AgrupacionRepositoryItemLookUpEdit;
            this.AgrupacionGridColumn.FieldName = "AgrupacionId";
            this.AgrupacionGridColumn.Name = "AgrupacionGridColumn";
            this.AgrupacionGridColumn.OptionsColumn.AllowEdit = false;
            this.AgrupacionGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            // 
            // AgrupacionRepositoryItemLookUpEdit
            // 
            this.AgrupacionRepositoryItemLookUpEdit.AutoHeight = false;
            this.AgrupacionRepositoryItemLookUpEdit.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AgrupacionRepositoryItemLookUpEdit.Columns.AddRange(new DevExpress.XtraEditors.Controls.LookUpColumnInfo[] {
            new DevExpress.XtraEditors.Controls.LookUpColumnInfo("Nombre", "Nombre")});
            this.AgrupacionRepositoryItemLookUpEdit.Name = "AgrupacionRepositoryItemLookUpEdit";
            this.AgrupacionRepositoryItemLookUpEdit.NullText = " ";
            this.AgrupacionRepositoryItemLookUpEdit.ReadOnly = true;
            // 
            // TipoComprobanteGridColumn
            // 
            this.TipoComprobanteGridColumn.Caption = "Tipo comprobante";
            this.TipoComprobanteGridColumn.FieldName = "TipoComprobante";
            this.TipoComprobanteGridColumn.Name = "TipoComprobanteGridColumn";
            this.TipoComprobanteGridColumn.OptionsColumn.ReadOnly = true;
            this.TipoComprobanteGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.TipoComprobanteGridColumn.Visible = true;
            this.TipoComprobanteGridColumn.VisibleIndex = 0;
            // 
            // RazonSocialEmisorGridColumn
            // 
            this.RazonSocialEmisorGridColumn.Caption = "Razon Social Emisor";
            this.RazonSocialEmisorGridColumn.FieldName = "RazonSocialEmisor";
            this.RazonSocialEmisorGridColumn.Name = "RazonSocialEmisorGridColumn";
            this.RazonSocialEmisorGridColumn.Visible = true;
            this.RazonSocialEmisorGridColumn.VisibleIndex = 9;
            this.RazonSocialEmisorGridColumn.Width = 27;
            // 
            // RazonSocialReceptorGridColumn
            // 
            this.RazonSocialReceptorGridColumn.Caption = "Razon Social Receptor";
            this.RazonSocialReceptorGridColumn.FieldName = "RazonSocialReceptor";
            this.RazonSocialReceptorGridColumn.Name = "RazonSocialReceptorGridColumn";
            this.RazonSocialReceptorGridColumn.OptionsColumn.AllowEdit = false;
            this.RazonSocialReceptorGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.RazonSocialReceptorGridColumn.Visible = true;
            this.RazonSocialReceptorGridColumn.VisibleIndex = 11;
            this.RazonSocialReceptorGridColumn.Width = 28;
            // 
            // UUIDGridColumn
            // 
            this.UUIDGridColumn.Caption = "UUID";
            this.UUIDGridColumn.FieldName = "uuid";
            this.UUIDGridColumn.Name = "UUIDGridColumn";
            this.UUIDGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.UUIDGridColumn.Visible = true;
            this.UUIDGridColumn.VisibleIndex = 12;
            this.UUIDGridColumn.Width = 28;
            // 
            // SubTotalGridColumn
            // 
            this.SubTotalGridColumn.Caption = "Subtotal";
            this.SubTotalGridColumn.DisplayFormat.FormatString = "C";
            this.SubTotalGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.SubTotalGridColumn.FieldName = "Subtotal";
            this.SubTotalGridColumn.Name = "SubTotalGridColumn";
            this.SubTotalGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Subtotal", "{0:C}")});
            // 
            // IvaGridColumn
            // 
            this.IvaGridColumn.Caption = "IVA";
            this.IvaGridColumn.DisplayFormat.FormatString = "C";
            this.IvaGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.IvaGridColumn.FieldName = "Iva";
            this.IvaGridColumn.Name = "IvaGridColumn";
            this.IvaGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "Iva", "{0:C}")});
            // 
            // MonedaGridColumn
            // 
            this.MonedaGridColumn.Caption = "Moneda";
            this.MonedaGridColumn.FieldName = "Moneda";
            this.MonedaGridColumn.Name = "MonedaGridColumn";
            this.MonedaGridColumn.OptionsColumn.AllowEdit = false;
            this.MonedaGridColumn.OptionsColumn.ReadOnly = true;
            this.MonedaGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.MonedaGridColumn.Visible = true;
            this.MonedaGridColumn.VisibleIndex = 15;
            this.MonedaGridColumn.Width = 29;
            // 
            // IsCancelledGridColumn
            // 
            this.IsCancelledGridColumn.Caption = "Cancelada";
            this.IsCancelledGridColumn.ColumnEdit = this.IsCancelledRepositoryItemCheckEdit;
            this.IsCancelledGridColumn.FieldName = "Cancelado";
            this.IsCancelledGridColumn.Name = "IsCancelledGridColumn";
            // 
            // IsCancelledRepositoryItemCheckEdit
            // 
            this.IsCancelledRepositoryItemCheckEdit.AutoHeight = false;
            this.IsCancelledRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style6;
            this.IsCancelledRepositoryItemCheckEdit.Name = "IsCancelledRepositoryItemCheckEdit";
            // 
            // MessageGridColumn
            // 
            this.MessageGridColumn.Caption = "Información";
            this.MessageGridColumn.ColumnEdit = this.RepositoryItemMemoEdit1;
            this.MessageGridColumn.FieldName = "Informacion";
            this.MessageGridColumn.Name = "MessageGridColumn";
            this.MessageGridColumn.OptionsColumn.AllowEdit = false;
            this.MessageGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // RepositoryItemMemoEdit1
            // 
            this.RepositoryItemMemoEdit1.Name = "RepositoryItemMemoEdit1";
            // 
            // IsValidGridColumn
            // 
            this.IsValidGridColumn.Caption = "Es Valida";
            this.IsValidGridColumn.ColumnEdit = this.IsValidRepositoryItemCheckEdit;
            this.IsValidGridColumn.FieldName = "IsValid";
            this.IsValidGridColumn.Name = "IsValidGridColumn";
            this.IsValidGridColumn.OptionsColumn.AllowEdit = false;
            this.IsValidGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // IsValidRepositoryItemCheckEdit
            // 
            this.IsValidRepositoryItemCheckEdit.AutoHeight = false;
            this.IsValidRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style6;
            this.IsValidRepositoryItemCheckEdit.Name = "IsValidRepositoryItemCheckEdit";
            // 
            // TipoNominaGridColumn
            // 
            this.TipoNominaGridColumn.Caption = "Tipo Nomina";
            this.TipoNominaGridColumn.FieldName = "TipoNomina";
            this.TipoNominaGridColumn.Name = "TipoNominaGridColumn";
            // 
            // PeriodicidadGridColumn
            // 
            this.PeriodicidadGridColumn.Caption = "Periodicidad";
            this.PeriodicidadGridColumn.FieldName = "PeriodicidadPago";
            this.PeriodicidadGridColumn.Name = "PeriodicidadGridColumn";
            // 
            // PolizaGeneradaGridColumn
            // 
            this.PolizaGeneradaGridColumn.Caption = "¿Poliza Generada?";
            this.PolizaGeneradaGridColumn.ColumnEdit = this.PolizaGeneradaRepositoryItemCheckEdit;
            this.PolizaGeneradaGridColumn.FieldName = "PolizaGenerada";
            this.PolizaGeneradaGridColumn.Name = "PolizaGeneradaGridColumn";
            this.PolizaGeneradaGridColumn.OptionsColumn.AllowEdit = false;
            this.PolizaGeneradaGridColumn.OptionsColumn.AllowFocus = false;
            this.PolizaGeneradaGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // PolizaGeneradaRepositoryItemCheckEdit
            // 
            this.PolizaGeneradaRepositoryItemCheckEdit.AutoHeight = false;
            this.PolizaGeneradaRepositoryItemCheckEdit.CheckStyle = DevExpress.XtraEditors.Controls.CheckStyles.Style6;
            this.PolizaGeneradaRepositoryItemCheckEdit.Name = "PolizaGeneradaRepositoryItemCheckEdit";
            // 
            // PorcentajeISHGridColumn
            // 
            this.PorcentajeISHGridColumn.Caption = "Porcentaje ISH";
            this.PorcentajeISHGridColumn.FieldName = "ISHPorcentaje";
            this.PorcentajeISHGridColumn.Name = "PorcentajeISHGridColumn";
            this.PorcentajeISHGridColumn.OptionsColumn.ReadOnly = true;
            // 
            // ImporteISHGridColumn
            // 
            this.ImporteISHGridColumn.Caption = "Importe ISH";
            this.ImporteISHGridColumn.DisplayFormat.FormatString = "C";
            this.ImporteISHGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.ImporteISHGridColumn.FieldName = "ISHImporte";
            this.ImporteISHGridColumn.Name = "ImporteISHGridColumn";
            this.ImporteISHGridColumn.OptionsColumn.ReadOnly = true;
            this.ImporteISHGridColumn.Summary.AddRange(new DevExpress.XtraGrid.GridSummaryItem[] {
            new DevExpress.XtraGrid.GridColumnSummaryItem(DevExpress.Data.SummaryItemType.Sum, "ISHImporte", "{0:C}")});
            // 
            // VersionGridColumn
            // 
            this.VersionGridColumn.Caption = "Versión";
            this.VersionGridColumn.FieldName = "VersionCFDI";
            this.VersionGridColumn.Name = "VersionGridColumn";
            this.VersionGridColumn.OptionsColumn.ReadOnly = true;
            this.VersionGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.VersionGridColumn.Visible = true;
            this.VersionGridColumn.VisibleIndex = 16;
            this.VersionGridColumn.Width = 29;
            // 
            // FormaDePagoGridColumn
            // 
            this.FormaDePagoGridColumn.Caption = "Forma de Pago";
            this.FormaDePagoGridColumn.FieldName = "FormaDePago";
            this.FormaDePagoGridColumn.Name = "FormaDePagoGridColumn";
            this.FormaDePagoGridColumn.OptionsColumn.ReadOnly = true;
            this.FormaDePagoGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.FormaDePagoGridColumn.Visible = true;
            this.FormaDePagoGridColumn.VisibleIndex = 17;
            this.FormaDePagoGridColumn.Width = 40;
            // 
            // MetodoDePagoGridColumn
            // 
            this.MetodoDePagoGridColumn.Caption = "Método De Pago";
            this.MetodoDePagoGridColumn.FieldName = "MetodoDePago";
            this.MetodoDePagoGridColumn.Name = "MetodoDePagoGridColumn";
            this.MetodoDePagoGridColumn.OptionsColumn.ReadOnly = true;
            this.MetodoDePagoGridColumn.OptionsFilter.AutoFilterCondition = DevExpress.XtraGrid.Columns.AutoFilterCondition.Contains;
            this.MetodoDePagoGridColumn.Visible = true;
            this.MetodoDePagoGridColumn.VisibleIndex = 18;
            this.MetodoDePagoGridColumn.Width = 40;
            // 
            // AddendagridColumn
            // 
            this.AddendagridColumn.Caption = "Addenda";
            this.AddendagridColumn.ColumnEdit = this.repositoryItemCheckEdit1;
            this.AddendagridColumn.FieldName = "Addenda";
            this.AddendagridColumn.Name = "AddendagridColumn";
            // 
            // repositoryItemCheckEdit1
            // 
            this.repositoryItemCheckEdit1.AutoHeight = false;
            this.repositoryItemCheckEdit1.Name = "repositoryItemCheckEdit1";
            // 
            // MontoPagoGridColumn
            // 
            this.MontoPagoGridColumn.Caption = "Monto Pago";
            this.MontoPagoGridColumn.DisplayFormat.FormatString = "C";
            this.MontoPagoGridColumn.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom;
            this.MontoPagoGridColumn.FieldName = "MontoPago";
            this.MontoPagoGridColumn.Name = "MontoPagoGridColumn";
            // 
            // RPTRepositoryItemLookUpEdit
            // 
            this.RPTRepositoryItemLookUpEdit.Name = "RPTRepositoryItemLookUpEdit";
            // 
            // OpcionesribbonPage
            // 
            this.OpcionesribbonPage.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.VisoresribbonPageGroup,
            this.DownloadsribbonPageGroup,
            this.ToolsribbonPageGroup,
            this.OptionsribbonPageGroup});
            this.OpcionesribbonPage.Name = "OpcionesribbonPage";
            this.OpcionesribbonPage.Text = "Opcciones";
            // 
            // VisoresribbonPageGroup
            // 
            this.VisoresribbonPageGroup.ItemLinks.Add(this.VerXMLbarButtonItem);
            this.VisoresribbonPageGroup.ItemLinks.Add(this.VerPrintFormatBarButtonItem);
            this.VisoresribbonPageGroup.Name = "VisoresribbonPageGroup";
            this.VisoresribbonPageGroup.Text = "Visores";
            // 
            // VerXMLbarButtonItem
            // 
            this.VerXMLbarButtonItem.Caption = "Ver XML";
            this.VerXMLbarButtonItem.Id = 10;
            this.VerXMLbarButtonItem.ImageOptions.LargeImageIndex = 0;
            this.VerXMLbarButtonItem.Name = "VerXMLbarButtonItem";
            this.VerXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerXMLbarButtonItem_ItemClick);
            // 
            // VerPrintFormatBarButtonItem
            // 
            this.VerPrintFormatBarButtonItem.Caption = "Ver Formato";
            this.VerPrintFormatBarButtonItem.Id = 11;
            this.VerPrintFormatBarButtonItem.ImageOptions.LargeImageIndex = 9;
            this.VerPrintFormatBarButtonItem.Name = "VerPrintFormatBarButtonItem";
            this.VerPrintFormatBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.VerPrintFormatBarButtonItem_ItemClick);
            // 
            // DownloadsribbonPageGroup
            // 
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.DownloadXMLbarButtonItem);
            this.DownloadsribbonPageGroup.ItemLinks.Add(this.DownLoadPDFbarButtonItem);
            this.DownloadsribbonPageGroup.Name = "DownloadsribbonPageGroup";
            this.DownloadsribbonPageGroup.Text = "Descargas";
            // 
            // DownloadXMLbarButtonItem
            // 
            this.DownloadXMLbarButtonItem.Caption = "Descargar XML";
            this.DownloadXMLbarButtonItem.Id = 12;
            this.DownloadXMLbarButtonItem.ImageOptions.ImageIndex = 8;
            this.DownloadXMLbarButtonItem.Name = "DownloadXMLbarButtonItem";
            this.DownloadXMLbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadXMLbarButtonItem_ItemClick);
            // 
            // DownLoadPDFbarButtonItem
            // 
            this.DownLoadPDFbarButtonItem.Caption = "Descargar PDF";
            this.DownLoadPDFbarButtonItem.Id = 25;
            this.DownLoadPDFbarButtonItem.ImageOptions.ImageIndex = 8;
            this.DownLoadPDFbarButtonItem.Name = "DownLoadPDFbarButtonItem";
            this.DownLoadPDFbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownLoadPDFbarButtonItem_ItemClick);
            // 
            // ToolsribbonPageGroup
            // 
            this.ToolsribbonPageGroup.ItemLinks.Add(this.AgrupacionBarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.CambiarañoBarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.CancelarbarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ShowCancelledbarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ShowInfobarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.ExportarZalbenobarButtonItem);
            this.ToolsribbonPageGroup.ItemLinks.Add(this.TrabajadoresZalbenobarButtonItem);
            this.ToolsribbonPageGroup.Name = "ToolsribbonPageGroup";
            this.ToolsribbonPageGroup.Text = "Herramientas";
            this.ToolsribbonPageGroup.Visible = false;
            // 
            // AgrupacionBarButtonItem
            // 
            this.AgrupacionBarButtonItem.Caption = "Cambiar Agrupación";
            this.AgrupacionBarButtonItem.Id = 13;
            this.AgrupacionBarButtonItem.ImageOptions.LargeImageIndex = 7;
            this.AgrupacionBarButtonItem.Name = "AgrupacionBarButtonItem";
            this.AgrupacionBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.AgrupacionBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.AgrupacionBarButtonItem_ItemClick);
            // 
            // CambiarañoBarButtonItem
            // 
            this.CambiarañoBarButtonItem.Caption = "Cambiar Mes o Año";
            this.CambiarañoBarButtonItem.Id = 14;
            this.CambiarañoBarButtonItem.ImageOptions.LargeImageIndex = 8;
            this.CambiarañoBarButtonItem.Name = "CambiarañoBarButtonItem";
            this.CambiarañoBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.CambiarañoBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CambiarañoBarButtonItem_ItemClick);
            // 
            // CancelarbarButtonItem
            // 
            this.CancelarbarButtonItem.Caption = "Cancelar";
            this.CancelarbarButtonItem.Id = 15;
            this.CancelarbarButtonItem.ImageOptions.LargeImageIndex = 5;
            this.CancelarbarButtonItem.Name = "CancelarbarButtonItem";
            this.CancelarbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.CancelarbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.CancelarbarButtonItem_ItemClick);
            // 
            // ShowCancelledbarButtonItem
            // 
            this.ShowCancelledbarButtonItem.Caption = "Mostrar Canceladas";
            this.ShowCancelledbarButtonItem.Id = 16;
            this.ShowCancelledbarButtonItem.ImageOptions.LargeImageIndex = 6;
            this.ShowCancelledbarButtonItem.Name = "ShowCancelledbarButtonItem";
            this.ShowCancelledbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.ShowCancelledbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowCancelledbarButtonItem_ItemClick);
            // 
            // ShowInfobarButtonItem
            // 
            this.ShowInfobarButtonItem.Caption = "Mostrar Información";
            this.ShowInfobarButtonItem.Id = 17;
            this.ShowInfobarButtonItem.ImageOptions.LargeImageIndex = 4;
            this.ShowInfobarButtonItem.Name = "ShowInfobarButtonItem";
            this.ShowInfobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.ShowInfobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ShowInfobarButtonItem_ItemClick);
            // 
            // ExportarZalbenobarButtonItem
            // 
            this.ExportarZalbenobarButtonItem.Caption = "Exportar Zalbeno";
            this.ExportarZalbenobarButtonItem.Id = 27;
            this.ExportarZalbenobarButtonItem.ImageOptions.LargeImageIndex = 10;
            this.ExportarZalbenobarButtonItem.Name = "ExportarZalbenobarButtonItem";
            this.ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.ExportarZalbenobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportarZalbenobarButtonItem_ItemClick);
            // 
            // TrabajadoresZalbenobarButtonItem
            // 
            this.TrabajadoresZalbenobarButtonItem.Caption = "Trabajadores Zalbeno";
            this.TrabajadoresZalbenobarButtonItem.Id = 28;
            this.TrabajadoresZalbenobarButtonItem.ImageOptions.LargeImageIndex = 11;
            this.TrabajadoresZalbenobarButtonItem.Name = "TrabajadoresZalbenobarButtonItem";
            this.TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
            this.TrabajadoresZalbenobarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.TrabajadoresZalbenobarButtonItem_ItemClick);
            // 
            // OptionsribbonPageGroup
            // 
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExpandbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ColapsebarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.FilterbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.SearchbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.ExportExcelbarButtonItem);
            this.OptionsribbonPageGroup.ItemLinks.Add(this.PrintPreviewbarButtonItem);
            this.OptionsribbonPageGroup.Name = "OptionsribbonPageGroup";
            this.OptionsribbonPageGroup.Text = "Opciones Grid";
            // 
            // ExpandbarButtonItem
            // 
            this.ExpandbarButtonItem.Caption = "Expandir";
            this.ExpandbarButtonItem.Id = 19;
            this.ExpandbarButtonItem.ImageOptions.ImageIndex = 7;
            this.ExpandbarButtonItem.Name = "ExpandbarButtonItem";
            this.ExpandbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExpandbarButtonItem_ItemClick);
            // 
            // ColapsebarButtonItem
            // 
            this.ColapsebarButtonItem.Caption = "Colapsar";
            this.ColapsebarButtonItem.Id = 20;
            this.ColapsebarButtonItem.ImageOptions.ImageIndex = 6;
            this.ColapsebarButtonItem.Name = "ColapsebarButtonItem";
            this.ColapsebarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ColapsebarButtonItem_ItemClick);
            // 
            // FilterbarButtonItem
            // 
            this.FilterbarButtonItem.Caption = "Filtrar";
            this.FilterbarButtonItem.Id = 21;
            this.FilterbarButtonItem.ImageOptions.ImageIndex = 5;
            this.FilterbarButtonItem.Name = "FilterbarButtonItem";
            this.FilterbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.FilterbarButtonItem_ItemClick);
            // 
            // SearchbarButtonItem
            // 
            this.SearchbarButtonItem.Caption = "Buscar";
            this.SearchbarButtonItem.Id = 22;
            this.SearchbarButtonItem.ImageOptions.LargeImageIndex = 3;
            this.SearchbarButtonItem.Name = "SearchbarButtonItem";
            this.SearchbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.SearchbarButtonItem_ItemClick);
            // 
            // ExportExcelbarButtonItem
            // 
            this.ExportExcelbarButtonItem.Caption = "Exportar a Excel";
            this.ExportExcelbarButtonItem.Id = 23;
            this.ExportExcelbarButtonItem.ImageOptions.LargeImageIndex = 2;
            this.ExportExcelbarButtonItem.Name = "ExportExcelbarButtonItem";
            this.ExportExcelbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.ExportExcelbarButtonItem_ItemClick);
            // 
            // PrintPreviewbarButtonItem
            // 
            this.PrintPreviewbarButtonItem.Caption = "Vista Previa";
            this.PrintPreviewbarButtonItem.Id = 24;
            this.PrintPreviewbarButtonItem.ImageOptions.LargeImageIndex = 1;
            this.PrintPreviewbarButtonItem.Name = "PrintPreviewbarButtonItem";
            this.PrintPreviewbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.PrintPreviewbarButtonItem_ItemClick);
            // 
            // SeleccionarSINFbarButtonItem
            // 
            this.SeleccionarSINFbarButtonItem.Caption = "Seleccionar";
            this.SeleccionarSINFbarButtonItem.Id = 9;
            this.SeleccionarSINFbarButtonItem.Name = "SeleccionarSINFbarButtonItem";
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
            this.Largeimage.Images.SetKeyName(10, "desacumula.jpg");
            this.Largeimage.Images.SetKeyName(11, "Trabajadores.png");
            // 
            // OrigenlabelControl
            // 
            this.OrigenlabelControl.Location = new System.Drawing.Point(463, 9);
            this.OrigenlabelControl.Name = "OrigenlabelControl";
            this.OrigenlabelControl.Size = new System.Drawing.Size(0, 13);
            this.OrigenlabelControl.TabIndex = 19;
            // 
            // SearchSimpleButton
            // 
            this.SearchSimpleButton.Location = new System.Drawing.Point(318, 5);
            this.SearchSimpleButton.Name = "SearchSimpleButton";
            this.SearchSimpleButton.Size = new System.Drawing.Size(75, 23);
            this.SearchSimpleButton.TabIndex = 14;
            this.SearchSimpleButton.Text = "Buscar";
            this.SearchSimpleButton.Click += new System.EventHandler(this.SearchSimpleButton_Click);
            // 
            // xANC280010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1018, 578);
            this.Name = "xANC280010";
            this.Text = "Comprobantes Cancelados";
            this.Activated += new System.EventHandler(this.xANC110010_Activated);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC110010_FormClosing);
            this.Load += new System.EventHandler(this.xANC110010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            this.ClientPanel.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AnioSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainerControl1)).EndInit();
            this.splitContainerControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid2Control1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ImportGrid1View)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemDateEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AgrupacionRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsCancelledRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemMemoEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IsValidRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PolizaGeneradaRepositoryItemCheckEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.repositoryItemCheckEdit1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RPTRepositoryItemLookUpEdit)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Largeimage)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        /// <summary>
        /// Member order fixes the numeric values, Guardata 0 and AuditaNET 1, which GetNameLayout
        /// puts into layout names. Reordering would change the names under which saved layouts are
        /// looked up, and would change the default of CurrentSatellite.
        /// </summary>
        public enum SatelliteType
        {
            Guardata,
            AuditaNET,
        }
    }
}
