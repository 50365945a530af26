/*
 * Runs a ribbon form whose grid lists records with RFC, UUID, totals and cancellation columns, one
 * origin at a time: Clientes, Proveedores or Recibos de Nómina. The Load handler is the entry
 * point: it reads company info, sets the date pickers to today and builds the origin list from
 * user permissions. It then makes sure a saved grid layout exists for every origin and builds
 * CurrentSettings for CurrentSatellite. reloadData re-runs Load while keeping the chosen month and
 * year, and verifyGridLayout swaps the layout and the emisor/receptor columns when the origin
 * changes. CurrentSatellite must be set before Load, because both LoadUserPermissions and
 * LoadSettingsSatellite branch on it.
 */
#region << Using >>
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Mail;
using System.Text;
using System.Timers;
using System.Windows.Forms;
using ClosedXML.Excel;
using DevExpress.XtraBars;
using DevExpress.XtraPivotGrid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.WinForms;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
#endregion << Using >>

namespace AuditaNET.Forms
{
    public partial class xANC110012_AltoVolumen : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {

        #region [Variables de Cache]


        private List<CLS_gMaestraInfo> m_gMaestraList;
        private List<CLS_gMaestraInfo> m_gMaestraVigeList;
        private List<CLS_gMaestraInfo> m_gMaestraCancList;
        /// <summary>
        /// Filled by LoadSettingsSatellite from the satellite's AgrupacionesBAL. When that call
        /// returns null it gets an empty list instead, so after settings load it is never null.
        /// </summary>
        private List<CLS_AgrupacionesInfo> AgrupacionesList;
        /// <summary>
        /// Load creates a new selector on ImportGrid1View each time it runs, including every run
        /// through reloadData.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;

        private DataTable dtFacturasImpuestos;
        private DataTable dtNombresImpuestos;
        private DataTable dtdataResumenMensual;

        private List<string> columnasNuevas = new List<string>();

        private string _glbRFCReceptor = string.Empty;
        private string _glbRFCEmisor = string.Empty;
        private string _glbUUID = string.Empty;

        private bool _isOrigLoad = true;
        private int _Filas = 1000;
        #endregion

        #region [Propiedades]

        public bool ExisteConexion;
        public bool BaseVacia;

        /// <summary>
        /// Reset to false at the start of every Load.
        /// </summary>
        public bool m_IsCancelledVisible { get; set; }
        /// <summary>
        /// Nothing in this class creates this list, so it must be assigned before AddOrigen or
        /// UpdateOrigen run. Each entry pairs an origin name with a Consultado flag.
        /// </summary>
        public List<OrigenStruct> OrigenesConsultados { get; set; }
        /// <summary>
        /// Picks the branch taken in LoadUserPermissions, LoadSettingsSatellite and the title
        /// change in Load, and its numeric value is part of every layout name built by
        /// GetNameLayout.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }

        /// <summary>
        /// Rebuilt on each Load. If CurrentSatellite is neither Guardata nor AuditaNET, it keeps
        /// whatever value it had before.
        /// </summary>
        public xANC110012.GeneralSettings CurrentSettings { get; set; }

        /// <summary>
        /// A value above zero makes SelectSINFBarButtonItem visible in Load. Nothing here hides it
        /// again once shown.
        /// </summary>
        public int SesionId { get; set; }

        public string stringConexionSINF { get; set; }

        #endregion

        #region [Miembros de Clase]

        private CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
        /// <summary>
        /// Starts as Clientes, which matches the Clientes layout that Load restores.
        /// verifyGridLayout changes it only for the three known origins.
        /// </summary>
        public string OrigenSeleccionado = "Clientes".Trim();
        /// <summary>
        /// ToCurrency compares the trimmed, upper-cased Moneda against these entries, so a value
        /// such as " pesos" also matches and forces the exchange rate to 1.0.
        /// </summary>
        private string[] MonedasList = new[] { "MXN", "PESOS" };
        private int DataSetCounter = 0;

        private CLS_ReportInfo ReportInfo;
        /// <summary>
        /// Load creates both callbacks anew and attaches Callback_GralCallBack and
        /// Callback_GralCallBack2, so each reload replaces the previous callback objects.
        /// </summary>
        private CLS_BackgroundCallBack callback;
        private CLS_BackgroundCallBack callback2;
        private string MesSeleccionado;
        private int AnioSeleccionado;
        /// <summary>
        /// Created last in Load, after settings and callbacks, so it only exists once the rest of
        /// the setup has run without throwing.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        private string ProjectId;
        private CLS_CompaniaBAL CompanyBAL;
        private CLS_CompaniaInfo CompanyInfo;

