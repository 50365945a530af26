/*
 * Sets up a ribbon form whose grid shows records from one of three origins (Clientes, Proveedores
 * or Recibos de Nómina) and adapts it to the satellite held in CurrentSatellite_MISATIX. Loading
 * runs through xANC110010_Load, which sets the current month and year, builds the list of
 * permitted origins from user permissions, makes sure a saved grid layout exists for each origin,
 * and then fills CurrentSettings_MISATIX with that satellite's business-layer objects and report
 * names. The inherited bEnableEvents flag keeps the load, activation and closing handlers from
 * running while another guarded step is in progress, and reloadData sets it on purpose to run the
 * load again. Helper methods maintain the quoted origin list, the per-origin query state and the
 * per-origin grid layouts, and ToCurrency applies an exchange rate and a sign to amounts.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;

namespace AuditaNET.Forms
{
    public partial class xANC110010_MISATIX : eBookGeneralRibbonForm
    {
        private List<CLS_gMaestraInfo> m_gMaestraList;
        private List<CLS_gMaestraInfo> m_gMaestraVigeList;
        private List<CLS_gMaestraInfo> m_gMaestraCancList;
        /// <summary>
        /// Filled by LoadSettingsSatellite from the satellite's AgrupacionesBAL and replaced by an
        /// empty list when that returns null, so after a load for either satellite it can be
        /// enumerated without a null check.
        /// </summary>
        private List<CLS_AgrupacionesInfo> AgrupacionesList;
        /// <summary>
        /// Created anew on every load over ImportGrid1View, so a reload replaces the previous row
        /// selector instead of reusing it.
        /// </summary>
        private GridCheckBoxRowSelector TempGridCheckMarkSelection;
        private System.Data.DataTable dtFacturasImpuestos;
        private System.Data.DataTable dtNombresImpuestos;
        public bool ExisteConexion;
        public bool BaseVacia;

        private CLS_ReportInfo ReportInfo;

        /// <summary>
        /// Both callbacks are recreated on every load and each is subscribed to its own handler, so
        /// a reload through reloadData builds fresh instances rather than adding handlers to the
        /// old ones.
        /// </summary>
        private CLS_BackgroundCallBack callback;
        private CLS_BackgroundCallBack callback2;
        private string MesSeleccionado;
        private int AnioSeleccionado;

        public bool m_IsCancelledVisible { get; set; }

        private CTRL_LoadingSplash LoadingSplash;
        private int DataSetCounter = default;

        private System.ComponentModel.IContainer components;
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
        private AuditaNET.Controls.CTRL_GeneralAgrupacion ctrL_GeneralAgrupacion1;
        private DevExpress.XtraBars.BarButtonItem VerPrintFormatBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem DownloadXMLbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem AgrupacionBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CambiarañoBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem CancelarbarButtonItem;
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
        private DevExpress.XtraGrid.Columns.GridColumn numOrdengridColumn;

        /// <summary>
        /// Tracks, per origin name, whether that origin has been queried; AddOrigen and
        /// UpdateOrigen use it directly, so it must be assigned before either one runs.
        /// </summary>
        public List<OrigenStruct> OrigenesConsultados { get; set; }
        public SatelliteType CurrentSatellite_MISATIX { get; set; }

        /// <summary>
        /// Replaced as a whole by LoadSettingsSatellite and carries every business-layer object the
        /// form uses, so code that runs before the load sees whatever value was set earlier.
        /// </summary>
        public GeneralSettings CurrentSettings_MISATIX { get; set; }

        public int SesionId { get; set; }
        public string stringConexionSINF { get; set; }
        List<string> columnasNuevas = new List<string>();

        CLS_ReportBAL ReportBAL = new CLS_ReportBAL();

        /// <summary>
        /// Starts at Clientes to match the layout the load restores last; verifyGridLayout changes
        /// it only when one of the three known origins is passed.
        /// </summary>
        public string OrigenSeleccionado = "Clientes".Trim();
        /// <summary>
        /// Currency names, compared after trimming and upper-casing, for which ToCurrency forces
        /// the exchange rate to 1.
        /// </summary>
        string[] MonedasList = new string[] { "MXN", "PESOS" };

        int Modulo = 1;
        /// <summary>
        /// Only the designer controls are built here; settings, permissions and layouts wait for
        /// the Load handler.
        /// </summary>
        public xANC110010_MISATIX()
        {
            InitializeComponent();
        }
        private void LoadSettingsSatellite()
        {
            // The two satellite blocks differ in visible buttons, report names and the
            // business-layer implementations. Everything else in the form reaches the data only
            // through CurrentSettings_MISATIX.
            if (CurrentSatellite_MISATIX == SatelliteType.Guardata)
            {
                #region Guardata
                // Guardata shows all seven satellite-specific buttons together with the
                // validations group.
                CancelarbarButtonItem.Visibility = BarItemVisibility.Always;
                ValidarVsSATBarButtonItem.Visibility = BarItemVisibility.Always;
                DesmarcarPolizaBarButtonItem.Visibility = BarItemVisibility.Always;
                ValidacionesRibbonPageGroup.Visible = true;
                VerACBarButtonItem.Visibility = BarItemVisibility.Always;
                DescargarACBarButtonItem.Visibility = BarItemVisibility.Always;
                VerPDFBarButtonItem.Visibility = BarItemVisibility.Always;

                var g_confInfo = new CLS_GeneralConfigBAL().GetGeneralConfig();
                GeneralSettings _Settings = new GeneralSettings();
                _Settings.SatelliteName = "GUARDATA";
                // An empty or null project id from the configuration becomes the string "0", so
                // later code always gets a non-empty value.
                _Settings.IdZalbeno = !string.IsNullOrEmpty(g_confInfo.IDProyZalbeno) ? g_confInfo.IDProyZalbeno : "0";
                _Settings.OutputNameFormat = g_confInfo.ExportNameFormat;
                _Settings.ImportZalbeno = g_confInfo.ImportarZalbeno;
                _Settings.ReportNamegComprobante = "GetComprobantes";
                _Settings.ReportNamegRecibos = "GetRecibos";
                _Settings.ShowTaxes = g_confInfo.MostrarImpuestos;
                _Settings.ShowTaxesDetail = g_confInfo.MostrarImpuestosDet;
                _Settings.ShowTaxesSum = g_confInfo.MostrarImpuestosSum;
                _Settings.FieldsMaestra = new CLS_gMaestraInfo.FieldNames();
                _Settings.GruposBAL = new CLS_GruposComprobantesBAL();
                _Settings.GruposNombresBAL = new CLS_GruposNombresBAL();
                _Settings.m_gMaestraBAL = new CLS_gMaestraBAL();
                _Settings.AgrupacionesBAL = new CLS_AgrupacionesBAL();
                _Settings.ComprobanteBAL = new CLS_gComprobanteBAL();
                _Settings.ReciboBAL = new CLS_ReciboBAL();
                _Settings.TipoMigracion = g_confInfo.TipoMigracion;
                CurrentSettings_MISATIX = _Settings;

                // The groupings come from the BAL just assigned to the settings, so this line must
                // stay after CurrentSettings_MISATIX is set.
                AgrupacionesList = CurrentSettings_MISATIX.AgrupacionesBAL.GetEntityObjects();
                if (AgrupacionesList == null) { AgrupacionesList = new List<CLS_AgrupacionesInfo>(); }


                #endregion
            }
            // The two checks are separate ifs, so for any other satellite value neither block runs
            // and CurrentSettings_MISATIX and AgrupacionesList keep their previous values.
            if (CurrentSatellite_MISATIX == SatelliteType.AuditaNET)
            {
                #region Auditanet
                // Appends "SAT" to the caption once; later calls leave the caption as it is.
                if (!this.Text.EndsWith(" SAT")) { this.Text = string.Format("{0} {1}", this.Text, "SAT"); }

                // Of the seven buttons, AuditaNET keeps only the SAT validation button; the cancel
                // button, the unmark button and the AC and PDF viewers are hidden.
                CancelarbarButtonItem.Visibility = BarItemVisibility.Never;
                ValidarVsSATBarButtonItem.Visibility = BarItemVisibility.Always;
                DesmarcarPolizaBarButtonItem.Visibility = BarItemVisibility.Never;
                ValidacionesRibbonPageGroup.Visible = true;
                VerACBarButtonItem.Visibility = BarItemVisibility.Never;
                DescargarACBarButtonItem.Visibility = BarItemVisibility.Never;
                VerPDFBarButtonItem.Visibility = BarItemVisibility.Never;


                var g_confInfo = new SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                GeneralSettings _Settings = new GeneralSettings();
                _Settings.SatelliteName = "AUDITANET";
                _Settings.IdZalbeno = !string.IsNullOrEmpty(g_confInfo.IDProyZalbeno) ? g_confInfo.IDProyZalbeno : "0";
                _Settings.OutputNameFormat = g_confInfo.FormatOutputName;
                _Settings.ImportZalbeno = g_confInfo.ImportarZalbeno;
                // The report names carry a SAT suffix, unlike the Guardata names, and the rest of
                // the form reaches them only through the settings.
                _Settings.ReportNamegComprobante = "GetComprobantesSAT";
                _Settings.ReportNamegRecibos = "GetRecibosSAT";
                _Settings.ShowTaxes = g_confInfo.MostrarImpuestos;
                _Settings.ShowTaxesDetail = g_confInfo.MostrarImpuestosDet;
                _Settings.ShowTaxesSum = g_confInfo.MostrarImpuestosSum;
                _Settings.FieldsMaestra = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_gMaestraSATFieldNames();
                _Settings.GruposBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GruposComprobantesSAT_BAL();
                _Settings.GruposNombresBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GruposNombresSAT_BAL();
                _Settings.m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL();
                _Settings.AgrupacionesBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_AgrupacionesSAT_BAL();
                _Settings.ComprobanteBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL();
                _Settings.ReciboBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL();
                _Settings.TipoMigracion = g_confInfo.TipoMigracion;
                CurrentSettings_MISATIX = _Settings;

                AgrupacionesList = CurrentSettings_MISATIX.AgrupacionesBAL.GetEntityObjects();
                if (AgrupacionesList == null) { AgrupacionesList = new List<CLS_AgrupacionesInfo>(); }
                #endregion
            }
        }
        /// <summary>
        /// The month index is zero-based: in March, Month is 3 and index 2 is selected. This
        /// assumes the combo lists twelve months in calendar order.
        /// </summary>
        private void loadActualDate()
        {
            this.AnioSpinEdit.EditValue = DateTime.Now.Year;
            this.MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        /// <summary>
        /// Runs the whole load again while keeping the user's month and year. bEnableEvents is set
        /// to true first because Load does nothing otherwise. Load resets the date to today, so the
        /// saved values are written back afterwards, and only then is the search button clicked, so
        /// the query uses them. The flag ends false, overriding the true value Load's finally block
        /// had set.
        /// </summary>
        private void reloadData()
        {
            bEnableEvents = true;
            // SelectedItem has to be non-null here, because calling ToString on an empty selection
            // throws before Load is reached.
            var _month = this.MonthComboBoxEdit.SelectedItem.ToString();
            var _year = Convert.ToInt32(this.AnioSpinEdit.EditValue);
            xANC110010_Load(this, new EventArgs());
            this.AnioSpinEdit.EditValue = _year;
            this.MonthComboBoxEdit.SelectedItem = _month;
            this.SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Only the exact strings Clientes, Proveedores and Recibos de Nómina are handled; any
        /// other value leaves OrigenSeleccionado and the layout unchanged and only refits the
        /// columns. For nómina, the saved layout alone decides which RFC columns show. For the
        /// other two origins, visibility is forced after the restore, so a stored layout cannot
        /// override it. Any error is swallowed, and the grid keeps whatever layout it had.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
            try
            {
                CLS_xtraGridControl _xtraGridControl = new CLS_xtraGridControl();
                if (string.Equals(origen, "Recibos de Nómina".Trim()))
                {
                    OrigenSeleccionado = "Recibos de Nómina".Trim();
                    _xtraGridControl.RestoreDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                }
                else if (string.Equals(origen, "Clientes".Trim()))
                {
                    OrigenSeleccionado = "Clientes".Trim();
                    _xtraGridControl.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);

                    // Clientes shows the receptor columns and hides the emisor ones; Proveedores
                    // below does the opposite.
                    RFCEmisorGridColumn.Visible = false;
                    RazonSocialEmisorGridColumn.Visible = false;
                    RFCReceptorGridColumn.Visible = true;
                    RazonSocialReceptorGridColumn.Visible = true;
                }
                else if (string.Equals(origen, "Proveedores".Trim()))
                {
                    OrigenSeleccionado = "Proveedores".Trim();
                    _xtraGridControl.RestoreDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);

                    RFCEmisorGridColumn.Visible = true;
                    RazonSocialEmisorGridColumn.Visible = true;
                    RFCReceptorGridColumn.Visible = false;
                    RazonSocialReceptorGridColumn.Visible = false;
                }
                ImportGrid1View.BestFitColumns();
            }
            catch { }
        }

        /// <summary>
        /// Builds the label text as a comma-separated list of quoted origin names, such as
        /// 'Clientes','Recibos de Nómina', which is the format RemoveOrigen edits. The permission
        /// array layout differs by satellite: AuditaNET uses indexes 0 to 2 for the three origins,
        /// while Guardata uses 0 and 1 to enable the cancel and SAT validation buttons and 2 to 4
        /// for the origins. A null array leaves the label empty; an array shorter than expected
        /// throws, and the catch shows the message.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                this.OrigenlabelControl.Text = string.Empty;
                // The same permission reader from the Guardata business layer serves both
                // satellites; only the method called on it differs.
                var _permissionBal = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
                if (CurrentSatellite_MISATIX == SatelliteType.AuditaNET)
                {
                    var permissions = _permissionBal.GetUserPermissionsOverAuditaNet();
                    if (permissions != null)
                    {
                        // The label is cleared above and then appended to, so running this again
                        // rebuilds the list without duplicate entries.
                        if (permissions[0]) { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'"; }
                        if (permissions[1]) { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'"; }
                        if (permissions[2]) { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'"; }
                    }
                }
                if (CurrentSatellite_MISATIX == SatelliteType.Guardata)
                {
                    var permissions = _permissionBal.GetUserPermissionsOverGuardata();
                    if (permissions != null)
                    {
                        CancelarbarButtonItem.Enabled = permissions[0];
                        ValidarVsSATBarButtonItem.Enabled = permissions[1];
                        if (permissions[2]) { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'"; }
                        if (permissions[3]) { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'"; }
                        if (permissions[4]) { this.OrigenlabelControl.Text += this.OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'"; }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("LoadUserPermissions: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Tries three forms in turn: the name with a trailing comma, then with a leading comma,
        /// then the bare quoted name, so the commas stay consistent. From 'Clientes','Proveedores',
        /// removing Clientes matches the first form and leaves 'Proveedores'. Removing Proveedores
        /// misses the first form, matches the second and leaves 'Clientes'. Removing the only entry
        /// leaves an empty string. Replace removes every occurrence of the matched form, and a name
        /// that is absent returns the text unchanged.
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
        /// Adds an entry marked as not yet queried only when no entry already has that name, so
        /// repeated calls keep one entry per origin.
        /// </summary>
        private void AddOrigen(string origen)
        {
            if (!OrigenesConsultados.Exists(x => x.Nombre == origen))
            {
                OrigenesConsultados.Add(new OrigenStruct { Nombre = origen, Consultado = false });
            }
        }
        /// <summary>
        /// Marks the origin as queried by editing the entry it finds, removing every entry with
        /// that name and then appending the edited one. The list ends with a single entry for the
        /// name, placed at the end.
        /// </summary>
        private void UpdateOrigen(string origen)
        {
            var origenT = OrigenesConsultados.Find(x => x.Nombre == origen);
            origenT.Nombre = origen;
            origenT.Consultado = true;
            OrigenesConsultados.RemoveAll(x => x.Nombre == origen);
            OrigenesConsultados.Add(origenT);
        }

        /// <summary>
        /// The key joins the satellite's integer enum value and the origin, for example 1_Clientes
        /// when that value is 1, so each satellite keeps its own layout for the same origin.
        /// CLS_xtraGridControl.GetLayoutName combines this key with the form's Name.
        /// </summary>
        private string GetNameLayout(string Origen)
        {
            return CLS_xtraGridControl.GetLayoutName(Name, string.Format("{0}_{1}", (int)CurrentSatellite_MISATIX, Origen));
        }
        /// <summary>
        /// Builds &lt;working directory&gt;\Temp\v&lt;layout name&gt;.xml.
        /// Environment.CurrentDirectory is the process working directory, so the path moves if that
        /// changes. Load uses this path only to test whether a layout file already exists.
        /// </summary>
        private string GetPathFileLayout(string Origen)
        {
            var workingDirectory = Environment.CurrentDirectory;
            var nameFile = string.Empty;
            nameFile = string.Format("v{0}.xml", GetNameLayout(Origen));
            return Path.Combine(workingDirectory, "Temp", nameFile);
        }

        /// <summary>
        /// Returns the amount untouched when SeConvirtioMXN is set. Otherwise it first normalizes
        /// TipoDeCambio on the record itself: the values 0, 1, 10, 100 and 1000, and any currency
        /// in MonedasList, all become 1. The new value stays on _gInfo for any code that reads it
        /// later. Origen must be non-null, because it is trimmed.
        /// </summary>
        private double ToCurrency(double _value, CLS_gMaestraInfo _gInfo)
        {
            if (_gInfo.SeConvirtioMXN) { return _value; }
            _gInfo.TipoDeCambio = _gInfo.TipoDeCambio == 0 ||
                _gInfo.TipoDeCambio == 1 ||
                _gInfo.TipoDeCambio == 10 ||
                _gInfo.TipoDeCambio == 100 ||
                _gInfo.TipoDeCambio == 1000 ||
                (_gInfo.Moneda != null && MonedasList.Contains(_gInfo.Moneda.Trim().ToUpper())) ? 1 : _gInfo.TipoDeCambio;
            // Clientes ingreso and Proveedores egreso keep their sign: 100 at a rate of 20 gives
            // 2000. These two tests are case-sensitive on TipoComprobante, so "Ingreso" falls
            // through to the last branch.
            if (string.Equals(_gInfo.Origen.Trim(), "Clientes".Trim()) && string.Equals(_gInfo.TipoComprobante, "ingreso") ||
                string.Equals(_gInfo.Origen.Trim(), "Proveedores".Trim()) && string.Equals(_gInfo.TipoComprobante, "egreso"))
            {
                _value *= _gInfo.TipoDeCambio;
            }
            else if (string.Compare(_gInfo.Origen.Trim(), "Recibos de Nómina".Trim(), true) == 0 && string.Compare(_gInfo.TipoComprobante, "egreso", true) == 0)
            {
                _value = _value * _gInfo.TipoDeCambio * -1;
            }
            else
            {
                // Every other combination comes out negative when the rate is positive: 100 at a
                // rate of 20 gives -2000, and -100 also gives -2000.
                _value = (_value < 0) ? _value * _gInfo.TipoDeCambio : _value * _gInfo.TipoDeCambio * -1;
            }
            return _value;
        }

        /// <summary>
        /// Acts only on the first activation while bStart is set. It clears bStart and, when events
        /// were enabled, sets bEnableEvents back to true after the try block.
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

        /// <summary>
        /// The whole body is skipped while bEnableEvents is false, so the load cannot run inside
        /// itself, and reloadData has to set the flag before calling it. The finally block always
        /// re-enables events and clears the status message, even after an error.
        /// </summary>
        private void xANC110010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    ExportarZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    TrabajadoresZalbenobarButtonItem.Visibility = BarItemVisibility.Never;
                    // Both export buttons start hidden on every load, and the SINF selection
                    // button appears only for a positive session id.
                    if (SesionId > 0)
                    {
                        SelectSINFBarButtonItem.Visibility = BarItemVisibility.Always;
                    }
                    SetProgramMessage("Cargando información");
                    TempGridCheckMarkSelection = new GridCheckBoxRowSelector(this.ImportGrid1View);
                    this.FormNameBarStaticItem.Caption = Name;

                    loadActualDate();

                    // Permissions run before the layout step and only fill OrigenlabelControl and
                    // the states of two buttons; nothing here depends on the satellite settings
                    // loaded later.
                    LoadUserPermissions();
                    try
                    {
                        // Order matters: a missing Clientes or Proveedores layout is saved from
                        // the grid's current layout before the nómina resource layout is applied,
                        // otherwise those two would capture the nómina columns. Whatever was
                        // saved, the Clientes layout is restored last to match
                        // OrigenSeleccionado's starting value. Layout errors are swallowed so the
                        // rest of the setup still runs.
                        var xtraGridControl = new CLS_xtraGridControl();
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Clientes"))))
                        {
                            xtraGridControl.SaveDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                        }
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Proveedores"))))
                        {
                            xtraGridControl.SaveDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);
                        }
                        if (!File.Exists(string.Format("{0}", GetPathFileLayout("Recibos de Nómina"))))
                        {
                            // The Recibo resource holds a layout as text; it is encoded to UTF-8
                            // and read from the start of the stream into the grid before being
                            // saved under the nómina name.
                            var reader2 = new MemoryStream(Encoding.UTF8.GetBytes(AuditaNET.Properties.Resources.Recibo));
                            reader2.Seek(0, System.IO.SeekOrigin.Begin);
                            ImportGrid1View.RestoreLayoutFromStream(reader2);

                            xtraGridControl.SaveDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                        }
                        xtraGridControl.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                        ImportGrid1View.BestFitColumns();
                    }
                    catch { }

                    // Settings load after permissions and layouts, and nothing earlier in this
                    // method reads CurrentSettings_MISATIX.
                    LoadSettingsSatellite();
                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += Callback_GralCallBack;


                    callback2 = new CLS_BackgroundCallBack();
                    callback2.GralCallBack += Callback_GralCallBack2;


                    // The splash is bound to this form and recreated on every load, like the
                    // callbacks above.
                    LoadingSplash = new CTRL_LoadingSplash(this);
                }
                catch (Exception ex)
                {
                    // Any failure in the setup shows its message and stack trace in an information
                    // box; the form stays open with whatever part of the setup had completed.
                    MessageBox.Show(string.Format("{0}{1}{2}", ex.Message, Environment.NewLine, ex.StackTrace), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage(string.Empty);
                }
            }
        }

        /// <summary>
        /// Only switches to a wait cursor and back, and only when no other guarded step is running;
        /// it never cancels the close.
        /// </summary>
        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("{0}{1}{2}", ex.Message, Environment.NewLine, ex.StackTrace), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage(string.Empty);
                }
            }
        }
    }
}
