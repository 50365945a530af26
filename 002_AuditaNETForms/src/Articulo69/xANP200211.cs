/*
 * Sets up and runs a ribbon form that loads lists of RFCs and checks them against Article 69 or
 * Article 69-B results, as chosen by CurrentArticle. On load it either triggers the blacklist
 * download button and does nothing else, or prepares the result tables, filter combos, date masks
 * and a status submenu, and can start a verification on its own. Verification runs on a worker
 * thread chosen by the selected tab, while timer1 polls shared counters and flags on the UI thread
 * to update the wait form, bind the "RFCInternos" and "RFCExternos" tables of dsVALIDATIONS to the
 * two grids and reset the state for the next run. The search button replaces the "RFCInternos"
 * table with a fresh, optionally filtered, list. Background messages from CallBack drive
 * LoadingSplash and, in automatic mode, close the form.
 */
using DevExpress.Utils;
using DevExpress.Utils.Menu;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraLayout;
using DevExpress.XtraPivotGrid;
using DevExpress.XtraRichEdit;
using DevExpress.XtraSplashScreen;
using DevExpress.XtraTab;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Articulo69;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200211 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Load reassigns this field once per status row, so afterwards it refers only to the last
        /// submenu button, while every created button keeps its own ItemClick subscription.
        /// </summary>
        private BarButtonItem ButtonTEMP = new BarButtonItem();
        private CLS_gMaestraSAT_BAL m_gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
        private LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();

        /// <summary>
        /// Holds the result tables looked up by name: "RFCInternos" is bound to gridControl1 and
        /// "RFCExternos" to gridControl2 when a run ends, and btnBuscar_Click_1 swaps in a new
        /// "RFCInternos".
        /// </summary>
        private DataSet dsVALIDATIONS;
        /// <summary>
        /// Receives an empty result structure from the Article 69 or 69-B business class, depending
        /// on CurrentArticle at load time.
        /// </summary>
        private DataTable dtBOLETINADOS;
        private DataTable dtFACTURAS;
        private DataTable dtBOLETINADOSIndividual;
        /// <summary>
        /// Set to true the first time btnBuscar_Click_1 loads a list; nothing shown here sets it
        /// back to false.
        /// </summary>
        private bool ValidarDatatable;
        /// <summary>
        /// Last RFC list loaded by the search button; the same instance is renamed and added to
        /// dsVALIDATIONS.
        /// </summary>
        private DataTable dtRFCsInternos;
        /// <summary>
        /// Status rows read in Load; each row must provide an "Estatus" caption and a "num_doc"
        /// value convertible to int.
        /// </summary>
        private DataTable dtEstatus;
        private int IDSeleccionada = 0;
        private int IDSeleccionadaIndividual = 0;

        private string OutputNameFormat = string.Empty;


        /// <summary>
        /// Selects which business class and which validation methods are used everywhere in the
        /// form.
        /// </summary>
        public ArticleType CurrentArticle { get; set; }
        /// <summary>
        /// When Yes, Load clicks Verify by itself, timer1 closes the form after a general run, and
        /// CallBack closes it on completion or error instead of showing a message box.
        /// </summary>
        public AutoStart AutoVerify { get; set; }
        /// <summary>
        /// Load casts this value to int and uses it as the index of comboBoxEditOrigen, so the enum
        /// values must line up with the combo's item order.
        /// </summary>
        public OriginType Origin { get; set; }
        /// <summary>
        /// When true, Load only clicks DownloadBLbarButtonItem and skips every other setup step.
        /// </summary>
        public bool ActualizarListasNegrasAutomatico { get; set; }

        private string RFCProveedor = string.Empty;
        private string RFCProveedorIndividual = string.Empty;
        private int ProveedoresSeleccionados = 0;
        private int ProveedoresSeleccionadosIndividual = 0;
        private string RFC_Activo = string.Empty;
        /// <summary>
        /// Raised when a run ends without results, for example when the individual tab has no RFCs;
        /// together with VerificacionFinalizada it lets timer1 finish a run whose totals are zero.
        /// </summary>
        private bool CancelarVerificacion = false;

        private CLS_CompaniaInfo CompanyInfo = null;
        private CLS_BackgroundCallBack CallBack = null;
        private CTRL_LoadingSplash LoadingSplash = null;

        /// <summary>
        /// Built anew on each Verify click; the delegate captures the tab and RFC-list state read
        /// when the button was clicked.
        /// </summary>
        private ThreadStart EjecurarVerificacion;
        private Thread hilo1;
        /// <summary>
        /// Total_A_Verificar and Total_Encontrado are compared by timer1: a run counts as complete
        /// only when they are equal, Total_A_Verificar is above zero and VerificacionFinalizada is
        /// set; all three are reset after each run.
        /// </summary>
        private int Total_A_Verificar = 0;
        private int Total_Encontrado = 0;
        private bool VerificacionFinalizada = false;

        private BarButtonItem barButtonItem6;
        internal ImageCollection LargeImageCollection;
        private RibbonPage PrincipalRibbonPage;
        private RibbonPageGroup OperacionRibbonPageGroup;
        private RibbonPageGroup HerramientasRibbonPageGroup;
        private XtraTabControl xtraTabControl1;
        private XtraTabPage xtraTabPage1;
        private GridControl gridControl1;
        private GridView gridViewBoletinados;
        private GridColumn MarcarPrincipal;
        private RepositoryItemCheckEdit repositoryItemCheckEditMarcarPrincipal;
        private GridColumn gridColumnOrigen;
        private GridColumn gridColumnID;
        private GridColumn gridColumnRFC;
        private GridColumn gridColumnRazonSocial;
        private GridColumn EstatusInvestigaciongridColumn;
        private GridColumn TipogridColumn;
        private GridColumn gridColumnMessage;
        private GridColumn gridColumnPersona;
        private GridColumn gridColumnInfoSATpresunto;
        private GridColumn gridColumnInfoDOFpresunto;
        private GridColumn gridColumnInfoDesvirtuaron;
        private GridColumn gridColumnInfoDefinitivo;
        private GridColumn gridColumnFechaSATpresunto;
        private GridColumn gridColumnFechaDOFpresunto;
        private GridColumn gridColumnFechaSATdesvirtuaron;
        private GridColumn gridColumnFechaDOFdesvirtuaron;
        private GridColumn gridColumnFechaSATdefinitivo;
        private GridColumn gridColumnFechaDOFdefinitivo;
        private GridColumn gridColumnFechaInicial;
        private GridColumn gridColumnFechaPublicacion;
        private GridColumn AdjuntosgridColumn;
        private RepositoryItemCheckEdit repositoryItemCheckEdit_Adjuntos;
        private RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private RepositoryItemCheckEdit repositoryItemCheckEdit3;
        private RepositoryItemCheckEdit repositoryItemCheckEdit4;
        private RepositoryItemCheckEdit repositoryItemCheckEdit5;
        private RepositoryItemCheckEdit repositoryItemCheckEdit6;
        private GridView gridViewFacturas;
        private GridColumn gridColumnMarcar;
        private GridColumn IDgridColumn;
        private GridColumn SeriegridColumn;
        private GridColumn FoliogridColumn;
        private GridColumn FechaFacturaciongridColumn;
        private GridColumn FechaTimbradogridColumn;
        private GridColumn RFCEmisorgridColumn;
        private GridColumn RazonSocialEmisorgridColumn;
        private GridColumn UUIDgridColumn;
        private GridColumn DescuentogridColumn;
        private GridColumn TotalgridColumn;
        private GridColumn MonedagridColumn;
        private GridColumn VersiongridColumn;
        private GridColumn FormaDePagogridColumn;
        private GridColumn MetodoDePagogridColumn;
        private GridColumn TypeOrigingridColumn;
        private GridColumn IsAuditaNetgridColumn;
        private GridColumn IsGuardatagridColumn;
        private PanelControl panelFiltro;
        private LabelControl labelControlDateVerification;
        private LabelControl labelControlTextVerification;
        private ComboBoxEdit comboBoxEditOrigen;
        private ComboBoxEdit TipoFiltrocomboBoxEdit;
        private SimpleButton btnBuscar;
        private DateEdit dateEdit2;
        private DateEdit dateEdit1;
        private XtraTabPage xtraTabPage2;
        private LayoutControl layoutControl1;
        private PanelControl panelControl2;
        private ComboBoxEdit comboBoxEditorigenindividual;
        private ComboBoxEdit comboBoxEditTipoIndividual;
        private SimpleButton simpleButton1;
        private DateEdit dateEditFHAFINAL;
        private DateEdit dateEditFHAINI;
        private GridControl gridControl2;
        private GridView FacturasgridView;
        private GridColumn gridColumnMarcar1;
        private GridColumn gridColumnMarcarIndividual;
        private RepositoryItemCheckEdit repositoryItemCheckEditMarcarFactura;
        private GridColumn gridColumnID2;
        private GridColumn gridColumnSerieSAT1;
        private GridColumn gridColumnFolioSAT1;
        private GridColumn gridColumnFechaFacturacionSAT2;
        private GridColumn gridColumnFechaTimbradoSAT2;
        private GridColumn gridColumnRFC2;
        private GridColumn gridColumnRazonSocialEmisorSAT2;
        private GridColumn gridColumnUUIDSAT2;
        private GridColumn gridColumnDescuentoSAT2;
        private GridColumn gridColumnTotalSAT2;
        private GridColumn gridColumnMonedaSAT2;
        private GridColumn gridColumnVersionSAT2;
        private GridColumn FormaDePagoSAT2;
        private GridColumn gridColumnMetodoDePagoSAT2;
        private GridColumn gridColumnIsAuditaNet;
        private RepositoryItemCheckEdit repositoryItemCheckEdit7;
        private GridColumn gridColumnIsGuardata;
        private RepositoryItemCheckEdit repositoryItemCheckEdit8;
        private GridView RFCSgridView;
        private GridColumn gridColumnMarcarIndv;
        private RepositoryItemCheckEdit repositoryItemCheckEditMarcarIndividual;
        private GridColumn gridColumn1;
        private GridColumn gridColumn2;
        private GridColumn gridColumn3;
        private GridColumn gridColumn4;
        private RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private GridColumn gridColumnTipo;
        private GridColumn gridColumnMessage2;
        private GridColumn gridColumnPersona2;
        private GridColumn gridColumn5;
        private GridColumn gridColumn6;
        private GridColumn gridColumn7;
        private GridColumn gridColumn8;
        private GridColumn gridColumn9;
        private GridColumn gridColumn10;
        private GridColumn gridColumn11;
        private GridColumn gridColumn12;
        private GridColumn gridColumn13;
        private GridColumn gridColumn14;
        private GridColumn gridColumnFechaPublicacion2;
        private GridColumn gridColumnFechaInicial2;
        private GridColumn gridColumnEstatusInvestigacion2;
        private GridColumn gridColumnOrigen1;
        private GridColumn gridColumn1_Adjuntos;
        private RepositoryItemCheckEdit repositoryItemCheckEdit_Adjuntos_ind;
        private RepositoryItemCheckedComboBoxEdit repositoryItemCheckedComboBoxEdit1;
        private GridView gridView1;
        private SplashScreenManager splashScreenManager1;
        private LayoutControlGroup layoutControlGroup1;
        private LayoutControlItem layoutControlItem1;
        private LayoutControlItem layoutControlItem2;
        private PanelControl panelControl1;
        private TextBox textBoxListaEFC;
        private SimpleButton btnLimpiar;
        private LabelControl labelControl1;
        private BarButtonItem VerificarbarButtonItem;
        private BarButtonItem CancelarbarButtonItem;
        private BarButtonItem ExcelbarButtonItem;
        private BarButtonItem HistorialDocumentosbarButtonItem;
        private BarButtonItem DigitalizadorbarButtonItem;
        private BarButtonItem EnviarxCorreobarButtonItem;
        private BarSubItem EstatusInvestigacionbarSubItem;
        private NotifyIcon VerificationNotifyIcon;
        private System.Windows.Forms.Timer timer1;
        private BarButtonItem DownloadBLbarButtonItem;
        private LabelControl FechaActuaizacionlabelControl;

        #region ***** INICIALIZA FORMA *****

        public xANP200211()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The order matters: CallBack and LoadingSplash must exist before any background work can
        /// report, and the combos and dates need their defaults before an automatic verification is
        /// clicked at the end.
        /// </summary>
        private void xANP201111_Load(object sender, EventArgs e)
        {
            // Cancel stays disabled until a verification actually starts.
            CancelarbarButtonItem.Enabled = false;

            FormNameBarStaticItem.Caption = string.Format("{0}", Name);
            Text = string.Format("{0} - {1}", Text, CONFIG.ProjectName);

            dateEdit1.Visible = false;
            dateEdit2.Visible = false;

            // The handler is attached before anything can be triggered below, so no progress or
            // end message from the background task is missed.
            CallBack = new CLS_BackgroundCallBack();
            CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);

            LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Ninguno);

            // In this mode the download button is clicked and the method ends, so combos, date
            // masks and the status submenu are not set up.
            if (ActualizarListasNegrasAutomatico)
            {
                DownloadBLbarButtonItem.PerformClick();
            }
            else
            {
                if (AutoVerify == AutoStart.No)
                {
                    InitData();
                }
                else
                {
                    CLS_Articulo69BAL _CLS_Articulo69 = new CLS_Articulo69BAL();
                    CLS_Articulo69B_BAL _CLS_Articulo69B = new CLS_Articulo69B_BAL();

                    // Automatic mode creates the dataset itself; dsVALIDATIONS must already be
                    // assigned before btnBuscar_Click_1 runs, because that method uses it without
                    // a null check.
                    dsVALIDATIONS = new DataSet("ARTICULO69");
                    dtBOLETINADOS = CurrentArticle == ArticleType.Articulo69 ? _CLS_Articulo69.CreateDefaultResultTableStructureArticulo69() : _CLS_Articulo69B.CreateDefaultResultTableStructureArticulo69B();
                    dtBOLETINADOS = CurrentArticle == ArticleType.Articulo69 ? _CLS_Articulo69.CreateDefaultResultTableStructureArticulo69() : _CLS_Articulo69B.CreateDefaultResultTableStructureArticulo69B();
                }
                getDateVerification();

                CLS_Articulo69BAL _CLS_Articulo69BAL;
                CLS_Articulo69B_BAL _CLS_Articulo69B_BAL;

                _CLS_Articulo69BAL = new CLS_Articulo69BAL();
                _CLS_Articulo69B_BAL = new CLS_Articulo69B_BAL();

                CargarCamposArticulo69AND69B();
                CargarComboFiltros();

                // Both filter combos start at index 0, the combination that makes
                // btnBuscar_Click_1 request the unfiltered list, and every date editor starts at
                // today.
                xtraTabControl1.SelectedTabPageIndex = 0;
                TipoFiltrocomboBoxEdit.SelectedIndex = 0;
                comboBoxEditOrigen.SelectedIndex = 0;
                dateEdit1.EditValue = DateTime.Now;
                dateEdit2.EditValue = DateTime.Now;
                dateEditFHAINI.EditValue = DateTime.Now;
                dateEditFHAFINAL.EditValue = DateTime.Now;
                comboBoxEditorigenindividual.SelectedIndex = 0;
                comboBoxEditTipoIndividual.SelectedIndex = 0;

                #region **** NEW MODIFICATION START ****

                // The yyyy-MM-dd mask matches the string format btnBuscar_Click_1 produces when it
                // converts the date editors for the filtered query.
                this.dateEditFHAFINAL.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                this.dateEditFHAFINAL.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                this.dateEditFHAFINAL.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEditFHAFINAL.Properties.EditFormat.FormatString = "yyyy-MM-dd";
                this.dateEditFHAFINAL.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEditFHAFINAL.Properties.Mask.EditMask = "yyyy-MM-dd";
                this.dateEditFHAINI.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                this.dateEditFHAINI.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEditFHAINI.Properties.EditFormat.FormatString = "yyyy-MM-dd";
                this.dateEditFHAINI.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEditFHAINI.Properties.Mask.EditMask = "yyyy-MM-dd";
                this.dateEdit1.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                this.dateEdit1.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEdit1.Properties.EditFormat.FormatString = "yyyy-MM-dd";
                this.dateEdit1.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEdit1.Properties.Mask.EditMask = "yyyy-MM-dd";
                this.dateEdit2.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
                this.dateEdit2.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEdit2.Properties.EditFormat.FormatString = "yyyy-MM-dd";
                this.dateEdit2.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.DateTime;
                this.dateEdit2.Properties.Mask.EditMask = "yyyy-MM-dd";

                // Builds one submenu button per status row; for example, a row with Estatus
                // "Abierto" and num_doc 3 yields a button captioned "Abierto" with Id 3, and
                // Convert.ToInt32 throws if num_doc is not numeric.
                dtEstatus = new CLS_EstatusInvestigacionBAL().ListaEstatusInvestigacion();
                foreach (DataRow item in dtEstatus.Rows)
                {
                    ButtonTEMP = new BarButtonItem(EstatusInvestigacionbarSubItem.Manager, item["Estatus"].ToString());
                    ButtonTEMP.Id = Convert.ToInt32(item["num_doc"]);
                    ButtonTEMP.ItemClick += ButtonTEMP_ItemClick;
                    EstatusInvestigacionbarSubItem.AddItem(ButtonTEMP);
                }
                //Se muestra el tipo de origen a filtrar
                comboBoxEditOrigen.SelectedIndex = (int)Origin;

                #endregion

                // Lets the form finish painting before an automatic Verify click starts the wait
                // form and the worker thread.
                Application.DoEvents();
                if (AutoVerify == AutoStart.Yes)
                {
                    VerificarbarButtonItem.PerformClick();
                }
            }
        }

        /// <summary>
        /// The step name is trimmed and upper-cased before matching, so " terminoProceso" is
        /// handled as TERMINOPROCESO; unknown steps are ignored.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            switch (e.Response.StepCustom.Trim().ToUpper())
            {
                case "MENSAJEALSPLASH":
                    LoadingSplash.SetDescription(e.Response.MssgGral);
                    break;
                case "TERMINOPROCESO":
                    // The splash is hidden before the message box so the box is not left behind
                    // it; in automatic mode the form closes instead of waiting for a click.
                    LoadingSplash.Hide();

                    if (AutoVerify == AutoStart.No)
                    {
                        MessageBox.Show(e.Response.MssgGral, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    else
                    {
                        this.Close();
                    }

                    break;
                case "ERRORENPROCESO":
                    // Errors follow the same pattern as completion: manual mode shows MssgError,
                    // automatic mode closes the form.
                    LoadingSplash.Hide();

                    if (AutoVerify == AutoStart.No)
                    {
                        MessageBox.Show(e.Response.MssgError);
                    }
                    else
                    {
                        this.Close();

                    }
                    break;
                default:
                    break;
            }
        }

        #endregion

        #region ***** VALIDACION TODOS LOS PROVEEDORES *****

        /// <summary>
        /// Starts one verification run: toggles the Verify and Cancel buttons, clears both grids,
        /// shows the wait form and hands the work to a new thread that timer1 watches.
        /// </summary>
        private void VerificarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            CancelarbarButtonItem.Enabled = true;
            VerificarbarButtonItem.Enabled = false;

            gridControl1.DataSource = null;
            gridControl2.DataSource = null;

            // ShowWaitForm is called only if the wait form is not already visible, so a second run
            // does not try to open it twice.
            if (!splashScreenManager1.IsSplashFormVisible)
            {
                splashScreenManager1.ShowWaitForm();
            }

            splashScreenManager1.SetWaitFormDescription("Por favor espere...");

            Application.DoEvents();
            try
            {
                // The timer is started before the thread, so polling is already active when the
                // worker sets its first counter.
                timer1.Enabled = true;
                timer1.Start();
                // The verification body runs on a separate thread, so its branch is chosen from
                // the tab and RFC list read here, when the button was clicked.
                // The worker never reports back directly; it only sets the counters and flags that
                // timer1 polls.
                bool esGeneral = xtraTabControl1.SelectedTabPage == xtraTabPage1;
                bool hayRFCs = !String.IsNullOrWhiteSpace(textBoxListaEFC.Text);
                EjecurarVerificacion = new ThreadStart(() =>
                {
                    //Boletinados
                    if (esGeneral)
                    {
                        //Consulta masiva para Boletinados
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            ValidateGeneralArticulo69();
                        }
                        else
                        {
                            ValidateGeneralArticulo69B();
                        } 
                    }
                    else //Individual
                    {
                        // The RFC list is checked for content only; with only whitespace the
                        // individual branch falls to the message below.
                        if(hayRFCs)
                        {
                            if (CurrentArticle == ArticleType.Articulo69)
                            {
                                ValidateIndividualArticulo69();
                            }
                            else
                            {
                                ValidateIndividualArticulo69B();
                            }
                        }
                        else
                        {
                            // This runs on the worker thread, so the message box is marshalled to
                            // the UI thread with Invoke, which blocks the worker until OK is
                            // clicked; the flags are set afterwards and timer1 then ends the run
                            // through the cancel path.
                            this.Invoke((MethodInvoker)(() => MessageBox.Show("No hay RFCs en la lista de Buscar RFCs", " Consultar", MessageBoxButtons.OK)));
                            CancelarVerificacion = true;
                            VerificacionFinalizada = true;
                        }
                    }
                });
                hilo1 = new Thread(EjecurarVerificacion);
                hilo1.Start();
                
            }
            catch (ThreadAbortException x)
            {
                // Only a ThreadAbortException raised while the thread is being created or started
                // reaches this handler; exceptions thrown inside the worker do not come back here.
                MessageBox.Show(string.Format("bbtnConsultar_ItemClick: {0}", x.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// A Windows Forms timer, so this runs on the UI thread and can update the wait form and
        /// grids directly while the worker only changes fields.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            try
            {
                // The general tab shows the running found count; the individual tab shows the
                // number of RFCs to check; neither updates the text until Total_Encontrado is
                // above zero.
                if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                {
                    if (Total_Encontrado > 0)
                    {
                        splashScreenManager1.SetWaitFormDescription("Procesando......" + Total_Encontrado.ToString());
                    }
                }
                else
                {
                    if (Total_Encontrado > 0)
                    {
                        splashScreenManager1.SetWaitFormDescription("Procesando " + Total_A_Verificar.ToString() + " RFCs.");
                    }
                }

                // Example: with Total_A_Verificar 5, Total_Encontrado 5 and VerificacionFinalizada
                // true the run ends; with both totals at 0 it ends only if CancelarVerificacion
                // and VerificacionFinalizada are both set, otherwise polling continues.
                if ((Total_Encontrado == Total_A_Verificar && Total_A_Verificar > 0 && VerificacionFinalizada) || (CancelarVerificacion && VerificacionFinalizada))
                {
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    // Verify is re-enabled here; the Cancel button's state is left as it was.
                    VerificarbarButtonItem.Enabled = true;

                    // Both tabs bind the same two tables; only the general tab closes the form in
                    // automatic mode, so an automatic individual run leaves it open.
                    if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                    {
                        gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        gridControl1.RefreshDataSource();

                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCExternos"];
                        gridControl2.RefreshDataSource();

                        if (AutoVerify == AutoStart.Yes)
                        {
                            this.Close();
                        }
                    }
                    else
                    {
                        gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                        gridControl1.RefreshDataSource();

                        gridControl2.DataSource = dsVALIDATIONS.Tables["RFCExternos"];
                        gridControl2.RefreshDataSource();
                    }
                    // The timer stops first, then the shared counters and flags are cleared so the
                    // next run starts from zero and is not seen as already finished.
                    timer1.Enabled = false;
                    timer1.Stop();

                    Total_Encontrado = 0;
                    Total_A_Verificar = 0;
                    VerificacionFinalizada = false;
                    CancelarVerificacion = false;
                    getDateVerification();

                    // The completion message is shown only when a user started the form manually.
                    if (AutoVerify == AutoStart.No)
                    {
                        MessageBox.Show("Proceso terminado correctamente.", "Informacón", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch { }
        }

        #endregion

        #region General

        /// <summary>
        /// Loads the RFC list for the general tab and binds it to gridControl1; gridControl2 is
        /// cleared and stays empty until the next verification.
        /// </summary>
        private void btnBuscar_Click_1(object sender, EventArgs e)
        {
            DataTable dtRFCs = new DataTable();

            CLS_Articulo69BAL _CLS_Articulo69BAL = new CLS_Articulo69BAL();
            CLS_Articulo69B_BAL _CLS_Articulo69B_BAL = new CLS_Articulo69B_BAL();

            gridControl2.DataSource = null;

            // Example: with TipoFiltrocomboBoxEdit at index 1 and comboBoxEditOrigen at 0, the
            // filtered overload is called with both combo texts and the two dates as yyyy-MM-dd
            // strings; only both at 0 gives the unfiltered list.
            if (TipoFiltrocomboBoxEdit.SelectedIndex == 0 && comboBoxEditOrigen.SelectedIndex == 0)
            {
                dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? _CLS_Articulo69BAL.GetListaRFC() : _CLS_Articulo69B_BAL.GetListaRFC();
            }
            else
            {
                // dateEdit1 and dateEdit2 are hidden by Load but still hold the values Load set,
                // so a filtered query uses those dates unless something else changes them.
                dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? _CLS_Articulo69BAL.GetListaRFC(Convert.ToDateTime(dateEdit1.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEdit2.EditValue).ToString("yyyy-MM-dd"), TipoFiltrocomboBoxEdit.Text, comboBoxEditOrigen.Text) : _CLS_Articulo69B_BAL.GetListaRFC(Convert.ToDateTime(dateEdit1.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEdit2.EditValue).ToString("yyyy-MM-dd"), TipoFiltrocomboBoxEdit.Text, comboBoxEditOrigen.Text);
            }

            // A DataSet cannot hold two tables with the same name, so the old "RFCInternos" is
            // removed before the new one is added.
            if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
            {
                dsVALIDATIONS.Tables.Remove("RFCInternos");
            }

            // The name is what timer1 and the lines below use to find this table inside
            // dsVALIDATIONS.
            dtRFCsInternos.TableName = "RFCInternos";
            dsVALIDATIONS.Tables.Add(dtRFCsInternos);

            if (ValidarDatatable == false)
            {
                ValidarDatatable = true;
            }

            gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
            gridControl1.RefreshDataSource();

            // Refreshes the verification date display after each search, as timer1 does after each
            // run.
            getDateVerification();
        }
        #endregion
    }
}
