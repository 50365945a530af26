/*
 * Loads a chosen month and year of tax receipts, together with their related payment and
 * credit-note rows, into a master-detail grid one page at a time. SEACH checks the inputs on the
 * UI thread, copies every value it needs into locals, and hands LoadCFDIs to CallBack.RunMethod
 * inside a new Thread. LoadCFDIs opens its own connection, runs the paged query, links the detail
 * tables to the master table by UUID, and makes every UI change by firing named CallBack steps.
 * LoadUserPermissions builds the quoted origin list in OrigenlabelControl that the search sends as
 * its origin filter. The two verifyGridLayout overloads pick which grid layout or columns apply to
 * an origin, and the FormClosing handler saves the grid layout under the form name and satellite
 * number.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.WinForms.Common.Classes;
using LORVAVEX.EVRERA.Classes;
using DevExpress.XtraGrid.Columns;
using System.Globalization;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraGrid.Views;
using DevExpress.XtraGrid;
using System.IO;
using LORVAVEX.EVRERA.Controls;
using System.Diagnostics;
using LORVAVEX.EVRERA.BackgroundTask;
using System.ComponentModel;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Xml;
using ConnectorSATCore;
using LORVAVEX.EVRERA;
using DevExpress.XtraPrinting;
using DevExpress.XtraGrid.Views.Base;
using System.Threading;
using DevExpress.XtraRichEdit.Fields;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;

namespace AuditaNET.Forms
{
    public partial class xANC260111 : eBookGeneralRibbonForm
    {
        #region StarterVariables

        public int SesionId { get; set; }

        /// <summary>
        /// Copied into showCancelled by SEACH and passed to the query as its show-cancelled flag.
        /// </summary>
        public bool m_IsCancelledVisible { get; set; }
        /// <summary>
        /// Selects which permission set LoadUserPermissions reads and which indexes it checks. Its
        /// integer value is also part of the key that the closing handler saves the layout under,
        /// and it names the satellite in the missing-permission message.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }

        #region Global declarations
        /// <summary>
        /// Its GetDTbySP_ComprobantesConPagosSAT call produces the DataSet that LoadCFDIs binds to
        /// the grid.
        /// </summary>
        CLS_gMaestraBAL m_gMaestraBAL;
        CLS_ComplementosPagosBAL PagosBAL;
        GridCheckBoxRowSelector TempGridCheckMarkSelection;

        System.Data.DataTable dtImpuestos = new System.Data.DataTable();
        System.Data.DataTable dtFacturasImpuestos = new System.Data.DataTable();
        string OutputNameFormat = String.Empty;
        string ReportNameComprobante = String.Empty;
        string ReportNameRecibo = String.Empty;
        string ReportNameGenericPayments = String.Empty;
        List<string> columnasNuevas = new List<string>();

        public bool ExisteConexion = false;
        public bool BaseVacia = false;

        /// <summary>
        /// Of these four field-name sets, only FieldsMaestra reaches the query in LoadCFDIs.
        /// </summary>
        CLS_gMaestraInfo.FieldNames FieldsMaestra;
        CLS_Pago.FieldNames FieldsPago;
        CLS_DoctoRelacionado.FieldNames FieldsDocto;
        CLS_gComprobanteInfo.FieldNames FieldsComprobante;
        /// <summary>
        /// Links the worker thread to the form. RunMethod receives the loading thread, and
        /// FireEvent receives each StepCustom request.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        CTRL_LoadingSplash LoadingSplash;
        CLS_ReportInfo ReportInfo;
        CLS_ReportBAL ReportBal = new CLS_ReportBAL();
        #endregion

        #region Controls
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
        private DevExpress.XtraGrid.Views.Grid.GridView PagosGridView;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriePagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ParcialidadPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagoColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SaldoAntGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SaldoActGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDDoctoRelGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CanceladoPagoGridColumn;
        internal DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioPagoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalPagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoDocumentoGridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView NotasDeCreditoGridView;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SerieNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteNCColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteNCPagadoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CanceladoNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDDoctoRelNCGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalDePagosGridColumn;
        private DevExpress.XtraGrid.Views.Grid.GridView PagosERPGridView;
        private DevExpress.XtraGrid.Columns.GridColumn FechaPagoGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SerieGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FolioGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedaGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TipoCambioGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImporteGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ImportePagadoGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn CanceladoGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDDoctoRelGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalDePagosGenericosGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn PolizaGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn ReferenciaGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn InfoAdicionalGenericoGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalDeNotasGridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SaldoGridColumn;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraBars.BarButtonItem ExportacionLineal;
        internal DevExpress.XtraEditors.SimpleButton simpleButtonNext;
        internal DevExpress.XtraEditors.SimpleButton simpleButtonAnt;
        private DevExpress.XtraEditors.TextEdit CantPag;
        private DevExpress.XtraEditors.LabelControl labelControl4;
        private DevExpress.XtraEditors.TextEdit PagActual;
        private DevExpress.XtraEditors.LabelControl labelControl3;
        #endregion

        #endregion



        #region SpecialMethods

        public xANC260111()
        {
            InitializeComponent();
        }

        #endregion

        

        #region AuxiliarMethods

        /// <summary>
        /// The month combo's index 0 is taken to be January, so the current month number minus one
        /// selects it. For example, March, month 3, gives index 2.
        /// </summary>
        private void loadActualDate()
        {
            AnioSpinEdit.EditValue = System.DateTime.Now.Year;
            MonthComboBoxEdit.SelectedIndex = System.DateTime.Now.Month - 1;
        }

        /// <summary>
        /// The month and year are read before the load handler runs and written back after it. This
        /// way, the search that PerformClick then starts uses the user's selection and not whatever
        /// the load left in the editors. bEnableEvents stays true only while this runs.
        /// </summary>
        private void reloadData()
        {
            bEnableEvents = true;
            String Mes = MonthComboBoxEdit.SelectedItem.ToString();
            int Anio = Convert.ToInt32(AnioSpinEdit.EditValue);
            this.xANC110010_Load(this, new EventArgs());
            AnioSpinEdit.EditValue = Anio;
            MonthComboBoxEdit.SelectedItem = Mes;
            this.SearchSimpleButton.PerformClick();
            bEnableEvents = false;
        }

        /// <summary>
        /// Picks a layout file in the startup folder based on origin and receipt type. A file is
        /// written from an embedded resource only when it does not yet exist, so a layout already
        /// saved at that path is kept and restored as it is.
        /// </summary>
        private void verifyGridLayout(string origen, string tipoComprobante)
        {
            string localStartupPath = Application.StartupPath;
            string pathFacturaIngreso = Path.Combine(localStartupPath, "Recibo1.xml");
            string pathFacturaEgreso = Path.Combine(localStartupPath, "Factura1.xml");
            string PathReciboNomina = Path.Combine(localStartupPath, "Recibo11.xml");
            string pathFacturaIngreso11 = Path.Combine(localStartupPath, "Factura11.xml");
            string pathReciboIngreso33 = Path.Combine(localStartupPath, "Recibo11.xml");
            XmlDocument xmlDoc = new XmlDocument();

            // The origin is trimmed before an exact, case-sensitive comparison, so differences in
            // spacing around the text do not matter but differences in case do.
            if (string.Equals(origen.Trim(), "Recibos de Nómina".Trim()))
            {
                // The Zalbeno export button is enabled only for the payroll origin and disabled
                // for every other origin.
                ExportarZalbenobarButtonItem.Enabled = true;
                // For payroll, both branches seed and restore the same Recibo1.xml file from the
                // Recibo resource, so the receipt type does not change the result.
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    if (!File.Exists(pathFacturaIngreso))
                    {
                        xmlDoc.LoadXml(Properties.Resources.Recibo);
                        xmlDoc.Save(pathFacturaIngreso);
                    }
                }
                else
                {
                    if (!File.Exists(pathFacturaIngreso))
                    {
                        xmlDoc.LoadXml(Properties.Resources.Recibo);
                        xmlDoc.Save(pathFacturaIngreso);
                    }
                }
                ImportGrid1View.RestoreLayoutFromXml(pathFacturaIngreso);
            }
            else
            {
                ExportarZalbenobarButtonItem.Enabled = false;
                if (string.Equals(tipoComprobante, "INGRESO"))
                {
                    // "INGRESO" uses "Factura11.xml" seeded from FacturaIngreso. Other types use
                    // "Factura1.xml" seeded from FacturaEgreso.
                    if (!File.Exists(pathFacturaIngreso11))
                    {
                        xmlDoc.LoadXml(Properties.Resources.FacturaIngreso);
                        xmlDoc.Save(pathFacturaIngreso11);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathFacturaIngreso11);
                }
                else
                {
                    if (!File.Exists(pathFacturaEgreso))
                    {
                        xmlDoc.LoadXml(Properties.Resources.FacturaEgreso);
                        xmlDoc.Save(pathFacturaEgreso);
                    }
                    ImportGrid1View.RestoreLayoutFromXml(pathFacturaEgreso);
                }
            }
        }

        /// <summary>
        /// Unlike the other overload, this one never touches disk. Payroll restores the layout
        /// straight from the Recibo resource each time. Clientes shows only receiver columns and
        /// Proveedores shows only issuer columns. Any other origin, including one that differs only
        /// by case or surrounding spaces, leaves the grid unchanged because origen itself is not
        /// trimmed.
        /// </summary>
        private void verifyGridLayout(string origen)
        {
            if (string.Equals(origen, "Recibos de Nómina".Trim()))
            {
                Stream reader = new MemoryStream(Encoding.UTF8.GetBytes(Properties.Resources.Recibo));
                reader.Seek(0, SeekOrigin.Begin);
                ImportGrid1View.RestoreLayoutFromStream(reader);
            }
            else if (string.Equals(origen, "Clientes".Trim()))
            {
                RFCEmisorGridColumn.Visible = false;
                RazonSocialEmisorGridColumn.Visible = false;
                RFCReceptorGridColumn.Visible = true;
                RazonSocialReceptorGridColumn.Visible = true;
            }
            else if (string.Equals(origen, "Proveedores".Trim()))
            {
                RFCEmisorGridColumn.Visible = true;
                RazonSocialEmisorGridColumn.Visible = true;
                RFCReceptorGridColumn.Visible = false;
                RazonSocialReceptorGridColumn.Visible = false;
            }
        }

        /// <summary>
        /// Appends a quoted, comma-separated list of the origins the user may see to
        /// OrigenlabelControl.Text. For example, with flags true, false, true it produces
        /// 'Clientes','Recibos de Nómina'. Text is appended to whatever the label already holds, so
        /// a second call repeats the entries. A null permission object adds nothing, and SEACH then
        /// refuses to search.
        /// </summary>
        private void LoadUserPermissions()
        {
            try
            {
                CLS_PermissionBAL PermissionBAL = new CLS_PermissionBAL();

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    CLS_PERMISOS Permisos = PermissionBAL.GetUserPermissionsOverAuditaNet();

                    if (Permisos != null)
                    {
                        if (Permisos[0])
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Clientes'" : "'Clientes'";
                        if (Permisos[1])
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Proveedores'" : "'Proveedores'";
                        if (Permisos[2])
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
                // Guardata keeps the same three origins at indexes 2, 3 and 4, not at 0, 1 and 2
                // as AuditaNET does.
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    CLS_PERMISOS Permisos = PermissionBAL.GetUserPermissionsOverGuardata();

                    if (Permisos != null)
                    {
                        if (Permisos[2])
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Clientes'" : "'Clientes'";
                        if (Permisos[3])
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Proveedores'" : "'Proveedores'";
                        if (Permisos[4])
                            OrigenlabelControl.Text += (OrigenlabelControl.Text != string.Empty) ? ",'Recibos de Nómina'" : "'Recibos de Nómina'";
                    }
                }
            }
            catch (Exception exc)
            {
                // A failure partway through leaves any origins already appended in the label.
                MessageBox.Show(String.Format("LoadUserPermissions: {0}", exc.Message));
            }
        }


        /// <summary>
        /// Runs on the worker thread and never touches a control itself; each visible change is a
        /// CallBack.FireEvent step. Inside this method, the int parameter PagActual hides the
        /// text-box field of the same name.
        /// </summary>
        private void LoadCFDIs(
            int _anio,
            string _mes,
            int _mesNumero,
            string _origen,
            bool _showCancelled,

            CLS_gMaestraInfo.FieldNames _FieldsMaestra,
            CLS_Pago.FieldNames _FieldsPago,
            CLS_DoctoRelacionado.FieldNames _FieldsDocto,
            CLS_gComprobanteInfo.FieldNames _FieldsComprobante,
            CLS_ReportInfo _ReportInfo,
            CLS_ReportBAL _ReportBAL,
            CLS_gMaestraBAL _m_gMaestraBAL,
            CLS_ComplementosPagosBAL _PagosBAL,
            string _ReportNameGenericPayments,
            int PagActual,
            int MaxPages
            )
        {
            // Each load uses its own connection, which is passed by reference to the query and
            // always closed in the finally block, even when the query fails.
            SqlConnection ConexionAuxiliar = new SqlConnection(CONFIG.CONN_STRING_BOOK);
            try
            {
                ConexionAuxiliar.Open();
                
                Stopwatch stopWatch = new Stopwatch();
                stopWatch.Start();
                

                // Clears the grid's data before waiting and showing the splash, so rows from the
                // previous page or month are not left on screen during the query.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Obteniendo datos del mes seleccionado"
                });
                // CantidadPaginas is computed only for page 1. On later pages it stays 0, so the
                // next-button steps fired below carry "0" as their page-count text.
                double CantidadPaginas = 0;
                double Mod=0;
                // Traced for later pages: page 2 of 3 enables both buttons, while page 3 of 3
                // enables previous and disables next. For page 1, both buttons are set after the
                // query instead.
                if (PagActual > 1)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ENABLEBUTTONPREV", BoolValue = true});
                  
                    
                    if (PagActual == MaxPages)
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ENABLEBUTTONNEXT", StrValue = CantidadPaginas.ToString(), BoolValue = false, IntValue = PagActual });
                    }
                    else
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ENABLEBUTTONNEXT", StrValue = CantidadPaginas.ToString(), BoolValue = true, IntValue = PagActual });
                    }
                }
                // The DataSet must contain tables named CantReg, gMaestra, Pag and NC. If any of
                // them is missing, an exception is thrown, which the catch block reports as a
                // message.
                System.Data.DataSet dsResult = _m_gMaestraBAL.GetDTbySP_ComprobantesConPagosSAT(_mes, _mesNumero, _anio, _showCancelled, _origen, _FieldsMaestra, PagActual, ref ConexionAuxiliar);


                
                // Only on page 1 with a positive total does the first cell of CantReg become the
                // page count, at 1000 rows per page rounded up. For example, 2350 rows give 2.35,
                // which rounds up to 3 pages. 800 rows give 1, and next is still sent as enabled.
                // A total of 0 fires no paging steps.
                if (PagActual == 1 && Convert.ToDouble(dsResult.Tables["CantReg"].Rows[0].ItemArray[0])> 0)
                {
                     Mod = Convert.ToDouble(dsResult.Tables["CantReg"].Rows[0].ItemArray[0]);
                     CantidadPaginas =(Mod / 1000);
                     CantidadPaginas= Math.Ceiling(CantidadPaginas);
                     CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ENABLEBUTTONNEXT", StrValue = CantidadPaginas.ToString(), BoolValue = true, IntValue = PagActual });
                     CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ENABLEBUTTONPREV", BoolValue = false });
                }
                    
                // The last argument, false, creates no unique or foreign-key constraints. Detail
                // rows whose related UUID has no master row, or masters that share a UUID,
                // therefore do not throw. The relation names are what a DevExpress grid matches
                // against its detail levels.
                DataRelation Relpagos     = new DataRelation("Pagos", dsResult.Tables["gMaestra"].Columns["uuid"], dsResult.Tables["Pag"].Columns["UUIDDoctoRel"], false);
                DataRelation NotasCredito = new DataRelation("Notas de Crédito", dsResult.Tables["gMaestra"].Columns["uuid"], dsResult.Tables["NC"].Columns["UUIDDoctoRelNC"], false);

                dsResult.Relations.Add(Relpagos);
                dsResult.Relations.Add(NotasCredito);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento porfavor...",
                    MssgDet = "Estableciendo origen de datos"
                });
                // Only the gMaestra table is bound. The payment and credit-note rows are reached
                // through the two relations added above.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = dsResult.Tables["gMaestra"] });
                stopWatch.Stop();
                // The time shown covers the query through the grid-load step. The connection open
                // is not included because the stopwatch starts after Open.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = string.Format("Tiempo: {0}", stopWatch.Elapsed.Duration().ToString()) });
                
            }
            catch (Exception exc)
            {
                // Errors are reported as a message and not rethrown. The finally block still
                // closes the connection, hides the splash and releases the grid wait.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWMSSG", MssgGral = exc.Message });
            }
            finally
            {
                ConexionAuxiliar.Close();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID", MssgGral = string.Empty });
            }
        }
        #endregion

        #region Events

        #region CatalogActions

        /// <summary>
        /// Validation runs first. There must be at least one permitted origin, the year must be
        /// 2011 or later, and a month must be selected. A null SelectedItem or non-numeric page
        /// text throws at the conversion, and the catch block shows that message. Every control and
        /// field value is copied into locals on the UI thread, so the worker lambda reads no
        /// control.
        /// </summary>
        private void SEACH()
        {
            try
            {
                if (string.IsNullOrEmpty(OrigenlabelControl.Text)) throw new Exception(String.Format("Para poder visualizar los datos, debe tener al menos uno de los siguientes permisos en {0}: \n-Clientes \n-Proveedores \n-Recibos de nómina", CurrentSatellite));
                if(Convert.ToInt32(AnioSpinEdit.EditValue)<2011) throw new Exception("Debe establecer un año superior al 2010");
                if(string.IsNullOrEmpty(MonthComboBoxEdit.SelectedItem.ToString()))  throw new Exception("Debe establecer un mes");
                // The grid is emptied before the worker starts, so a failed load never leaves the
                // previous month's rows visible.
                ImportGrid2Control1.DataSource = null;
                ImportGrid2Control1.RefreshDataSource();
                ImportGrid1View.BestFitColumns();
                int anio = Convert.ToInt32(AnioSpinEdit.EditValue);
                string mes = MonthComboBoxEdit.SelectedItem.ToString();
                int _mesNumero = MonthComboBoxEdit.SelectedIndex + 1;
                string origen = OrigenlabelControl.Text;
                bool showCancelled = m_IsCancelledVisible;
                
                // The current page and page count come from the paging text boxes. The worker uses
                // them to decide which paging buttons to enable.
                int PageActual = Convert.ToInt32(PagActual.Text);
                int PageMAx = Convert.ToInt32(CantPag.Text);

                CLS_gMaestraInfo.FieldNames _FieldsMaestra = this.FieldsMaestra;
                CLS_Pago.FieldNames _FieldsPago = this.FieldsPago;
                CLS_DoctoRelacionado.FieldNames _FieldsDocto = this.FieldsDocto;
                CLS_gComprobanteInfo.FieldNames _FieldsComprobante = this.FieldsComprobante;
                CLS_ReportInfo _ReportInfo = this.ReportInfo;
                CLS_ReportBAL _ReportBAL = this.ReportBal;
                CLS_gMaestraBAL _m_gMaestraBAL = this.m_gMaestraBAL;
                CLS_ComplementosPagosBAL _PagosBAL = this.PagosBAL;
                string _ReportNameGenericPayments = this.ReportNameGenericPayments;

                // The thread is created here but only handed to CallBack.RunMethod. SEACH returns
                // without waiting for the load to finish.
                CallBack.RunMethod(new Thread(() =>
                    LoadCFDIs
                    (anio,
                    mes,
                    _mesNumero,
                    origen,
                    showCancelled,
                    _FieldsMaestra,
                    _FieldsPago,
                    _FieldsDocto,
                    _FieldsComprobante,
                    _ReportInfo,
                    _ReportBAL,
                    _m_gMaestraBAL,
                    _PagosBAL,
                    _ReportNameGenericPayments,
                    PageActual,
                    PageMAx)));

            }
            catch (Exception exc)
            {
                // bEnableEvents is set back to true only when validation or thread setup throws.
                bEnableEvents = true;
                MessageBox.Show("SearchSimpleButton_Click: " + exc.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        #endregion

        #region OtherEvents

        /// <summary>
        /// Total, Subtotal and Iva are shown as en-US currency with two decimals. Negative pattern
        /// 14 puts negatives in parentheses with a space after the symbol, so -1234.5 displays as
        /// ($ 1,234.50). Other columns keep their default text.
        /// </summary>
        private void ImportGrid1View_CustomColumnDisplayText(object sender, CustomColumnDisplayTextEventArgs e)
        {
            CultureInfo en_US = CultureInfo.CreateSpecificCulture("en-US");
            NumberFormatInfo moneyNegativeFormat = (NumberFormatInfo)en_US.NumberFormat.Clone();
            moneyNegativeFormat.CurrencyNegativePattern = 14;
            string displayText = string.Format(moneyNegativeFormat, "{0:c2}", e.Value);

            if ((e.Column.FieldName == "Total" ||
                 e.Column.FieldName == "Subtotal") ||
                 e.Column.FieldName == "Iva")
            e.DisplayText = displayText;

        }

        /// <summary>
        /// bEnableEvents is switched off during the save so a nested close does not save again, and
        /// it is restored in finally. The layout is stored under the form's Name and the
        /// satellite's integer value. A failed save shows the error but does not cancel closing.
        /// </summary>
        private void xANC110010_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (bEnableEvents)
            {

                bEnableEvents = false;
                try
                {
                    this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                    this.SetProgramMessage("Guardando el layout del grid principal...");
                    CLS_xtraGridControl xtraGridControl = new CLS_xtraGridControl();
                    xtraGridControl.SaveDevexpressLayout(this.Name, ((int)CurrentSatellite).ToString(), this.ImportGrid1View);
                }
                catch (System.Exception exc)
                {
                    MessageBox.Show(exc.Message + Environment.NewLine + exc.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    bEnableEvents = true;
                    this.Cursor = System.Windows.Forms.Cursors.Default;
                    this.SetProgramMessage("");
                }
            }
        }

        #endregion

        #endregion
    }
}
