/*
 * Shows a month-and-year list of invoices and payroll receipts for one of three origins
 * ("Clientes", "Proveedores" or "Recibos de Nómina"), set up for whichever satellite (Guardata or
 * AuditaNET) is in CurrentSatellite. The Load handler does the setup in a fixed order: it sets
 * ribbon button visibility, today's date and the user's allowed origins, saves a starting grid
 * layout for any origin that has none, then loads the satellite's settings and wires two
 * background callbacks. The inherited bEnableEvents flag stops Load, the first Activated call and
 * FormClosing from running again while one is in progress. reloadData re-runs Load without losing
 * the chosen period, and ToCurrency turns an amount into a signed value in local currency.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using AuditaNET.Controls;
using AuditaNET.Properties;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;
using DataTable = System.Data.DataTable;


namespace AuditaNET.Forms
{
    public partial class xANC110012 : eBookGeneralRibbonForm
    {
        #region Not Editor

        private List<CLS_gMaestraInfo> m_gMaestraList;
        private List<CLS_gMaestraInfo> m_gMaestraVigeList;
        private List<CLS_gMaestraInfo> m_gMaestraCancList;
        /// <summary>
        /// Filled by LoadSettingsSatellite from the current satellite's AgrupacionesBAL; a null
        /// result is replaced with an empty list, so after a Guardata or AuditaNET load it is never
        /// null.
        /// </summary>
        private List<CLS_AgrupacionesInfo> AgrupacionesList;

        /// <summary>
        /// Built again on every Load over ImportGrid1View, so a reload drops the previous row
        /// selector and creates a new one.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;

        private DataTable dtFacturasImpuestos;
        private DataTable dtNombresImpuestos;

        public bool ExisteConexion = false;
        public bool BaseVacia = false;


        private List<string> columnasNuevas = new List<string>();
        private CLS_ReportInfo ReportInfo;
        private CLS_ReportBAL ReportBAL = new CLS_ReportBAL();

        /// <summary>
        /// Both callbacks are created in Load, and each is attached to its own handler; a reload
        /// through reloadData replaces them with new instances.
        /// </summary>
        private CLS_BackgroundCallBack callback;
        private CLS_BackgroundCallBack callback2;

        private string MesSeleccionado;
        private int AnioSeleccionado;
        /// <summary>
        /// Starts as "Clientes", because Load leaves the grid on the Clientes layout;
        /// verifyGridLayout changes it only for the three known origin names.
        /// </summary>
        public string OrigenSeleccionado = "Clientes".Trim();

        private CTRL_LoadingSplash LoadingSplash;

        /// <summary>
        /// ToCurrency compares these after Trim().ToUpper(), so a Moneda of " mxn" or "Pesos"
        /// counts as local currency and forces an exchange rate of 1.
        /// </summary>
        private string[] MonedasList = new string[] { "MXN", "PESOS" };
        private CLS_GeneralConfig_Info generalConfig;
        private CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();

        #endregion

        #region Controles

        private IContainer components;
        internal RibbonPage RibbonPage1;
        private SplitContainerControl splitContainerControl1;
        internal GridControl ImportGrid2Control1;
        internal GridView ImportGrid1View;
        internal GridColumn IdGridColumn;
        internal GridColumn OrigenGridColumn;
        internal GridColumn SerieGridColumn;
        internal GridColumn FolioGridColumn;
        internal GridColumn FechaTimbradoGridColumn;
        internal GridColumn RFCEmisorGridColumn;
        internal GridColumn RFCReceptorGridColumn;
        internal GridColumn TotalGridColumn;
        internal GridColumn AgrupacionGridColumn;
        internal RepositoryItemLookUpEdit AgrupacionRepositoryItemLookUpEdit;
        internal GridColumn TipoComprobanteGridColumn;
        internal GridColumn RazonSocialEmisorGridColumn;
        internal GridColumn RazonSocialReceptorGridColumn;
        internal GridColumn UUIDGridColumn;
        internal GridColumn SubTotalGridColumn;
        internal GridColumn IvaGridColumn;
        internal GridColumn MonedaGridColumn;
        internal GridColumn IsCancelledGridColumn;
        internal RepositoryItemCheckEdit IsCancelledRepositoryItemCheckEdit;
        internal GridColumn MessageGridColumn;
        internal RepositoryItemMemoEdit RepositoryItemMemoEdit1;
        internal GridColumn IsValidGridColumn;
        internal RepositoryItemCheckEdit IsValidRepositoryItemCheckEdit;
        internal GridColumn TipoNominaGridColumn;
        internal GridColumn PeriodicidadGridColumn;
        internal GridColumn FechaPagoGridColumn;
        internal GridColumn PolizaGeneradaGridColumn;
        internal RepositoryItemCheckEdit PolizaGeneradaRepositoryItemCheckEdit;
        internal RepositoryItemLookUpEdit RPTRepositoryItemLookUpEdit;
        internal ComboBoxEdit MonthComboBoxEdit;
        internal LabelControl LabelControl2;
        internal LabelControl LabelControl1;
        internal SpinEdit AnioSpinEdit;
        private RibbonPage OpcionesribbonPage;
        private RibbonPageGroup VisoresribbonPageGroup;
        private BarButtonItem SeleccionarSINFbarButtonItem;
        private BarButtonItem VerXMLbarButtonItem;
        private ImageCollection Largeimage;
        private CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion1;
        private BarButtonItem VerPrintFormatBarButtonItem;
        private BarButtonItem DownloadXMLbarButtonItem;
        private BarButtonItem AgrupacionBarButtonItem;
        private BarButtonItem CambiarañoBarButtonItem;
        private BarButtonItem CancelarbarButtonItem;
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
        private GridColumn FechaEmisiongridColumn;
        private GridColumn DescuentoGridColumn;
        private GridColumn PorcentajeISHGridColumn;
        internal GridColumn ImporteISHGridColumn;
        private LabelControl OrigenlabelControl;
        private BarButtonItem DownLoadPDFbarButtonItem;
        internal GridColumn VersionGridColumn;
        internal GridColumn FormaDePagoGridColumn;
        internal GridColumn MetodoDePagoGridColumn;
        private BarButtonItem ExportarZalbenobarButtonItem;
        internal SimpleButton SearchSimpleButton;
        private GridColumn AddendagridColumn;
        private RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private GridColumn MontoPagoGridColumn;
        private BarButtonItem TrabajadoresZalbenobarButtonItem;
        private SplashScreenManager splashScreenManager1;
        private GridColumn TipoCambioGridColumn;
        private BarButtonItem ValidarVsSATBarButtonItem;
        private RibbonPageGroup ValidacionesRibbonPageGroup;
        private BarButtonItem DesmarcarPolizaBarButtonItem;
        private BarButtonItem VerGruposBarButtonItem;
        private RibbonPageGroup GruposRibbonPageGroup;
        private BarButtonItem CrearGrupoBarButtonItem;
        private BarButtonItem ReportesBarButtonItem;
        private BarButtonItem SelectSINFBarButtonItem;
        private BarButtonItem VerACBarButtonItem;
        private BarButtonItem DescargarACBarButtonItem;
        private BarButtonItem VerPDFBarButtonItem;
        private GridColumn UUID_ECCOMBUSTIBLEgridColumn;
        private GridColumn TipoOperacion_ECCOMBUSTIBLEgridColumn;
        private GridColumn NumeroDeCuenta_ECCOMBUSTIBLEgridColumn;
        private GridColumn SubTotal_ECCOMBUSTIBLEgridColumn;
        private GridColumn Total_ECCOMBUSTIBLEgridColumn;

        #endregion

        #region Propiedades

        public bool m_IsCancelledVisible { get; set; }
        
        /// <summary>
        /// AddOrigen and UpdateOrigen read this list directly, so it must be assigned before either
        /// of them runs.
        /// </summary>
        public List<OrigenStruct> OrigenesConsultados { get; set; }

        public SatelliteType CurrentSatellite { get; set; }
        public GeneralSettings CurrentSettings { get; set; }

        public int SesionId { get; set; }
        public string stringConexionSINF { get; set; }

        #endregion


        private int DataSetCounter;
        public xANC110012()
        {
            // Only builds the designer controls; the date, permissions, layouts and satellite
            // settings are set in the Load handler.
            InitializeComponent();
        }

        /// <summary>
        ///     CARGA LAS CONFIGURACIONES DEL SATELITE.
        /// </summary>
        private void LoadSettingsSatellite()
        {

            // Guardata shows the cancel, validate, unmark-póliza and PDF buttons, and hides the
            // two AC buttons.
            if (CurrentSatellite == SatelliteType.Guardata)
            {
                CancelarbarButtonItem.Visibility = BarItemVisibility.Always;
                ValidarVsSATBarButtonItem.Visibility = BarItemVisibility.Always;
                DesmarcarPolizaBarButtonItem.Visibility = BarItemVisibility.Always;
                ValidacionesRibbonPageGroup.Visible = true;
                VerACBarButtonItem.Visibility = BarItemVisibility.Never;
                DescargarACBarButtonItem.Visibility = BarItemVisibility.Never;
                VerPDFBarButtonItem.Visibility = BarItemVisibility.Always;

                // Guardata reads its configuration through a new CLS_GeneralConfigBAL, not through
                // the generalConfigBAL field that the AuditaNET branch uses; only this branch sets
                // TipoMigracion.
                var generalConfigInfo = new CLS_GeneralConfigBAL().GetGeneralConfig();
                CurrentSettings = new GeneralSettings
                {
                    SatelliteName = "GUARDATA",
                    IdZalbeno = string.IsNullOrEmpty(generalConfigInfo.IDProyZalbeno)? "0": generalConfigInfo.IDProyZalbeno,
                    OutputNameFormat = generalConfigInfo.ExportNameFormat,
                    ImportZalbeno = generalConfigInfo.ImportarZalbeno,
                    ReportNamegComprobante = "GetComprobantes",
                    ReportNamegRecibos = "GetRecibos",
                    ShowTaxes = generalConfigInfo.MostrarImpuestos,
                    ShowTaxesDetail = generalConfigInfo.MostrarImpuestosDet,
                    ShowTaxesSum = generalConfigInfo.MostrarImpuestosSum,
                    FieldsMaestra = new CLS_gMaestraInfo.FieldNames(),
                    GruposBAL = new CLS_GruposComprobantesBAL(),
                    GruposNombresBAL = new CLS_GruposNombresBAL(),
                    m_gMaestraBAL = new CLS_gMaestraBAL(),
                    AgrupacionesBAL = new CLS_AgrupacionesBAL(),
                    ComprobanteBAL = new CLS_gComprobanteBAL(),
                    ReciboBAL = new CLS_ReciboBAL(),
                    TipoMigracion = generalConfigInfo.TipoMigracion,
                };
                // GetEntityObjects may return null, and the list is replaced with an empty one so
                // that later code can iterate it without a null check.
                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects();
                if (AgrupacionesList == null)
                    AgrupacionesList = new List<CLS_AgrupacionesInfo>();
            }

            // The two satellite checks are separate ifs. For any other satellite value,
            // CurrentSettings and AgrupacionesList keep whatever they held before.
            if (CurrentSatellite == SatelliteType.AuditaNET)
            {
                // The "SAT" suffix is added only once, so repeated loads keep the same title.
                if (!Text.EndsWith(" SAT"))
                    Text = String.Format("{0} {1}", Text, "SAT");

                // AuditaNET keeps only the validate button of this set visible, and hides cancel,
                // unmark-póliza, PDF and both AC buttons.
                CancelarbarButtonItem.Visibility = BarItemVisibility.Never;
                ValidarVsSATBarButtonItem.Visibility = BarItemVisibility.Always;
                DesmarcarPolizaBarButtonItem.Visibility = BarItemVisibility.Never;
                ValidacionesRibbonPageGroup.Visible = true;
                VerACBarButtonItem.Visibility = BarItemVisibility.Never;
                DescargarACBarButtonItem.Visibility = BarItemVisibility.Never;
                VerPDFBarButtonItem.Visibility = BarItemVisibility.Never;

                var generalConfigInfo = generalConfigBAL.GetGeneralConfigInfo();
                // The report names carry a "SAT" suffix, and every BAL is the SAT variant, so
                // grouping, master and receipt data all come from the SAT-side classes.
                CurrentSettings = new GeneralSettings
                {
                    SatelliteName = "AUDITANET",
                    IdZalbeno = string.IsNullOrEmpty(generalConfigInfo.IDProyZalbeno) ? "0" : generalConfigInfo.IDProyZalbeno,
                    OutputNameFormat = generalConfigInfo.FormatOutputName,
                    ImportZalbeno = generalConfigInfo.ImportarZalbeno,
                    ReportNamegComprobante = "GetComprobantesSAT",
                    ReportNamegRecibos = "GetRecibosSAT",
                    ShowTaxes = generalConfigInfo.MostrarImpuestos,
                    ShowTaxesDetail = generalConfigInfo.MostrarImpuestosDet,
                    ShowTaxesSum = generalConfigInfo.MostrarImpuestosSum,
                    FieldsMaestra = new CLS_gMaestraSATFieldNames(),
                    GruposBAL = new CLS_GruposComprobantesSAT_BAL(),
                    GruposNombresBAL = new CLS_GruposNombresSAT_BAL(),
                    m_gMaestraBAL = new CLS_gMaestraSAT_BAL(),
                    AgrupacionesBAL = new CLS_AgrupacionesSAT_BAL(),
                    ComprobanteBAL = new CLS_gComproanteSAT_BAL(),
                    ReciboBAL = new CLS_ReciboSAT_BAL(),
                };
                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects();
                if (AgrupacionesList == null)
                    AgrupacionesList = new List<CLS_AgrupacionesInfo>();
            }
        }

        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            // SelectedIndex is zero-based, so March (Month 3) selects index 2; this relies on the
            // combo items being listed in calendar order.
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        /// <summary>
        /// The month and year are read before Load runs, because Load calls loadActualDate and
        /// resets both to today. They are then written back and Search is clicked, so the list
        /// reloads for the same period. bEnableEvents is set true first so Load's guard lets it
        /// run; Load's finally sets it true again, and the last line leaves it false.
        /// </summary>
        private void reloadData()
        {
            bEnableEvents = true;
            var lvMonth = MonthComboBoxEdit.SelectedItem.ToString();
            var lvYear = Convert.ToInt32(AnioSpinEdit.EditValue);
            xANC110012_Load(this, new EventArgs());
            AnioSpinEdit.EditValue = lvYear;
            MonthComboBoxEdit.SelectedItem = lvMonth;
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Clientes shows the receptor RFC and name columns and hides the emisor ones; Proveedores
        /// does the opposite. Recibos de Nómina keeps whatever column visibility its saved layout
        /// holds. An unknown origin leaves OrigenSeleccionado unchanged and only best-fits the
        /// columns, and any exception leaves the grid as it was.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
            try
            {
                CLS_xtraGridControl Layouts = new CLS_xtraGridControl();
                if (String.Equals(origen, "Recibos de Nómina".Trim()))
                {
            
                    OrigenSeleccionado = "Recibos de Nómina".Trim();
                    Layouts.RestoreDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                }
                else if (String.Equals(origen, "Clientes".Trim()))
                {

                    OrigenSeleccionado = "Clientes".Trim();
                    Layouts.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                    RFCEmisorGridColumn.Visible = false;
                    RazonSocialEmisorGridColumn.Visible = false;
                    RFCReceptorGridColumn.Visible = true;
                    RazonSocialReceptorGridColumn.Visible = true;
                }
                else if (String.Equals(origen, "Proveedores".Trim()))
                {
                    OrigenSeleccionado = "Proveedores".Trim();
                    Layouts.RestoreDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);
                    RFCEmisorGridColumn.Visible = true;
                    RazonSocialEmisorGridColumn.Visible = true;
                    RFCReceptorGridColumn.Visible = false;
                    RazonSocialReceptorGridColumn.Visible = false;
                }
                ImportGrid1View.BestFitColumns();
            }
            catch
            {
            }
        }

        /// <summary>
        ///     CARGA LOS PERMISOS SOBRE LOS ORIGNES A LOS CUALES EL USUSARIO TIENE ACCESO.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                // The label text becomes a comma-separated list of quoted origin names; for
                // example, Clientes and Recibos allowed give "'Clientes','Recibos de Nómina'". No
                // permission at all leaves it empty.
                OrigenlabelControl.Text = string.Empty;
                var permissions = new CLS_PermissionBAL();
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    // For AuditaNET, permission indexes 0 to 2 map to the three origins, in order.
                    CLS_PERMISOS origenes = permissions.GetUserPermissionsOverAuditaNet();
                    if (origenes != null)
                    {

                        if (origenes[0]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? @",'Clientes'" : "'Clientes'";
                        if (origenes[1]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? @",'Proveedores'" : "'Proveedores'";
                        if (origenes[2]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? @",'Recibos de Nómina'" : "'Recibos de Nómina'";                  
                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    // For Guardata, indexes 0 and 1 enable the cancel and validate buttons, and
                    // indexes 2 to 4 map to the three origins.
                    CLS_PERMISOS origenes = permissions.GetUserPermissionsOverGuardata();
                    if (origenes != null)
                    {
                        CancelarbarButtonItem.Enabled = origenes[0];
                        ValidarVsSATBarButtonItem.Enabled = origenes[1];
                        if (origenes[2]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? @",'Clientes'" : "'Clientes'";
                        if (origenes[3]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? @",'Proveedores'" : "'Proveedores'";
                        if (origenes[4]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? @",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(String.Format("LoadUserPermissions: {0}", e.Message));
            }
        }


        /// <summary>
        /// Removes one quoted name from the list format built in LoadUserPermissions. The checks
        /// run from the most specific pattern to the least: the name followed by a comma, then the
        /// name preceded by a comma, then the bare quoted name. Example: removing Proveedores from
        /// "'Clientes','Proveedores'" fails the first check and matches ",'Proveedores'", which
        /// leaves "'Clientes'". Removing Clientes matches "'Clientes',", which leaves
        /// "'Proveedores'". If the name is absent, the input is returned unchanged.
        /// </summary>
        private string RemoveOrigen(string origenes, string origen)
        {
            if (origenes.Contains(String.Format("'{0}',", origen)))
            {
                return origenes.Replace(String.Format("'{0}',", origen), string.Empty);
            }
            if (origenes.Contains(String.Format(",'{0}'", origen)))
            {
                return origenes.Replace(String.Format(",'{0}'", origen), string.Empty);
            }
            if (origenes.Contains(String.Format("'{0}'", origen)))
            {
                return origenes.Replace(String.Format("'{0}'", origen), string.Empty);
            }
            return origenes;
        }

        private void AddOrigen(string origen)
        {
            // Duplicate names are ignored, and each new entry starts with Consultado false.
            if (!OrigenesConsultados.Exists(x => x.Nombre == origen))
            {
                OrigenesConsultados.Add(new OrigenStruct
                {
                    Nombre = origen,
                    Consultado = false
                });
            }
        }
        private void UpdateOrigen(string origen)
        {
            // The found entry is changed, then every entry with that name is removed and the
            // changed one is appended. The list ends with a single entry for the origin, marked as
            // consulted and placed last.
            var obj = OrigenesConsultados.Find(x => x.Nombre == origen);
            obj.Nombre = origen;
            obj.Consultado = true;
            OrigenesConsultados.RemoveAll(x => x.Nombre == origen);
            OrigenesConsultados.Add(obj);
        }

        private string GetNameLayout(string Origen)
        {
            // The layout key joins the form's Name with "<satellite number>_<origin>", so each
            // satellite keeps its own layout for each origin.
            return CLS_xtraGridControl.GetLayoutName(Name, string.Format("{0}_{1}", (int)CurrentSatellite, Origen));
        }
        private string GetPathFileLayout(string Origen)
        {
            // Load checks whether this file exists, under the working directory's Temp folder, to
            // decide whether an origin still needs a starting layout.
            return Path.Combine(Directory.GetCurrentDirectory(), "Temp", string.Format("v{0}.xml", GetNameLayout(Origen)));
        }


        /// <summary>
        /// Works in two steps. First it normalises the exchange rate on the passed object itself: a
        /// rate of 0, 1, 10, 100 or 1000, or a local currency, is stored as 1. Then it applies the
        /// rate and a sign chosen by origin and voucher type.
        /// </summary>
        private double ToCurrency(double _value, CLS_gMaestraInfo _gInfo)
        {

            _gInfo.TipoDeCambio = _gInfo.TipoDeCambio == 0
                         || _gInfo.TipoDeCambio == 1
                         || _gInfo.TipoDeCambio == 10
                         || _gInfo.TipoDeCambio == 100
                         || _gInfo.TipoDeCambio == 1000
                         || (_gInfo.Moneda != null && MonedasList.Contains(_gInfo.Moneda.Trim().ToUpper()))
                             ? 1
                             : _gInfo.TipoDeCambio;

            // These comparisons are case-sensitive, so only the exact lowercase "ingreso" or
            // "egreso" takes the positive branch. Example: USD at rate 18, a Clientes ingreso for
            // 100, gives 1800.
            if ((String.Equals(_gInfo.Origen.Trim(), "Clientes".Trim()) && String.Equals(_gInfo.TipoComprobante, "ingreso")) ||
                (String.Equals(_gInfo.Origen.Trim(), "Proveedores".Trim()) && String.Equals(_gInfo.TipoComprobante, "egreso")))
            {
                _value *= _gInfo.TipoDeCambio;
            }
            else if ((String.Compare(_gInfo.Origen.Trim(), "Recibos de Nómina"
                .Trim(), true) == 0) &&
                     (String.Compare(_gInfo.TipoComprobante, "egreso", true) == 0))
            {
                _value = _value * _gInfo.TipoDeCambio * -1;
            }
            else
            {
                // Every other case comes out negative for a positive rate. Example: a Proveedores
                // ingreso at rate 20, for either 100 or -100, gives -2000.
                _value = _value < 0 ? _value * _gInfo.TipoDeCambio : _value * _gInfo.TipoDeCambio * -1;
            }
            return _value;
        }

        /// <summary>
        /// Runs its body only on the first activation, because bStart is cleared at once. With
        /// events enabled, it turns bEnableEvents off and back on around an empty block; later
        /// activations do nothing.
        /// </summary>
        private void xANC110010_Activated(object sender, EventArgs e)
        {
            if (bStart)
            {
                bStart = false;
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    try
                    {
                    }
                    finally
                    {
                        bStart = false;
                        bEnableEvents = true;
                    }
                }
            }
        }

        private void xANC110012_Load(object sender, EventArgs e)
        {
            // The bEnableEvents guard keeps Load from running again while it is already running;
            // the finally block always turns events back on and clears the status message.
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;

                    // The SINF selection button is shown only when a session id greater than zero
                    // was given; otherwise it keeps its designer visibility.
                    if (SesionId > 0)
                    {
                        SelectSINFBarButtonItem.Visibility = BarItemVisibility.Always;
                    }

                    SetProgramMessage("Cargando información");
                    // The row selector and date are set before permissions and layouts are loaded,
                    // so a layout restore applies to the view that already has its check column.
                    TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);
                    FormNameBarStaticItem.Caption = Name;
                    loadActualDate();

                    LoadUserPermissions();
                    try
                    {
                        var Layouts = new CLS_xtraGridControl();
                        // Clientes and Proveedores are seeded from the view's current designer
                        // layout. This happens before the Recibos step, which loads the embedded
                        // Recibo layout into the view, so those two are not saved with the payroll
                        // layout.
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Clientes"))))
                        {
                            Layouts.SaveDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                        }
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Proveedores"))))
                        {
                            Layouts.SaveDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);
                        }
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Recibos de Nómina"))))
                        {
                            // The payroll layout comes from the Recibo resource string. It is
                            // written into the view first and then saved under the Recibos de
                            // Nómina key.
                            var memoryStream = new MemoryStream(Encoding.UTF8.GetBytes(Resources.Recibo));
                            memoryStream.Seek(0L, SeekOrigin.Begin);
                            ImportGrid1View.RestoreLayoutFromStream(memoryStream);
                            Layouts.SaveDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                        }


                        // Restoring Clientes last undoes any Recibo layout the view may hold and
                        // matches the grid to OrigenSeleccionado's starting value. Layout errors
                        // are swallowed, so a failure leaves the view's current layout in place.
                        Layouts.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                        ImportGrid1View.BestFitColumns();
                    }
                    catch
                    {
                    }

                    // Settings load after permissions and layouts, and CurrentSatellite must
                    // already be set, or neither satellite branch runs and CurrentSettings stays
                    // unset.
                    LoadSettingsSatellite();

                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);

                    callback2 = new CLS_BackgroundCallBack();
                    callback2.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack2);

                    LoadingSplash = new CTRL_LoadingSplash(this);
                }
                catch (Exception ex)
                {
                    // Any other setup error is shown with its stack trace, and Load then continues
                    // to its finally block.
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información",
                        MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        private void xANC110012_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Uses the same re-entry guard as Load. It only switches the cursor while the form
            // closes and never sets e.Cancel, so closing always goes ahead.
            if (!bEnableEvents) return;
            bEnableEvents = false;

            try
            {

                Cursor = Cursors.WaitCursor;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK
                    , MessageBoxIcon.Asterisk);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
                SetProgramMessage("");
            }
        }
    }
}