        #endregion

        #region [Controles]

        private System.ComponentModel.IContainer components = null;
        internal DevExpress.XtraBars.Ribbon.RibbonPage RibbonPage1;
        private DevExpress.XtraEditors.SplitContainerControl splitContainerControl1;
        internal DevExpress.XtraGrid.GridControl ImportGrid2Control1;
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
        internal DevExpress.XtraEditors.ComboBoxEdit MonthComboBoxEdit;
        internal DevExpress.XtraEditors.LabelControl LabelControl2;
        internal DevExpress.XtraEditors.LabelControl LabelControl1;
        internal DevExpress.XtraEditors.SpinEdit AnioSpinEdit;
        private DevExpress.XtraBars.Ribbon.RibbonPage OpcionesribbonPage;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup VisoresribbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem SeleccionarSINFbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerXMLbarButtonItem;
        private DevExpress.Utils.ImageCollection Largeimage;
        private DevExpress.XtraBars.BarButtonItem VerPrintFormatBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem AgrupacionBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CambiarañoBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CancelarbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowCancelledbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ShowInfobarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExpandbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ColapsebarButtonItem;
        private DevExpress.XtraBars.BarButtonItem FilterbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SearchbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ExportExcelbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem PrintPreviewbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup DownloadsribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ToolsribbonPageGroup;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup OptionsribbonPageGroup;
        private DevExpress.XtraGrid.Columns.GridColumn FechaEmisiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescuentoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PorcentajeISHGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn ImporteISHGridColumn;
        private DevExpress.XtraEditors.LabelControl OrigenlabelControl;
        private DevExpress.XtraBars.BarButtonItem DownLoadPDFbarButtonItem;
        internal DevExpress.XtraGrid.Columns.GridColumn VersionGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn FormaDePagoGridColumn;
        internal DevExpress.XtraGrid.Columns.GridColumn MetodoDePagoGridColumn;
        private DevExpress.XtraBars.BarButtonItem ExportarZalbenobarButtonItem;
        internal DevExpress.XtraEditors.SimpleButton SearchSimpleButton;
        private DevExpress.XtraGrid.Columns.GridColumn AddendagridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn MontoPagoGridColumn;
        private DevExpress.XtraBars.BarButtonItem TrabajadoresZalbenobarButtonItem;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioGridColumn;
        private DevExpress.XtraBars.BarButtonItem ValidarVsSATBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ValidacionesRibbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem DesmarcarPolizaBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerGruposBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup GruposRibbonPageGroup;
        private DevExpress.XtraBars.BarButtonItem CrearGrupoBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem ReportesBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SelectSINFBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerACBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DescargarACBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerPDFBarButtonItem;
        private DevExpress.XtraEditors.TextEdit PagetextEdit;
        private DevExpress.XtraEditors.SimpleButton NextsimpleButton;
        private DevExpress.XtraEditors.SimpleButton PrevsimpleButton;
        private DevExpress.XtraBars.BarButtonItem EspecificSearchbarButtonItem;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        private DevExpress.XtraBars.BarButtonItem ExporExcelDetbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem VerCarpDetExcelbarButtonItem;
        private DevExpress.XtraEditors.LabelControl DetallelabelControl;
        private DevExpress.XtraEditors.LabelControl ResMenlabelControl;
        private DevExpress.XtraEditors.LabelControl lblBusquedaEspeciflabelControl;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.TextEdit TotalPagtextEdit;
        private DevExpress.XtraEditors.SimpleButton QuitFilterssimpleButton;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private AuditaNET.Controls.CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion1;
        private DevExpress.XtraBars.BarButtonItem Export2Excelday4FilebarButtonItem;
        private DevExpress.XtraBars.BarButtonItem MasiveExportationbarButtonItem;
        private DevExpress.XtraBars.BarSubItem barSubItem1;
        private DevExpress.XtraBars.BarButtonItem MasiveExportation2barButtonItem;
        private DevExpress.XtraBars.BarButtonItem MasiveExportationRFbarButtonItem;
        internal DevExpress.XtraGrid.Columns.GridColumn FechaCancelacion;

