/*
 * Runs a ribbon form that lists documents for a chosen month and year, split by three origins:
 * 'Clientes', 'Proveedores' and 'Recibos de Nómina'. The form behaves per satellite.
 * xANC110013_Load is the entry point. It sets today's date, builds the origin list from user
 * permissions, seeds and restores saved grid layouts, builds CurrentSettings for Guardata or
 * AuditaNET, and wires the background callbacks. The handlers share the bEnableEvents flag as a
 * re-entry guard, and OrigenSeleccionado tracks which origin's layout is active. reloadData
 * re-runs Load while keeping the chosen period, then starts a search. ToCurrency turns amounts
 * into signed local-currency values according to origin and document type.
 */
namespace AuditaNET.Forms
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Windows.Forms;
    using DevExpress.XtraEditors.Controls;
    using DevExpress.XtraGrid.Menu;
    using DevExpress.XtraGrid.Views.Grid.ViewInfo;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using LORVAVEX.MINETRA.WinForms.Common;
    using LORVAVEX.MINETRA.WinForms.Common.Classes;
    using LORVAVEX.EVRERA.BackgroundTask;
    using LORVAVEX.EVRERA.Controls;

    public partial class xANC110013 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region MEMBERS
        private List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo> m_gMaestraList;
        private List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo> m_gMaestraVigeList;
        private List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo> m_gMaestraCancList;
        /// <summary>
        /// Agrupaciones for the active satellite, read through CurrentSettings.AgrupacionesBAL in
        /// LoadSettingsSatellite. After that method runs for Guardata or AuditaNET, this is at
        /// worst an empty list, never null.
        /// </summary>
        private List<LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_AgrupacionesInfo> AgrupacionesList;
        private List<string> columnasNuevas = new List<string>();
        private LORVAVEX.MINETRA.WinForms.Common.GridCheckBoxRowSelector TempGridCheckMarkSelection;
        private DataTable dtFacturasImpuestos;
        private DataTable dtNombresImpuestos;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL ReportBAL = new CLS_ReportBAL();
        /// <summary>
        /// Origin whose layout is on screen. verifyGridLayout updates it, and its starting value
        /// matches the 'Clientes' layout that Load restores last.
        /// </summary>
        public string OrigenSeleccionado = "Clientes".Trim();
        /// <summary>
        /// Currency names that ToCurrency treats as local. A document whose trimmed, upper-cased
        /// Moneda is in this array gets its exchange rate forced to 1.
        /// </summary>
        private string[] MonedasList = new string[] { "MXN", "PESOS" };
        private int DataSetCounter;

        #endregion  MEMBERS

        #region PROPERTIES
        public bool ExisteConexion;
        public bool BaseVacia;
        public bool m_IsCancelledVisible { get; set; }
        /// <summary>
        /// Origins paired with a flag saying whether they were queried. AddOrigen inserts names
        /// with the flag false and UpdateOrigen sets it true, so the list must be assigned before
        /// either is called.
        /// </summary>
        public List<OrigenStruct> OrigenesConsultados { get; set; }

        private LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_ReportInfo ReportInfo;
        /// <summary>
        /// Picks the Guardata or AuditaNET branch in LoadSettingsSatellite and LoadUserPermissions.
        /// It must be set before Load runs; any other value leaves both branches untouched.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }
        /// <summary>
        /// Rebuilt on each Load by LoadSettingsSatellite. It carries the satellite's business-layer
        /// objects, report names and tax display flags.
        /// </summary>
        public xANC110012.GeneralSettings CurrentSettings { get; set; }
        /// <summary>
        /// A value above zero makes Load show the SINF selection button; zero or below leaves it as
        /// the designer set it.
        /// </summary>
        public int SesionId { get; set; }
        public string stringConexionSINF { get; set; }

        /// <summary>
        /// Three background callbacks that Load creates, one per GralCallBack handler: a general
        /// one, a second one and one for Excel.
        /// </summary>
        private CLS_BackgroundCallBack callback;
        private CLS_BackgroundCallBack callback2;
        private CLS_BackgroundCallBack callback_Excel;

        private string MesSeleccionado;
        private int AnioSeleccionado;

        /// <summary>
        /// Created in Load with this form as its owner, so it exists only after a successful Load.
        /// </summary>
        private CTRL_LoadingSplash LoadingSplash;
        #endregion  PROPERTIES

        #region CONTROLS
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
        private DevExpress.XtraGrid.Columns.GridColumn UUID_ECCOMBUSTIBLEgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoOperacion_ECCOMBUSTIBLEgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn NumeroDeCuenta_ECCOMBUSTIBLEgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SubTotal_ECCOMBUSTIBLEgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn Total_ECCOMBUSTIBLEgridColumn;
        private DevExpress.XtraBars.BarButtonItem ExportarExcel2BarButtonItem;
        #endregion CONTROLS


        #region CONSTRUCTOR
        public xANC110013() {
            InitializeComponent();
        }
        #endregion CONSTRUCTOR
        
        private CLS_GeneralConfig_Info generalConfig;
        CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
        #region METHODS
        #region LOAD_SETTINGS
        /// <summary>
        /// Configures ribbon buttons and CurrentSettings for the current satellite. Guardata shows
        /// cancel, unmark-poliza and PDF buttons; AuditaNET hides them and tags the caption with
        /// SAT. Each branch reads its own general configuration, then loads the agrupaciones list
        /// through the business layer the branch just chose.
        /// </summary>
        private void LoadSettingsSatellite()
        {
            if (CurrentSatellite == SatelliteType.Guardata)
            {
                CancelarbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                ValidarVsSATBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                DesmarcarPolizaBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                ValidacionesRibbonPageGroup.Visible = true;
                VerACBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                DescargarACBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                VerPDFBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                // The Guardata configuration supplies the project id, export name format, import
                // flag, tax display flags and migration type. The AuditaNET branch sets no
                // migration type.
                LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GeneralConfigInfo guardataGeneralConfig =  new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL().GetGeneralConfig();
                CurrentSettings = new xANC110012.GeneralSettings
                {
                    SatelliteName = "GUARDATA"
                    , IdZalbeno = string.IsNullOrEmpty(guardataGeneralConfig.IDProyZalbeno) ? "0" : guardataGeneralConfig.IDProyZalbeno
                    , OutputNameFormat = guardataGeneralConfig.ExportNameFormat
                    , ImportZalbeno = guardataGeneralConfig.ImportarZalbeno
                    , ReportNamegComprobante = "GetComprobantes"
                    , ReportNamegRecibos = "GetRecibos"
                    , ShowTaxes = guardataGeneralConfig.MostrarImpuestos
                    , ShowTaxesDetail = guardataGeneralConfig.MostrarImpuestosDet
                    , ShowTaxesSum = guardataGeneralConfig.MostrarImpuestosSum
                    , FieldsMaestra = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames()
                    , GruposBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposComprobantesBAL()
                    , GruposNombresBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_GruposNombresBAL()
                    , m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL()
                    , AgrupacionesBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_AgrupacionesBAL()
                    , ComprobanteBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gComprobanteBAL()
                    , ReciboBAL = new LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_ReciboBAL()
                    , TipoMigracion = guardataGeneralConfig.TipoMigracion
                };
                // Runs after CurrentSettings is assigned, because it uses the AgrupacionesBAL that
                // was just created. A null result is swapped for an empty list.
                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects();
                if (AgrupacionesList == null)
                    AgrupacionesList = new List<CLS_AgrupacionesInfo>();
            }
            if (CurrentSatellite == SatelliteType.AuditaNET)
            {
                // reloadData calls Load again, so the EndsWith check keeps the caption from
                // gaining " SAT SAT" on a second pass.
                if (!Text.EndsWith(" SAT"))
                    Text = string.Format("{0} {1}", Text, "SAT");
                CancelarbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                ValidarVsSATBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                DesmarcarPolizaBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                ValidacionesRibbonPageGroup.Visible = true;
                VerACBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                DescargarACBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                VerPDFBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;

                // AuditaNET uses the SAT variants of the report names, field names and business
                // layers, in place of the Guardata ones.
                CLS_GeneralConfig_Info auditaGeneralConfig = new CLS_GeneralConfig_BAL().GetGeneralConfigInfo();
                CurrentSettings = new xANC110012.GeneralSettings
                {
                    SatelliteName = "AUDITANET"
                    , IdZalbeno = string.IsNullOrEmpty(auditaGeneralConfig.IDProyZalbeno) ? "0" : auditaGeneralConfig.IDProyZalbeno
                    , OutputNameFormat = auditaGeneralConfig.FormatOutputName
                    , ImportZalbeno = auditaGeneralConfig.ImportarZalbeno
                    , ReportNamegComprobante = "GetComprobantesSAT"
                    , ReportNamegRecibos = "GetRecibosSAT"
                    , ShowTaxes = auditaGeneralConfig.MostrarImpuestos
                    , ShowTaxesDetail = auditaGeneralConfig.MostrarImpuestosDet
                    , ShowTaxesSum = auditaGeneralConfig.MostrarImpuestosSum
                    , FieldsMaestra = new CLS_gMaestraSATFieldNames()
                    , GruposBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GruposComprobantesSAT_BAL()
                    , GruposNombresBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_GruposNombresSAT_BAL()
                    , m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gMaestraSAT_BAL()
                    , AgrupacionesBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_AgrupacionesSAT_BAL()
                    , ComprobanteBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_gComproanteSAT_BAL()
                    , ReciboBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_ReciboSAT_BAL()
                };
                AgrupacionesList = CurrentSettings.AgrupacionesBAL.GetEntityObjects();
                if (AgrupacionesList == null)
                    AgrupacionesList = new List<CLS_AgrupacionesInfo>();
            }
        }
        #endregion LOAD_SETTINGS

        #region LOAD_DATE
        /// <summary>
        /// Sets the filters to today. For example, in March the month index is 3 - 1 = 2, so the
        /// combo's items must be in calendar order starting with January.
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }
        /// <summary>
        /// Reloads the whole form without losing the chosen period. Load resets the filters to
        /// today, so the month and year are captured first and written back afterwards.
        /// </summary>
        private void reloadData()
        {
            // Load only runs its body while bEnableEvents is true, so the flag is raised before
            // the call.
            bEnableEvents = true;
            string mes = MonthComboBoxEdit.SelectedItem.ToString();
            int Año = Convert.ToInt32(AnioSpinEdit.EditValue);
            // Repeats permissions, layout seeding, satellite settings and callback setup. It also
            // recreates the row selector, callbacks and splash objects.
            xANC110013_Load(this, new EventArgs());
            AnioSpinEdit.EditValue = Año;
            MonthComboBoxEdit.SelectedItem = mes;
            // Starts the search with the restored month and year through the button's click
            // handler.
            SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }
        #endregion LOAD_DATE

        #region LAYOUT
        /// <summary>
        /// Recupera el formato guardado de la lista de documentos.
        /// </summary>
        /// <param name="origen">Origen del documento</param>
        private void verifyGridLayout(string origen)
        {
            try
            {
                // Restores the saved layout for the given origin and records it in
                // OrigenSeleccionado. For 'Clientes' it shows the receptor RFC and name columns
                // and hides the emisor ones; for 'Proveedores' it does the reverse. 'Recibos de
                // Nómina' keeps the column visibility stored in its layout. Any other origin only
                // triggers a column best fit.
                CLS_xtraGridControl gridControl = new CLS_xtraGridControl();
                if (string.Equals(origen, "Recibos de Nómina".Trim()))
                {
                    OrigenSeleccionado = "Recibos de Nómina".Trim();
                    gridControl.RestoreDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                }
                else if (string.Equals(origen, "Clientes".Trim()))
                {
                    OrigenSeleccionado = "Clientes".Trim();
                    gridControl.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                    RFCEmisorGridColumn.Visible = false;
                    RazonSocialEmisorGridColumn.Visible = false;
                    RFCReceptorGridColumn.Visible = true;
                    RazonSocialReceptorGridColumn.Visible = true;
                }
                else if (string.Equals(origen, "Proveedores".Trim()))
                {
                    OrigenSeleccionado = "Proveedores".Trim();
                    gridControl.RestoreDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);
                    RFCEmisorGridColumn.Visible = true;
                    RazonSocialEmisorGridColumn.Visible = true;
                    RFCReceptorGridColumn.Visible = false;
                    RazonSocialReceptorGridColumn.Visible = false;
                }
                // Fits column widths after the restore. Any exception here or in the restore is
                // swallowed, so a damaged layout leaves the grid as it was.
                ImportGrid1View.BestFitColumns();
            }
            catch { }
        }
        #endregion LAYOUT

        #region PERMISSIONS
        /// <summary>
        /// The label text is cleared first and then appended to, so calling this again through a
        /// reload does not duplicate entries.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                OrigenlabelControl.Text = string.Empty;
                LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL permissionBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_PermissionBAL();
                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    // On AuditaNET, permission slots 0, 1 and 2 grant 'Clientes', 'Proveedores'
                    // and 'Recibos de Nómina'. The label ends up as a quoted, comma-separated list
                    // of the granted origins.
                    LORVAVEX.EVRERA.Classes.CLS_PERMISOS perms = permissionBAL.GetUserPermissionsOverAuditaNet();
                    if (perms != null)
                    {
                        // A comma is added only when the text is not empty. With slots 0 and 2
                        // granted, the label reads 'Clientes','Recibos de Nómina'.
                        if (perms[0])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                        if (perms[1])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                        if (perms[2])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    // On Guardata, slots 0 and 1 enable the cancel and validate-vs-SAT buttons,
                    // and slots 2 to 4 grant the three origins. When the result is null, the label
                    // stays empty and the buttons keep their current state.
                    LORVAVEX.EVRERA.Classes.CLS_PERMISOS perms = permissionBAL.GetUserPermissionsOverGuardata();
                    if (perms != null)
                    {
                        CancelarbarButtonItem.Enabled = perms[0];
                        ValidarVsSATBarButtonItem.Enabled = perms[1];
                        if (perms[2])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Clientes'" : "'Clientes'";
                        if (perms[3])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Proveedores'" : "'Proveedores'";
                        if (perms[4])
                            OrigenlabelControl.Text += OrigenlabelControl.Text != string.Empty ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are reported and not rethrown, so Load carries on with whatever label
                // text was built.
                MessageBox.Show($"LoadUserPermissions: {ex.Message}");
            }
        }

        #endregion PERMISSIONS

        #region ORIGEN
        /// <summary>
        /// Removes one quoted origin from a list in the label's format. "'X'," is tried first, then
        /// ",'X'", then "'X'", so a neighbouring comma goes with the entry. Removing Proveedores
        /// from 'Clientes','Proveedores' leaves 'Clientes'. A name that is not present returns the
        /// input unchanged.
        /// </summary>
        private string RemoveOrigen(string origenes, string origen)
        {
            if (origenes.Contains($"'{origen}',"))
            {
                return origenes.Replace($"'{origen}',", string.Empty);
            }
            if (origenes.Contains($",'{origen}'"))
            {
                return origenes.Replace($",'{origen}'", string.Empty);
            }
            if (origenes.Contains($"'{origen}'"))
            {
                return origenes.Replace($"'{origen}'", string.Empty);
            }
            return origenes;
        }
        /// <summary>
        /// Adds the origin with Consultado false, but only if no entry has that name yet, so
        /// calling it twice leaves one entry.
        /// </summary>
        private void AddOrigen(string origen)
        {
            if (!OrigenesConsultados.Exists(x => x.Nombre == origen))
            {
                OrigenesConsultados.Add(new OrigenStruct() { Nombre = origen, Consultado = false });
            }
        }
        /// <summary>
        /// Marks the origin as queried. All entries with that name are removed and the updated one
        /// is appended, so the list keeps a single entry for the name and it moves to the end.
        /// </summary>
        private void UpdateOrigen(string origen)
        {
            OrigenStruct item = OrigenesConsultados.Find(x => x.Nombre == origen);
            item.Nombre = origen;
            item.Consultado = true;
            OrigenesConsultados.RemoveAll(x => x.Nombre == origen);
            OrigenesConsultados.Add(item);
        }
        #endregion ORIGEN

        #region LAYOUT
        /// <summary>
        /// Permite obtener el nombre del formato guardado de la forma
        /// </summary>
        private string GetNameLayout(string Origen)
        {
            // The key combines the form Name with the satellite's numeric value and the origin.
            // Each satellite and origin pair therefore gets its own saved layout.
            return CLS_xtraGridControl.GetLayoutName(Name, $"{(int)CurrentSatellite}_{Origen}");
        }
        /// <summary>
        /// Regresa la ruta donde se guarda el archivo de formato de la lista.
        /// </summary>
        private string GetPathFileLayout(string Origen)
        {
            // Gives the file under the application's Temp folder whose existence Load checks to
            // decide whether a layout for the origin still needs seeding. The name is "v" + layout
            // name + ".xml".
            return System.IO.Path.Combine(Application.StartupPath, "Temp", $"v{GetNameLayout(Origen)}.xml");
        }
        #endregion LAYOUT

        #region OPERACIONES_TIPO_CAMBIO
        /// <summary>
        /// Converts an amount to local currency and sets its sign. Origin must not be null, since
        /// it is trimmed. The method also writes the normalised rate back into _gInfo.
        /// </summary>
        private double ToCurrency(double _value, CLS_gMaestraInfo _gInfo)
        {
            // Rates of 0, 1, 10, 100 or 1000, or a currency in MonedasList, are treated as no
            // conversion and replaced by 1. This also changes the caller's object.
            if (_gInfo.TipoDeCambio == 0 || _gInfo.TipoDeCambio == 1 || _gInfo.TipoDeCambio == 10 || _gInfo.TipoDeCambio == 100 || _gInfo.TipoDeCambio == 1000
                || (_gInfo.Moneda != null && MonedasList.Contains(_gInfo.Moneda.Trim().ToUpper())))
            {
                _gInfo.TipoDeCambio = 1;
            }
            // A client 'ingreso' or a supplier 'egreso' keeps its sign. For example, 100 at rate
            // 20 gives 2000. The origin and type tests here are case-sensitive.
            if ((string.Equals(_gInfo.Origen.Trim(), "Clientes".Trim()) && string.Equals(_gInfo.TipoComprobante, "ingreso"))
                     || (string.Equals(_gInfo.Origen.Trim(), "Proveedores".Trim()) && string.Equals(_gInfo.TipoComprobante, "egreso")))
            {
                _value = _value * _gInfo.TipoDeCambio;
            }
            else if (string.Compare(_gInfo.Origen.Trim(), "Recibos de Nómina".Trim(), true) == 0 && string.Compare(_gInfo.TipoComprobante, "egreso", true) == 0)
            {
                // A payroll 'egreso' is always negated, with case-insensitive matching. For
                // example, 100 at rate 1 gives -100.
                _value = _value * _gInfo.TipoDeCambio * -1;
            }
            else
            {
                // Every other combination ends negative. A negative value is only scaled; a
                // positive one is scaled and negated. For example, 50 at rate 1 gives -50, and -50
                // stays -50.
                _value = (_value < 0) ? (_value * _gInfo.TipoDeCambio) : (_value * _gInfo.TipoDeCambio) * -1;
            }
            return _value;
        }
        #endregion OPERACIONES_TIPO_CAMBIO
        #endregion  METHODS

        #region EVENT_HANDLERS
        /// <summary>
        /// Only the first activation matters, because bStart is cleared at once. Since the try body
        /// is empty, this handler's only effect is on bStart and bEnableEvents.
        /// </summary>
        private void xANC110010_Activated(object sender, System.EventArgs e)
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
        /// Initialises the form inside the bEnableEvents guard. That stops nested events from
        /// re-entering, and reloadData uses the same guard to force a second run.
        /// </summary>
        private void xANC110013_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    ExportarZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    TrabajadoresZalbenobarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                    // Without a positive session id, the SINF button keeps its designer
                    // visibility.
                    if (SesionId > 0)
                    {
                        SelectSINFBarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                    }
                    SetProgramMessage("Cargando información");
                    // Recreated on each Load, so a reload attaches a fresh checkbox selector to
                    // the grid view.
                    TempGridCheckMarkSelection = new GridCheckBoxRowSelector(ImportGrid1View);
                    base.FormNameBarStaticItem.Caption = this.Name;

                    // Date and permissions come before layouts and settings; the permissions step
                    // reads CurrentSatellite, which must already be set.
                    loadActualDate();

                    LoadUserPermissions();

                    #region LOAD LAYOUT
                    try
                    {
                        CLS_xtraGridControl gridControl = new CLS_xtraGridControl();
                        // Seeds missing layout files. 'Clientes' and 'Proveedores' start from the
                        // grid's current layout, which is still the designer one at this point.
                        if (!System.IO.File.Exists($"{GetPathFileLayout($"Clientes")}"))
                        {
                            gridControl.SaveDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                        }
                        if (!System.IO.File.Exists($"{GetPathFileLayout($"Proveedores")}"))
                        {
                            gridControl.SaveDevexpressLayout(GetNameLayout("Proveedores"), ImportGrid1View);
                        }
                        if (!System.IO.File.Exists($"{GetPathFileLayout($"Recibos de Nómina")}"))
                        {
                            // Payroll gets its starting layout from the Recibo resource text. The
                            // text is loaded into the view before saving, and the view is switched
                            // back to 'Clientes' just below.
                            System.IO.MemoryStream stream = new System.IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(AuditaNET.Properties.Resources.Recibo));
                            stream.Seek(0, System.IO.SeekOrigin.Begin);
                            ImportGrid1View.RestoreLayoutFromStream(stream);
                            gridControl.SaveDevexpressLayout(GetNameLayout("Recibos de Nómina"), ImportGrid1View);
                        }
                        // Leaves the grid on the 'Clientes' layout, matching the initial
                        // OrigenSeleccionado. Layout errors are swallowed so that settings still
                        // load.
                        gridControl.RestoreDevexpressLayout(GetNameLayout("Clientes"), ImportGrid1View);
                        ImportGrid1View.BestFitColumns();
                    }
                    catch { }
                    // Builds CurrentSettings and AgrupacionesList after the layouts. A failure
                    // here goes to the outer catch, so the callbacks and splash below are not
                    // created.
                    LoadSettingsSatellite();
                    #endregion LOAD LAYOUT
                    // Each callback is created and subscribed once per Load, so later background
                    // work reports through these three handlers.
                    callback = new CLS_BackgroundCallBack();
                    callback.GralCallBack += Callback_GralCallBack;

                    callback2 = new CLS_BackgroundCallBack();
                    callback2.GralCallBack += Callback_GralCallBack2;

                    callback_Excel = new CLS_BackgroundCallBack();
                    callback_Excel.GralCallBack += Callback_GralCallBackExcel;

                    LoadingSplash = new CTRL_LoadingSplash(this);
                }
                catch (Exception exc)
                {
                    // Any setup error is shown with its stack trace. The finally block still
                    // re-enables events and clears the status message.
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    SetProgramMessage(String.Empty);
                }
            }
        }
        /// <summary>
        /// Shows a wait cursor while closing inside the event guard. The finally block always
        /// restores the default cursor and clears the status message.
        /// </summary>
        private void xANC110013_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage(String.Empty);
                }
            }
        }
        #endregion EVENT_HANDLERS
    }
}
