/*
 * Sets up a ribbon form that lists voucher records in a grid and adapts its buttons, search
 * controls and column layout to the satellite it runs under. LoadSettingsSatellite builds a
 * GeneralSettings bundle of report names and business-layer objects for Guardata or AuditaNET,
 * sets BookId and loads the grouping list. LoadUserPermissions then writes the origins the user
 * may query into OrigenlabelControl as a quoted, comma-separated list, which RemoveOrigen can
 * trim. Grid layouts are restored per origin under names built from the satellite number and
 * origin, and ToCurrency turns amounts into signed pesos.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Behaviors;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;

namespace AuditaNET.Forms
{
    public partial class xANC110312 : eBookGeneralRibbonForm
    {

        // Lista que contendra todos los datos de las facturas.
        List<CLS_gMaestraInfo> m_gMaestraList = new List<CLS_gMaestraInfo>();
        List<CLS_gMaestraInfo> m_gMaestraVigeList = new List<CLS_gMaestraInfo>();
        List<CLS_gMaestraInfo> m_gMaestraCancList = new List<CLS_gMaestraInfo>();
        /// <summary>
        /// Filled by LoadSettingsSatellite from the active grouping business layer and replaced by
        /// an empty list when that returns null, so code reading it after settings load can
        /// enumerate it without a null check.
        /// </summary>
        List<CLS_AgrupacionesInfo> AgrupacionesList = new List<CLS_AgrupacionesInfo>();
        public bool m_IsCancelledVisible { get; set; }
        /// <summary>
        /// Not assigned in this class; AddOrigen and UpdateOrigen both expect it to hold a list
        /// before they are called.
        /// </summary>
        public List<OrigenStruct> OrigenesConsultados { get; set; }
        /// <summary>
        /// Chooses which branch of LoadSettingsSatellite and LoadUserPermissions runs; a value that
        /// is neither Guardata nor AuditaNET leaves settings and permissions untouched.
        /// </summary>
        public xANC110012.SatelliteType CurrentSatellite { get; set; }
        public xANC110012.GeneralSettings CurrentSettings { get; set; }
        public int SesionId { get; set; }
        public string stringConexionSINF { get; set; }
        private CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
        List<CLS_gMaestraInfo> m_gMaestraListFinal = new List<CLS_gMaestraInfo>();
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;
        DataTable dtFacturasImpuestos;
        DataTable dtNombresImpuestos;
        List<string> columnasNuevas = new List<string>();
        /// <summary>
        /// Starts as "Clientes" and is changed only by verifyGridLayout when it restores a layout
        /// for a recognised origin.
        /// </summary>
        public string OrigenSeleccionado = "Clientes".Trim();
        /// <summary>
        /// Currency names that ToCurrency treats as pesos, forcing an exchange rate of 1; they are
        /// compared against the trimmed, upper-cased Moneda value.
        /// </summary>
        string[] MonedasList = new string[] { "MXN", "PESOS" };
        public bool ExisteConexion = false;
        public bool BaseVacia = false;


        CLS_ReportInfo ReportInfo;
        DateTime LastDateInit;
        DateTime LastDateEnd;
        CLS_BackgroundCallBack callback;
        CLS_BackgroundCallBack callback2;
        string fechainicial;
        string fechafinal;
        int BookId;
        string[] stringSeparators = new string[] { "\r\n" };
        string valores = "";
        string[] ListaValores;
        string[] _RFCs2;
        int sum = 0;
        CTRL_LoadingSplash LoadingSplash = null;
        int DataSetCounter;

        internal RibbonPage RibbonPage1;
        private SplitContainerControl splitContainerControl1;
        internal GridControl ImportGrid2Control1;
        internal GridView ImportGrid1View;
        internal RepositoryItemLookUpEdit AgrupacionRepositoryItemLookUpEdit;
        internal RepositoryItemCheckEdit IsCancelledRepositoryItemCheckEdit;
        internal RepositoryItemMemoEdit RepositoryItemMemoEdit1;
        internal RepositoryItemCheckEdit IsValidRepositoryItemCheckEdit;
        internal RepositoryItemCheckEdit PolizaGeneradaRepositoryItemCheckEdit;
        internal RepositoryItemLookUpEdit RPTRepositoryItemLookUpEdit;
        private RibbonPage OpcionesribbonPage;
        private RibbonPageGroup VisoresribbonPageGroup;
        private BarButtonItem SeleccionarSINFbarButtonItem;
        private BarButtonItem VerXMLbarButtonItem;
        private ImageCollection Largeimage;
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
        private LabelControl OrigenlabelControl;
        private BarButtonItem DownLoadPDFbarButtonItem;
        private BarButtonItem ExportarZalbenobarButtonItem;
        internal SimpleButton SearchSimpleButton;
        private RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private BarButtonItem TrabajadoresZalbenobarButtonItem;
        private SplashScreenManager splashScreenManager1;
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
        internal LabelControl LabelControl2;
        internal LabelControl LabelControl1;
        private DateEdit AnioSpinEdit;
        private DateEdit MonthComboBoxEdit;
        private PanelControl panelControl1;
        private TextBox textBoxListaEFC;
        private SimpleButton btnLimpiar;
        private LabelControl labelControl3;
        internal LabelControl labelControl4;
        private CheckBox UsarRangoFechascheckBox;
        private ComboBoxEdit BusquedaPorcomboBoxEdit;
        private BarButtonItem BuscarbarButtonItem;
        private BehaviorManager behaviorManager1;
        private GridColumn IDgridColumn;
        private GridColumn ORIGENgridColumn;
        private GridColumn SERIEgridColumn;
        private GridColumn FOLIOgridColumn;
        private GridColumn FECHAPAGOgridColumn;
        private GridColumn FECHAEMISIONgridColumn;
        private GridColumn FECHATIMBRADOgridColumn;
        private GridColumn RFCEMISORgridColumn;
        private GridColumn RFCRECEPTORgridColumn;
        private GridColumn DESCUENTOgridColumn;
        private GridColumn TOTALgridColumn;
        private GridColumn AGRUPACIONIDgridColumn;
        private GridColumn TIPOCOMPROBANTEgridColumn;
        private GridColumn RAZONSOCIALEMISORgridColumn;
        private GridColumn RAZONSOCIALRECEPTORgridColumn;
        private GridColumn UUIDgridColumn;
        private GridColumn MONTOPAGOgridColumn;
        private GridColumn SUBTOTALgridColumn;
        private GridColumn IVAgridColumn;
        private GridColumn MONEDAgridColumn;
        private GridColumn CANCELADOgridColumn;
        private GridColumn INFORMACIONgridColumn;
        private GridColumn ISVALIDgridColumn;
        private GridColumn VERSIONgridColumn;
        private GridColumn FORMADEPAGOgridColumn;
        private GridColumn METODODEPAGOgridColumn;
        private GridColumn ANIOgridColumn;
        private GridColumn CANCELADOCONTABILIZADOgridColumn;
        private GridColumn CLAVENOMINAgridColumn;
        private GridColumn IDPDFgridColumn;
        private GridColumn MESgridColumn;
        private GridColumn PERIODICIDADPAGOgridColumn;
        private GridColumn POLIZAGENERADAgridColumn;
        private GridColumn TIPONOMINAgridColumn;
        private GridColumn ACUSECANCELADOgridColumn;
        private GridColumn ISHPORCENTAJEgridColumn;
        private GridColumn ISHIMPORTEgridColumn;
        private GridColumn FECHAGENERACIONPOLIZAgridColumn;
        private GridColumn TIPOCAMBIOgridColumn;

        /// <summary>
        /// Only creates the controls; satellite settings, permissions and default dates are applied
        /// by the separate methods below.
        /// </summary>
        public xANC110312()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Builds CurrentSettings for the active satellite, so it must run before any code that
        /// reads CurrentSettings or BookId. Each branch picks its own report names, field-name set
        /// and business-layer objects, and defaults IdZalbeno to "0" when the configured project id
        /// is null or empty.
        /// </summary>
        private void LoadSettingsSatellite()
        {
            if (CurrentSatellite == xANC110012.SatelliteType.Guardata)
            {
                // Both AC buttons start hidden and are shown again further down only when a
                // specific assembly appears among the installed ones.
                VerACBarButtonItem.Visibility = BarItemVisibility.Never;
                DescargarACBarButtonItem.Visibility = BarItemVisibility.Never;

                CLS_GeneralConfigInfo GeneralConfigInfo = new CLS_GeneralConfigBAL().GetGeneralConfig();

                xANC110012.GeneralSettings GeneralSettings = new xANC110012.GeneralSettings();
                GeneralSettings.SatelliteName = "GUARDATA";
                GeneralSettings.IdZalbeno = String.IsNullOrEmpty(GeneralConfigInfo.IDProyZalbeno) ? "0" : GeneralConfigInfo.IDProyZalbeno;
                GeneralSettings.OutputNameFormat = GeneralConfigInfo.ExportNameFormat;
                GeneralSettings.ImportZalbeno = GeneralConfigInfo.ImportarZalbeno;
                GeneralSettings.ReportNamegComprobante = "GetComprobantes";
                GeneralSettings.ReportNamegRecibos = "GetRecibos";
                GeneralSettings.ShowTaxes = GeneralConfigInfo.MostrarImpuestos;
                GeneralSettings.ShowTaxesDetail = GeneralConfigInfo.MostrarImpuestosDet;
                GeneralSettings.ShowTaxesSum = GeneralConfigInfo.MostrarImpuestosSum;
                GeneralSettings.FieldsMaestra = new CLS_gMaestraInfo.FieldNames();
                GeneralSettings.GruposBAL = new CLS_GruposComprobantesBAL();
                GeneralSettings.GruposNombresBAL = new CLS_GruposNombresBAL();
                GeneralSettings.m_gMaestraBAL = new CLS_gMaestraBAL();
                GeneralSettings.AgrupacionesBAL = new CLS_AgrupacionesBAL();
                GeneralSettings.ComprobanteBAL = new CLS_gComprobanteBAL();
                GeneralSettings.ReciboBAL = new CLS_ReciboBAL();
                GeneralSettings.TipoMigracion = GeneralConfigInfo.TipoMigracion;
                CurrentSettings = GeneralSettings;
                BookId = 98;

                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects();

                if (AgrupacionesList == null)
                {
                    AgrupacionesList = new List<CLS_AgrupacionesInfo>();
                }

                //Revisar que el satélite esté registrado
                List<String> InstalledAssemblies = CLS_AppExtAssemblyBookConfig.GetInstalledAssemblies(GLOBAL.CONFIG);

                // Every installed assembly name is checked, so a matching entry anywhere in the
                // list makes the two AC buttons visible.
                foreach (String Assembly in InstalledAssemblies)
                {
                    if (Assembly == "Facturak")
                    {
                        VerACBarButtonItem.Visibility = BarItemVisibility.Always;
                        DescargarACBarButtonItem.Visibility = BarItemVisibility.Always;
                    }
                }
            }
            // The AuditaNET branch adds " SAT" to the window title and hides cancel, unmark-poliza
            // and both AC buttons; unlike Guardata it does no assembly check, so the AC buttons
            // stay hidden.
            if (CurrentSatellite == xANC110012.SatelliteType.AuditaNET)
            {
                this.Text = string.Format("{0} {1}", this.Text, "SAT");
                CancelarbarButtonItem.Visibility = BarItemVisibility.Never;
                DesmarcarPolizaBarButtonItem.Visibility = BarItemVisibility.Never;
                VerACBarButtonItem.Visibility = BarItemVisibility.Never;
                DescargarACBarButtonItem.Visibility = BarItemVisibility.Never;

                CLS_GeneralConfig_Info GeneralConfigInfo = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();

                xANC110012.GeneralSettings GeneralSettings = new xANC110012.GeneralSettings();
                GeneralSettings.SatelliteName = "AUDITANET";
                GeneralSettings.IdZalbeno = String.IsNullOrEmpty(GeneralConfigInfo.IDProyZalbeno) ? "0" : GeneralConfigInfo.IDProyZalbeno;
                GeneralSettings.OutputNameFormat = GeneralConfigInfo.FormatOutputName;
                GeneralSettings.ImportZalbeno = GeneralConfigInfo.ImportarZalbeno;
                GeneralSettings.ReportNamegComprobante = "GetComprobantesSAT";
                GeneralSettings.ReportNamegRecibos = "GetRecibosSAT";
                GeneralSettings.ShowTaxes = GeneralConfigInfo.MostrarImpuestos;
                GeneralSettings.ShowTaxesDetail = GeneralConfigInfo.MostrarImpuestosDet;
                GeneralSettings.ShowTaxesSum = GeneralConfigInfo.MostrarImpuestosSum;
                GeneralSettings.FieldsMaestra = new CLS_gMaestraSATFieldNames();
                GeneralSettings.GruposBAL = new CLS_GruposComprobantesSAT_BAL();
                GeneralSettings.GruposNombresBAL = new CLS_GruposNombresSAT_BAL();
                GeneralSettings.m_gMaestraBAL = new CLS_gMaestraSAT_BAL();
                GeneralSettings.AgrupacionesBAL = new CLS_AgrupacionesSAT_BAL();
                GeneralSettings.ComprobanteBAL = new CLS_gComproanteSAT_BAL();
                GeneralSettings.ReciboBAL = new CLS_ReciboSAT_BAL();
                GeneralSettings.TipoMigracion = GeneralConfigInfo.TipoMigracion;
                CurrentSettings = GeneralSettings;
                BookId = 99;

                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects();

                if (AgrupacionesList == null)
                {
                    AgrupacionesList = new List<CLS_AgrupacionesInfo>();
                }
            }
        }

        private void loadActualDate()
        {
            // The year editor gets the first day of the current month, while the month editor gets
            // the full current date and time.
            AnioSpinEdit.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
            MonthComboBoxEdit.DateTime = DateTime.Now;
            bEnableEvents = true;
            bEnableEvents = false;
        }

        /// <summary>
        /// Runs the form's load handler again and then clicks the search button, with bEnableEvents
        /// set to true during both calls and reset to false afterwards.
        /// </summary>
        private void reloadData()
        {
            bEnableEvents = true;
            xANC110312_Load(this, new System.EventArgs());
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// For the three known origins it records the origin in OrigenSeleccionado and restores
        /// that origin's saved layout. Any other text leaves OrigenSeleccionado unchanged and only
        /// best-fits the columns. If the restore throws, the catch ends the method quietly and
        /// BestFitColumns is skipped.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
            try
            {
                CLS_xtraGridControl CLS_xtraGDTemp = new CLS_xtraGridControl();
                if (string.Equals(origen, "Recibos de Nómina".Trim()))
                {
                    OrigenSeleccionado = "Recibos de Nómina".Trim();
                    CLS_xtraGDTemp.RestoreDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                }
                else if (String.Equals(origen, "Clientes".Trim()))
                {
                    OrigenSeleccionado = "Clientes".Trim();
                    CLS_xtraGDTemp.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                }
                else if (String.Equals(origen, "Proveedores".Trim()))
                {
                    OrigenSeleccionado = "Proveedores".Trim();
                    CLS_xtraGDTemp.RestoreDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);
                }
                ImportGrid1View.BestFitColumns();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Appends to the label's current text rather than replacing it, and adds a comma only when
        /// the label is already non-empty. For example, granting Clientes and Recibos gives
        /// "'Clientes','Recibos de Nómina'". Any exception is reported in a message box and stops
        /// the rest of the method.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL Permission = new CLS_PermissionBAL();
                if (CurrentSatellite == xANC110012.SatelliteType.AuditaNET)
                {
                    // For AuditaNET, indexes 0 to 2 of the permission set map to Clientes,
                    // Proveedores and Recibos de Nómina.
                    CLS_PERMISOS array = Permission.GetUserPermissionsOverAuditaNet();

                    if (array != null)
                    {
                        if (array[0]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Clientes'" : "'Clientes'";
                        if (array[1]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Proveedores'" : "'Proveedores'";
                        if (array[2]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }

                }

                if (CurrentSatellite == xANC110012.SatelliteType.Guardata)
                {
                    CLS_PERMISOS array = Permission.GetUserPermissionsOverGuardata();

                    if (array != null)
                    {
                        // For Guardata, index 1 enables the SAT validation button and indexes 2 to
                        // 4 map to the three origins, so the indexes are offset from the AuditaNET
                        // layout.
                        ValidarVsSATBarButtonItem.Enabled = array[1];
                        if (array[2]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Clientes'" : "'Clientes'";
                        if (array[3]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Proveedores'" : "'Proveedores'";
                        if (array[4]) OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception Ex)
            {
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", Ex.Message));
            }
        }

        /// <summary>
        /// Tries three patterns in order so the separating comma goes away with the removed origin.
        /// Removing Clientes from "'Clientes','Proveedores'" matches "'Clientes'," and leaves
        /// "'Proveedores'". Removing Proveedores from the same text fails the first pattern,
        /// matches ",'Proveedores'" and leaves "'Clientes'". A lone "'Clientes'" becomes an empty
        /// string. Replace removes every occurrence of the matched pattern, and text with no match
        /// comes back as it was.
        /// </summary>
        private string RemoveOrigen(string origenes, string origen)
        {
            if (origenes.Contains(string.Format("'{0}',", origen)))
            {
                return origenes.Replace(string.Format("'{0}',", origen), string.Empty);
            }
            else if (origenes.Contains(string.Format(",'{0}'", origen)))
            {
                return origenes.Replace(string.Format(",'{0}'", origen), string.Empty);
            }
            else if (origenes.Contains(string.Format("'{0}'", origen)))
            {
                return origenes.Replace(string.Format("'{0}'", origen), string.Empty);
            }

            return origenes;
        }

        /// <summary>
        /// Adds an origin, marked as not yet consulted, only if no entry with that exact name
        /// exists, so repeated calls do not create duplicates.
        /// </summary>
        private void AddOrigen(string origen)
        {
            if (!OrigenesConsultados.Exists(x => x.Nombre == origen))
            {
                OrigenesConsultados.Add(new OrigenStruct()
                {
                    Nombre = origen,
                    Consultado = false
                });
            }
        }

        /// <summary>
        /// Changes the entry it found, removes every entry with that name and then appends the
        /// changed one. The list ends with a single entry for the origin, marked as consulted and
        /// placed last.
        /// </summary>
        private void UpdateOrigen(string origen)
        {
            var origenoConsultado = OrigenesConsultados.Find(x => x.Nombre == origen);
            origenoConsultado.Nombre = origen;
            origenoConsultado.Consultado = true;
            OrigenesConsultados.RemoveAll(x => x.Nombre == origen);
            OrigenesConsultados.Add(origenoConsultado);
        }

        /// <summary>
        /// The key passed to GetLayoutName joins the satellite's numeric enum value and the origin
        /// with an underscore, so each satellite and origin pair keeps its own layout under this
        /// form's Name.
        /// </summary>
        private string GetNameLayout(string Origen)
        {
            string _NameLayout = string.Empty; ;
            _NameLayout = CLS_xtraGridControl.GetLayoutName(Name, string.Format("{0}_{1}", (int)CurrentSatellite, Origen));

            return _NameLayout;
        }

        private string GetPathFileLayout(string Origen)
        {
            string _PathFileLayout = string.Empty;
            // Puts the file in a Temp folder under the application's startup path, named "v" plus
            // the layout name plus ".xml".
            _PathFileLayout = Path.Combine(Application.StartupPath, "Temp", string.Format("v{0}.xml", GetNameLayout(Origen)));

            return _PathFileLayout;
        }


        /// <summary>
        /// Returns the value unchanged when the record is already marked as converted to MXN.
        /// Otherwise it normalises the record's exchange rate and applies a sign that depends on
        /// origin and voucher type. The rate is written back into the record, so this call also
        /// changes _gInfo.
        /// </summary>
        private double ToCurrency(double _value, CLS_gMaestraInfo _gInfo)
        {
            if (_gInfo.SeConvirtioMXN)
            {
                return _value;
            }

            // Rates of 0, 1, 10, 100 or 1000, and any record whose trimmed, upper-cased currency
            // is in MonedasList, are stored as 1. A null Moneda skips only the currency test. For
            // example, Moneda " pesos " with rate 18.5 becomes rate 1.
            _gInfo.TipoDeCambio = (_gInfo.TipoDeCambio == 0
                                    || _gInfo.TipoDeCambio == 1
                                    || _gInfo.TipoDeCambio == 10
                                    || _gInfo.TipoDeCambio == 100
                                    || _gInfo.TipoDeCambio == 1000
                                    || (_gInfo.Moneda != null
                                    && MonedasList.Contains(_gInfo.Moneda.Trim().ToUpper()))) ? 1 : _gInfo.TipoDeCambio;

            //se convierte el monto a Pesos
            if ((string.Equals(_gInfo.Origen.Trim(), "Clientes".Trim()) && string.Equals(_gInfo.TipoComprobante, "ingreso"))
                || (string.Equals(_gInfo.Origen.Trim(), "Proveedores".Trim()) && string.Equals(_gInfo.TipoComprobante, "egreso")))
            {
                _value = _value * _gInfo.TipoDeCambio;
            }
            else if (String.Compare(_gInfo.Origen.Trim(), "Recibos de Nómina".Trim(), true) == 0 && String.Compare(_gInfo.TipoComprobante, "egreso", true) == 0)
            {
                // The nómina check ignores case for both origin and type, and negates the result,
                // so an egreso receipt of 100 at rate 1 gives -100.
                _value = _value * _gInfo.TipoDeCambio * -1;
            }
            else
            {
                // Every other combination comes out negative whenever the rate is positive: a
                // negative amount is just scaled, and a positive one is scaled and negated. For
                // example, Proveedores/ingreso 100 at rate 20 gives -2000, and -50 at rate 20
                // gives -1000.
                _value = _value < 0
                            ? _value * _gInfo.TipoDeCambio
                            : ((_value * _gInfo.TipoDeCambio) * -1);
            }
            return _value;
        }

        /// <summary>
        /// Switches on the upper-cased text of the search-mode combo, so matching ignores case.
        /// Text that matches none of the three modes leaves every control as it was.
        /// </summary>
        private void habilitacontoles()
        {
            string bqEnabled = BusquedaPorcomboBoxEdit.Text.ToUpper();

            switch (bqEnabled)
            {
                case "RFC":
                    panelControl1.Enabled = true;
                    UsarRangoFechascheckBox.Visible = true;
                    // In RFC mode the four date controls follow the range checkbox, which is the
                    // only place that checkbox has an effect.
                    if (UsarRangoFechascheckBox.Checked == true)
                    {
                        AnioSpinEdit.Visible = true;
                        LabelControl1.Visible = true;
                        MonthComboBoxEdit.Visible = true;
                        LabelControl2.Visible = true;
                    }
                    else
                    {
                        AnioSpinEdit.Visible = false;
                        LabelControl1.Visible = false;
                        MonthComboBoxEdit.Visible = false;
                        LabelControl2.Visible = false;
                    }

                    labelControl3.Text = "Buscar: RFC";
                    splitContainerControl1.Collapsed = false;
                    break;
                // UUID mode hides the range checkbox and all date controls, keeps the list panel
                // enabled and shows the split panel, so the search relies only on the entered
                // identifiers.
                case "UUID":
                    UsarRangoFechascheckBox.Visible = false;
                    AnioSpinEdit.Visible = false;
                    LabelControl1.Visible = false;
                    MonthComboBoxEdit.Visible = false;
                    LabelControl2.Visible = false;
                    panelControl1.Enabled = true;

                    labelControl3.Text = "Buscar: UUID´S";
                    splitContainerControl1.Collapsed = false;
                    break;
                // Date-range mode disables the list panel and collapses the split container, while
                // the date controls are always shown and the range checkbox is hidden.
                case "POR RANGO DE FECHAS":
                    panelControl1.Enabled = false;
                    UsarRangoFechascheckBox.Visible = false;
                    AnioSpinEdit.Visible = true;
                    LabelControl1.Visible = true;
                    MonthComboBoxEdit.Visible = true;
                    LabelControl2.Visible = true;

                    labelControl3.Text = "Buscar: Fechas";
                    splitContainerControl1.Collapsed = true;
                    break;
                default:
                    break;
            }
        }
    }
}