        #endregion

        #region [Constructores]
        public xANC110012_AltoVolumen()
        {
            InitializeComponent();
        }


        /// <summary>
        /// Builds CurrentSettings for the active satellite. The two branches differ in report
        /// names, field-name sets and business-layer classes. Only Guardata sets TipoMigracion. A
        /// missing or empty IDProyZalbeno becomes "0".
        /// </summary>
        private void LoadSettingsSatellite()
        {
            if (CurrentSatellite == SatelliteType.Guardata)
            {
                var _IConfig = new CLS_GeneralConfigBAL().GetGeneralConfig();
                CurrentSettings = new xANC110012.GeneralSettings
                {
                    SatelliteName = "GUARDATA",
                    IdZalbeno = string.IsNullOrEmpty(_IConfig.IDProyZalbeno) ? "0" : _IConfig.IDProyZalbeno,
                    OutputNameFormat = _IConfig.ExportNameFormat,
                    ImportZalbeno = _IConfig.ImportarZalbeno,
                    ReportNamegComprobante = "GetComprobantes",
                    ReportNamegRecibos = "GetRecibos",
                    ShowTaxes = _IConfig.MostrarImpuestos,
                    ShowTaxesDetail = _IConfig.MostrarImpuestosDet,
                    ShowTaxesSum = _IConfig.MostrarImpuestosSum,
                    FieldsMaestra = new CLS_gMaestraInfo.FieldNames(),
                    GruposBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposComprobantesBAL(),
                    GruposNombresBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposNombresBAL(),
                    m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL(),
                    AgrupacionesBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL(),
                    ComprobanteBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL(),
                    ReciboBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL(),
                    TipoMigracion = _IConfig.TipoMigracion
                };
                // The ?? fallback means later code can enumerate AgrupacionesList without a null
                // check.
                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects() ?? new List<CLS_AgrupacionesInfo>();
            }

            // This is a separate if, not an else. A satellite value matching neither check leaves
            // both CurrentSettings and AgrupacionesList untouched.
            if (CurrentSatellite == SatelliteType.AuditaNET)
            {
                var _IConfig = new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                CurrentSettings = new xANC110012.GeneralSettings
                {
                    SatelliteName = "AUDITANET",
                    IdZalbeno = string.IsNullOrEmpty(_IConfig.IDProyZalbeno) ? "0" : _IConfig.IDProyZalbeno,
                    OutputNameFormat = _IConfig.FormatOutputName,
                    ImportZalbeno = _IConfig.ImportarZalbeno,
                    ReportNamegComprobante = "GetComprobantesSAT",
                    ReportNamegRecibos = "GetRecibosSAT",
                    ShowTaxes = _IConfig.MostrarImpuestos,
                    ShowTaxesDetail = _IConfig.MostrarImpuestosDet,
                    ShowTaxesSum = _IConfig.MostrarImpuestosSum,
                    FieldsMaestra = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames(),
                    GruposBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GruposComprobantesSAT_BAL(),
                    GruposNombresBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GruposNombresSAT_BAL(),
                    m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL(),
                    AgrupacionesBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_AgrupacionesSAT_BAL(),
                    ComprobanteBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL(),
                    ReciboBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL(),
                };
                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects() ?? new List<CLS_AgrupacionesInfo>();
            }
        }
        #endregion

        #region [Comportamiento]

        /// <summary>
        /// The month index is zero-based, so March (Month 3) selects item 2. This assumes the combo
        /// holds twelve items in calendar order.
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        /// <summary>
        /// Load returns early unless bEnableEvents is true, so it is set first to force the re-run.
        /// Load resets the pickers to today through loadActualDate, so the month and year are saved
        /// beforehand and written back afterwards. The search button is then clicked to refresh the
        /// grid for the restored period.
        /// </summary>
        private void reloadData()
        {
            bEnableEvents = true;
            string OldMonth = MonthComboBoxEdit.SelectedItem.ToString();
            int OldYear = Convert.ToInt32(AnioSpinEdit.EditValue);

            xANC110012_AltoVolumen_Load(this, new EventArgs());

            AnioSpinEdit.EditValue = OldYear;
            MonthComboBoxEdit.SelectedItem = OldMonth;
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Restores the saved layout for the given origin and sets it as OrigenSeleccionado. Any
        /// exception is swallowed, so a failed restore leaves the grid as it was without a message.
        /// For an unknown origin, nothing but BestFitColumns happens.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
            try
            {
                CLS_xtraGridControl _gridTools = new CLS_xtraGridControl();

                // Unlike the other two branches, this one does not change RFC or Razón Social
                // column visibility, so those columns keep whatever the Recibos layout stored.
                if (string.Equals(origen, "Recibos de Nómina".Trim()))
                {
                    OrigenSeleccionado = "Recibos de Nómina".Trim();
                    _gridTools.RestoreDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                }

                // Clientes shows only the receptor columns and Proveedores shows only the emisor
                // columns. These settings are applied after the layout restore so they override
                // whatever the layout saved.
                if (string.Equals(origen, "Clientes".Trim()))
                {
                    OrigenSeleccionado = "Clientes".Trim();
                    _gridTools.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                    RFCEmisorGridColumn.Visible = false;
                    RazonSocialEmisorGridColumn.Visible = false;
                    RFCReceptorGridColumn.Visible = true;
                    RazonSocialReceptorGridColumn.Visible = true;
                }

                if (string.Equals(origen, "Proveedores".Trim()))
                {
                    OrigenSeleccionado = "Proveedores".Trim();
                    _gridTools.RestoreDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);
                    RFCEmisorGridColumn.Visible = true;
                    RazonSocialEmisorGridColumn.Visible = true;
                    RFCReceptorGridColumn.Visible = false;
                    RazonSocialReceptorGridColumn.Visible = false;
                }

                // Runs after the visibility changes, so widths are fitted only for the columns
                // left visible.
                ImportGrid1View.BestFitColumns();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Builds OrigenlabelControl.Text as a comma-separated list of quoted origins, for example
        /// 'Clientes','Proveedores'. The text is cleared first, so calling this again through a
        /// reload does not repeat the entries.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                OrigenlabelControl.Text = string.Empty;
                CLS_PermissionBAL _PBal = new CLS_PermissionBAL();

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    // For AuditaNET, permission indexes 0, 1 and 2 map in order to Clientes,
                    // Proveedores and Recibos de Nómina. A null permission object leaves the label
                    // empty.
                    CLS_PERMISOS permAudtNET = _PBal.GetUserPermissionsOverAuditaNet();
                    if (permAudtNET != null)
                    {
                        if (permAudtNET[0])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                        if (permAudtNET[1])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                        if (permAudtNET[2])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    // For Guardata, indexes 0 and 1 enable the cancel and validate buttons, and
                    // indexes 2 to 4 map to the three origins. The buttons are only enabled or
                    // disabled here, while Load later makes them visible regardless.
                    CLS_PERMISOS permGuardata = _PBal.GetUserPermissionsOverGuardata();
                    if (permGuardata != null)
                    {
                        CancelarbarButtonItem.Enabled = permGuardata[0];
                        ValidarVsSATBarButtonItem.Enabled = permGuardata[1];
                        if (permGuardata[2])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                        if (permGuardata[3])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                        if (permGuardata[4])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure here is reported but does not stop Load, which goes on with whatever
                // origins were added before the exception.
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Removes one quoted origin from a list built like OrigenlabelControl.Text, trying the
        /// patterns in a fixed order and applying only the first that matches. Removing Clientes
        /// from 'Clientes','Proveedores' matches the trailing-comma form and gives 'Proveedores'.
        /// Removing Proveedores from the same text falls to the leading-comma form and gives
        /// 'Clientes'. A lone 'Clientes' becomes an empty string, and an absent origin returns the
        /// input unchanged.
        /// </summary>
        private string RemoveOrigen(string origenes, string origen)
        {
            if (origenes.Contains(string.Format("'{0}',", origen))) return origenes.Replace(string.Format("'{0}',", origen), string.Empty);
            else if (origenes.Contains(string.Format(",'{0}'", origen))) return origenes.Replace(string.Format(",'{0}'", origen), string.Empty);
            else if (origenes.Contains(string.Format("'{0}'", origen))) return origenes.Replace(string.Format("'{0}'", origen), string.Empty);
            return origenes;
        }

        /// <summary>
        /// Matches on Nombre, so calling this twice for the same origin keeps a single entry, and a
        /// new entry always starts with Consultado false.
        /// </summary>
        private void AddOrigen(string origen)
        {
            if (!OrigenesConsultados.Exists(x => x.Nombre == origen))
                OrigenesConsultados.Add(new OrigenStruct { Nombre = origen, Consultado = false });
        }

        /// <summary>
        /// Removes every entry with this name and appends one with Consultado true. The entry
        /// therefore moves to the end of the list, and any duplicates collapse to one.
        /// </summary>
        private void UpdateOrigen(string origen)
        {
            OrigenStruct o = OrigenesConsultados.Find(x => x.Nombre == origen);
            o.Nombre = origen;
            o.Consultado = true;
            OrigenesConsultados.RemoveAll(x => x.Nombre == origen);
            OrigenesConsultados.Add(o);
        }

        /// <summary>
        /// The key joins the numeric satellite value and the origin with an underscore, so a
        /// satellite value of 1 with Clientes gives 1_Clientes. That key goes to
        /// CLS_xtraGridControl.GetLayoutName together with the form Name, which keeps layouts apart
        /// per form, satellite and origin.
        /// </summary>
        private string GetNameLayout(string Origen)
        {
            string _strLayoutName = string.Empty;

            _strLayoutName = CLS_xtraGridControl.GetLayoutName(Name, string.Format("{0}_{1}", (int)CurrentSatellite, Origen));

            return _strLayoutName;
        }

        /// <summary>
        /// Load checks whether this file exists to decide whether a default layout must be saved
        /// first. The path is StartupPath\Temp\v plus the layout name plus .xml.
        /// </summary>
        private string GetPathFileLayout(string Origen)
        {
            string _strPath = string.Empty;
            _strPath = Path.Combine(Application.StartupPath, "Temp", string.Format("v{0}.xml", GetNameLayout(Origen)));
            return _strPath;
        }

        /// <summary>
        /// Converts an amount with the record's exchange rate and gives it a sign that depends on
        /// origin and document type. A record already flagged SeConvirtioMXN returns the value
        /// untouched and skips rate normalization.
        /// </summary>
        private double ToCurrency(double _value, CLS_gMaestraInfo _gInfo)
        {
            if (_gInfo.SeConvirtioMXN) return _value;

            // The normalized rate is written back into _gInfo.TipoDeCambio, so the record keeps
            // 1.0 afterwards. A rate of 0, 1, 10, 100 or 1000, or a Moneda in MonedasList, becomes
            // 1.0. Any other rate, such as 17.5, is kept.
            _gInfo.TipoDeCambio = ((_gInfo.TipoDeCambio == 0.0 || _gInfo.TipoDeCambio == 1.0 || _gInfo.TipoDeCambio == 10.0 || _gInfo.TipoDeCambio == 100.0 ||
                _gInfo.TipoDeCambio == 1000.0 || (_gInfo.Moneda != null && MonedasList.Contains(_gInfo.Moneda.Trim().ToUpper()))) ? 1.0 : _gInfo.TipoDeCambio);

            // The origin is trimmed, but TipoComprobante is compared case-sensitively and
            // untrimmed here. "Ingreso" with a capital letter therefore misses this branch. For
            // Clientes/ingreso, 100 at rate 20 gives 2000.
            if (string.Equals(_gInfo.Origen.Trim(), "Clientes".Trim()) && string.Equals(_gInfo.TipoComprobante, "ingreso") ||
                (string.Equals(_gInfo.Origen.Trim(), "Proveedores".Trim()) && string.Equals(_gInfo.TipoComprobante, "egreso")))
            {
                _value = (_value * _gInfo.TipoDeCambio);
            }
            else if (string.Compare(_gInfo.Origen.Trim(), "Recibos de Nómina".Trim(), true) == 0 && string.Compare(_gInfo.TipoComprobante, "egreso", true) == 0)
            {
                // The Recibos comparison ignores case. For egreso, 100 at rate 20 gives -2000.
                _value = (_value * _gInfo.TipoDeCambio * -1);
            }
            else
            {
                // Every other combination comes out negative for a positive rate. With rate 20,
                // -50 gives -1000 and 50 also gives -1000, so a value that is already negative is
                // not flipped back.
                _value = _value < 0 ? (_value * _gInfo.TipoDeCambio) : ((_value * _gInfo.TipoDeCambio) * -1);
            }
            return _value;
        }

        #endregion

        #region [CallBacks]

        #endregion

        #region [Eventos]

        /// <summary>
        /// Runs its block only on the first activation while bStart is set. bStart is cleared
        /// before the work and again in finally, so later activations skip it.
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
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message);
                    }
                    finally
                    {
                        bStart = false;
                        bEnableEvents = true;
                    }
                }
            }
        }

        /// <summary>
        /// The whole body is guarded by bEnableEvents. The flag is cleared during the run so events
        /// raised by control changes do not re-enter, and it is restored in finally even when an
        /// exception is shown.
        /// </summary>
        private void xANC110012_AltoVolumen_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    ProjectId = CONFIG.ProjectCode;
                    CompanyBAL = new CLS_CompaniaBAL();
                    CompanyInfo = CompanyBAL.GetCompaniaInfo();
                    this.m_IsCancelledVisible = false;

                    ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;

                    // This only ever makes the item visible. A SesionId of zero or below leaves
                    // the item at whatever visibility it already had.
                    if (SesionId > 0) SelectSINFBarButtonItem.Visibility = BarItemVisibility.Always;
                    SetProgramMessage("Cargando información");
                    TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);
                    FormNameBarStaticItem.Caption = base.Name;

                    loadActualDate();
                    // Runs before LoadSettingsSatellite, so the origin label and the Guardata
                    // button enablement do not depend on CurrentSettings.
                    LoadUserPermissions();

                    try
                    {

                        // Each origin gets a default layout saved only when its file is missing,
                        // so a layout the user customized is not overwritten on later loads.
                        // Errors in this block are swallowed, and Load goes on with the grid as it
                        // is.
                        CLS_xtraGridControl _gridTools = new CLS_xtraGridControl();

                        // The Clientes and Proveedores defaults are both taken from the grid's
                        // current state, because the view has not been changed from its
                        // design-time layout at this point on a first run.
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Clientes"))))
                            _gridTools.SaveDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);

                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Proveedores"))))
                            _gridTools.SaveDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);

                        // Recibos uses its own embedded layout. The resource text is loaded into
                        // the view from a UTF-8 stream rewound to the start and then saved. This
                        // changes the view, which is why the Clientes layout is restored right
                        // after.
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Recibos de Nómina"))))
                        {
                            MemoryStream stream = new MemoryStream(Encoding.UTF8.GetBytes(AuditaNET.Properties.Resources.Recibo));
                            stream.Seek(0, SeekOrigin.Begin);
                            ImportGrid1View.RestoreLayoutFromStream(stream);
                            _gridTools.SaveDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                        }

                        // Leaves the grid on the Clientes layout, matching the initial
                        // OrigenSeleccionado value.
                        _gridTools.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                        ImportGrid1View.BestFitColumns();
                    }
                    catch
                    {
                    }

                    // These are made visible for both satellites. Enablement of the cancel and
                    // validate buttons comes from LoadUserPermissions, not from this step.
                    CancelarbarButtonItem.Visibility = BarItemVisibility.Always;
                    ValidarVsSATBarButtonItem.Visibility = BarItemVisibility.Always;
                    DesmarcarPolizaBarButtonItem.Visibility = BarItemVisibility.Always;
                    ValidacionesRibbonPageGroup.Visible = true;
                    VerACBarButtonItem.Visibility = BarItemVisibility.Never;
                    DescargarACBarButtonItem.Visibility = BarItemVisibility.Never;
                    VerPDFBarButtonItem.Visibility = BarItemVisibility.Always;

                    // This appends "SAT" to the current title only when it is not already there,
                    // so calls through reloadData do not add it again.
                    if (CurrentSatellite == SatelliteType.AuditaNET && !this.Text.EndsWith(" SAT")) this.Text = string.Format("{0} {1}", this.Text, "SAT");

                    // Must run before anything reads CurrentSettings or AgrupacionesList. Because
                    // it comes after the layout steps, a failure here still leaves the layouts in
                    // place.
                    LoadSettingsSatellite();

                    // New callback objects are created on each Load, so handlers attached to older
                    // instances are not reused after a reload.
                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack);

                    callback2 = new CLS_BackgroundCallBack();
                    callback2.GralCallBack += new EventHandler<CLS_BackgroundResponse>(Callback_GralCallBack2);

                    LoadingSplash = new CTRL_LoadingSplash(this);
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Restored in every case, so later event handlers and a later reloadData can
                    // run Load again.
                    bEnableEvents = true;
                    SetProgramMessage("");
                }
            }
        }

        #endregion eventos
    }

}
