/*
 * Loads a table of RFCs, optionally with related invoices, into a DataSet shown as a master-detail
 * grid, checks those RFCs against Articulo69 or Articulo69B on a worker thread, and exports the
 * grids to Excel. Load copies the form's fields into locals and passes them to LoadFormOnThread
 * through CLS_BackgroundCallBack. btnBuscar_Click rebuilds dsVALIDATIONS from dtRFCsInternos and
 * dtFACTURAS. bbtnConsultar_ItemClick starts hilo1, which runs either the list check for all RFCs
 * or the individual check, depending on the selected tab. Work on hilo1 reaches controls only
 * through BeginInvoke, and CurrentArticle picks the business-layer class at every step.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using System.Threading;
using LORVAVEX.EVRERA.Controls;
using DevExpress.XtraEditors.DXErrorProvider;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Columns;
using DevExpress.PivotGrid;
using ClosedXML.Excel;
using System.Drawing.Drawing2D;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.XtraTab;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP200111 : DevExpress.XtraEditors.XtraForm
    {
        /// <summary>
        /// Holds the "RFCInternos" table and, once btnBuscar_Click has run, the invoice table and
        /// the "Facturas" relation between them. gridControl1 is bound to its "RFCInternos" table,
        /// so replacing the tables here changes what the first grid shows.
        /// </summary>
        private DataSet dsVALIDATIONS;
        private DataTable dtBOLETINADOS;
        private DataTable dtBOLETINADOSIndividual;
        private DataTable dtFACTURAS;
        /// <summary>
        /// Stays false until btnBuscar_Click fills dsVALIDATIONS for the first time. After that it
        /// tells later calls to drop the existing "Facturas" relation before the tables are
        /// rebuilt.
        /// </summary>
        private bool ValidarDatatable = false;
        /// <summary>
        /// Chooses between the Articulo69 and Articulo69B paths, both when loading the RFC list and
        /// when running the verification thread.
        /// </summary>
        public xANP200111.ArticleType CurrentArticle { get; set; }
        /// <summary>
        /// When this is AutoStart.No, the list check ends with a message box that shows
        /// MensajeVerificacion. Any other value finishes without that box.
        /// </summary>
        public xANP200111.AutoStart AutoVerify { get; set; }
        public bool SendMail { get; set; }
        public xANP200111.OriginType Origin { get; set; }
        /// <summary>
        /// When this is Yes, btnBuscar_Click loads related invoices and links them to the RFC rows
        /// through the "Facturas" relation. Otherwise only the RFC table is related to nothing.
        /// </summary>
        public xANP200111.VerRelacionType VerRelacion { get; set; }
        private CLS_gMaestraSAT_BAL m_gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
        private LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
        private string OutputNameFormat = string.Empty;
        private string RFCProveedor = string.Empty;
        private string RFCProveedorIndividual = string.Empty;
        DataTable dtRFCsInternos;
        private string Lista_RFCs = string.Empty;
        /// <summary>
        /// Gets the text of textBoxListaEFC after each individual run, even when that text was
        /// empty and no check ran.
        /// </summary>
        private string ValidatedRFCsList = string.Empty;
        private string mensajeResultOK = string.Empty;
        private DataTable dtEstatus;
        private int IDSeleccionada = 0;
        private int IDSeleccionadaIndividual = 0;
        /// <summary>
        /// Built in code rather than in the designer. Its click handler maps a status caption to a
        /// row of dtEstatus.
        /// </summary>
        DevExpress.XtraBars.BarButtonItem ButtonTEMP = new DevExpress.XtraBars.BarButtonItem();
        private string RFC_Activo = string.Empty;
        public string PathLog = "Logs";
        public string FileName = "LogArt69_";
        /// <summary>
        /// Reset to an empty string on hilo1 before each individual check starts.
        /// </summary>
        private string LRFC_TMP = "";
        private string Fecha_VerificacionIndividual = "";
        private int ProveedoresSeleccionados = 0;
        private int ProveedoresSeleccionadosIndividual = 0;
        private bool CancelarVerificacion = false;
        private CLS_CompaniaInfo CompanyInfo;
        private Dictionary<string, List<string>> GridNewColumns = new Dictionary<string, List<string>>();
        /// <summary>
        /// Written by the list check on hilo1 and then shown on the UI thread through BeginInvoke.
        /// </summary>
        private string MensajeVerificacion;
        /// <summary>
        /// Built fresh on every Consultar click and captures that click's tab choice and RFC list
        /// text.
        /// </summary>
        private ThreadStart EjecurarVerificacion;
        private Thread hilo1;
        private int Total_A_Verificar = 0;
        private int Total_Encontrado = 0;
        /// <summary>
        /// Set to true on hilo1 when an individual run finds an empty RFC list.
        /// </summary>
        private bool VerificacionFinalizada = false;
        /// <summary>
        /// Its GralCallBack event is subscribed in Load before any work starts, so callbacks raised
        /// by LoadFormOnThread reach CallBack_GralCallBack.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash Splash;
        public xANP200111.TypeMail JustNew;

        private System.ComponentModel.IContainer components;
        internal DevExpress.Utils.ImageCollection LargeImage;
        private DevExpress.XtraTab.XtraTabControl xtraTabControl1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage1;
        private DevExpress.XtraTab.XtraTabPage xtraTabPage2;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridViewFacturas;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMarcar;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit4;
        private DevExpress.XtraGrid.Columns.GridColumn IDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn SeriegridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FoliogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaFacturaciongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaTimbradogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RFCEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn RazonSocialEmisorgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn UUIDgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn DescuentogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn TotalgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MonedagridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn VersiongridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FormaDePagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn MetodoDePagogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnID;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnRFC;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnRazonSocial;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private DevExpress.XtraGrid.Columns.GridColumn TipogridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMessage;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnPersona;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnInfoSATpresunto;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnInfoDOFpresunto;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnInfoDesvirtuaron;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnInfoDefinitivo;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaSATpresunto;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaDOFpresunto;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaSATdesvirtuaron;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaDOFdesvirtuaron;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaSATdefinitivo;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaDOFdefinitivo;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaInicial;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaPublicacion;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusInvestigaciongridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit3;
        private DevExpress.XtraEditors.PanelControl panelFiltro;
        private DevExpress.XtraEditors.ComboBoxEdit TipoFiltrocomboBoxEdit;
        private DevExpress.XtraEditors.SimpleButton btnBuscar;
        private DevExpress.XtraEditors.DateEdit dateEdit2;
        private DevExpress.XtraEditors.DateEdit dateEdit1;
        private DevExpress.XtraBars.Bar bar7;
        private DevExpress.XtraBars.Bar bar5;
        private DevExpress.XtraBars.Bar bar6;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private System.Windows.Forms.TextBox textBoxListaEFC;
        private DevExpress.XtraEditors.SimpleButton btnLimpiar;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraGrid.GridControl gridControl2;
        private DevExpress.XtraGrid.Views.Grid.GridView FacturasgridView;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnID2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnSerieSAT1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFolioSAT1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaFacturacionSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaTimbradoSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnRFC2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnRazonSocialEmisorSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnUUIDSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnDescuentoSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnTotalSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMonedaSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnVersionSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn FormaDePagoSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMetodoDePagoSAT2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn3;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn4;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnTipo;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMessage2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnPersona2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn5;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn6;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn7;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn8;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn9;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn10;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn11;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn12;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn13;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn14;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaPublicacion2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnFechaInicial2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnEstatusInvestigacion2;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreenManager1;
        private DevExpress.XtraBars.Bar bar9;
        private DevExpress.XtraBars.BarManager barManager1;
        private DevExpress.XtraBars.Bar bar1;
        private DevExpress.XtraBars.BarLargeButtonItem bbtnConsultar;
        private DevExpress.XtraBars.BarLargeButtonItem bbtnExportar;
        private DevExpress.XtraBars.BarLargeButtonItem bbEnviarMail;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItemVerXML;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItemDescargarXML;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItemVerPDF;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItemDescargarPDF;
        private DevExpress.XtraBars.BarSubItem EstInvestbarSubItem;
        private DevExpress.XtraBars.BarLargeButtonItem bbtnSalir;
        private DevExpress.XtraBars.Bar bar3;
        private DevExpress.XtraBars.BarStaticItem barStaticItem1;
        private DevExpress.XtraBars.BarStaticItem ProgramMessageBarStaticItem;
        private DevExpress.XtraBars.BarDockControl barDockControlTop;
        private DevExpress.XtraBars.BarDockControl barDockControlBottom;
        private DevExpress.XtraBars.BarDockControl barDockControlLeft;
        private DevExpress.XtraBars.BarDockControl barDockControlRight;
        private DevExpress.XtraBars.BarSubItem barSubItem1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnOrigen;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnOrigen1;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMarcar1;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckedComboBoxEdit repositoryItemCheckedComboBoxEdit1;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEditOrigen;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraEditors.PanelControl panelControl2;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEditorigenindividual;
        private DevExpress.XtraEditors.ComboBoxEdit comboBoxEditTipoIndividual;
        private DevExpress.XtraEditors.SimpleButton simpleButton1;
        private DevExpress.XtraEditors.DateEdit dateEditFHAFINAL;
        private DevExpress.XtraEditors.DateEdit dateEditFHAINI;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraGrid.Columns.GridColumn MarcarPrincipal;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEditMarcarPrincipal;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMarcarIndv;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEditMarcarIndividual;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnMarcarIndividual;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEditMarcarFactura;
        private DevExpress.XtraBars.BarButtonItem barButtonItem3;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItemCancelar;
        private System.Windows.Forms.Timer timer1;
        private DevExpress.XtraBars.BarStaticItem barStaticItemProyecto;
        private DevExpress.XtraEditors.LabelControl labelControlDateVerification;
        private DevExpress.XtraEditors.LabelControl labelControlTextVerification;
        private DevExpress.XtraGrid.Columns.GridColumn TypeOrigingridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn IsAuditaNetgridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit5;
        private DevExpress.XtraGrid.Columns.GridColumn IsGuardatagridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit6;
        private System.Windows.Forms.NotifyIcon VerificationNotifyIcon;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnIsAuditaNet;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit7;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnIsGuardata;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit8;
        private DevExpress.XtraBars.BarButtonItem DigitalizacionbarButtonItem;
        private DevExpress.XtraGrid.Columns.GridColumn AdjuntosgridColumn;
        private DevExpress.XtraBars.BarLargeButtonItem DigitalizacionbarLargeButtonItem;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit_Adjuntos;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumn1_Adjuntos;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit repositoryItemCheckEdit_Adjuntos_ind;
        private DevExpress.XtraBars.BarLargeButtonItem VisualizarbarLargeButton;
        private DevExpress.XtraBars.BarButtonItem barButtonItem4;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItem1;
        private DevExpress.XtraGrid.Columns.GridColumn EstatusGridColumn;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit IsCanceledRepositoryItemCheckEdit;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit EstatusItemCheckEdit9;
        private DevExpress.XtraGrid.Columns.GridColumn gridColumnEstatus;
        private DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit EstatusGDItemCheckEdit;
        private DevExpress.XtraGrid.Columns.GridColumn TipoComprobanteGridColum;
        private DevExpress.XtraBars.BarButtonItem barButtonItem5;
        private DevExpress.XtraBars.BarButtonItem barButtonItem6;
        private DevExpress.XtraBars.BarLargeButtonItem FacturasRelacionadasbarLargeButtonItem;
        private DevExpress.XtraBars.BarLargeButtonItem barLargeButtonItem2;
        private DevExpress.XtraGrid.Columns.GridColumn FechaListaSATgridColumn;
        private DevExpress.XtraGrid.Columns.GridColumn FechaActualizacionListagridColumn;
        public DevExpress.XtraGrid.Views.Grid.GridView RFCSgridView;
        private DevExpress.XtraBars.BarButtonItem ExportPDFbarButtonItem;
        public DevExpress.XtraGrid.Views.Grid.GridView gridViewBoletinados;
        private DevExpress.XtraBars.BarLargeButtonItem VerAcuseVerifbarLargeButtonItem;
        private DevExpress.XtraBars.BarButtonItem HistorialButton;


        public xANP200111()
        {
            InitializeComponent();
        }

        private void xANP200111_Load(object sender, EventArgs e)
        {
            // Cancelar only becomes usable once bbtnConsultar_ItemClick starts a verification
            // thread.
            barLargeButtonItemCancelar.Enabled = false;
            barStaticItemProyecto.Caption = CONFIG.ProjectName;
            // The filtered query in btnBuscar_Click still reads these two date editors, even
            // though they are hidden here.
            dateEdit1.Visible = false;
            dateEdit2.Visible = false;
            mensajeResultOK = "RFC sin incidencias";
            try
            {
                // PDF export starts enabled only if the second tab is already the selected one
                // when the form loads.
                if (xtraTabControl1.SelectedTabPage == this.xtraTabPage2)
                    ExportPDFbarButtonItem.Enabled = true;
                else
                    ExportPDFbarButtonItem.Enabled = false;

                CallBack = new CLS_BackgroundCallBack();
                Splash = new CTRL_LoadingSplash(this);
                CallBack.GralCallBack += CallBack_GralCallBack;
                // The fields are copied into locals so the lambda captures their values at this
                // moment. If btnBuscar_Click later assigns new tables to the fields,
                // LoadFormOnThread still works with these references. The DataTable and DataSet
                // objects themselves are shared, not copied.
                bool _ValidarDatatable = ValidarDatatable;
                AutoStart _AutoVerify = AutoVerify;
                DataTable _dtRFCsInternos = dtRFCsInternos;
                DataSet _dsVALIDATIONS = dsVALIDATIONS;
                DataTable _dtBOLETINADOS = dtBOLETINADOS;
                DataTable _dtFACTURAS = dtFACTURAS;

                DataTable _dtEstatus = dtEstatus;
                // The thread built here is handed to CallBack.RunMethod. An exception thrown
                // inside LoadFormOnThread on that thread does not reach the catch below, which
                // covers only the setup done on the UI thread.
                CallBack.RunMethod(new Thread(() => { LoadFormOnThread(_ValidarDatatable, _AutoVerify, _dtRFCsInternos, _dsVALIDATIONS, _dtBOLETINADOS, _dtFACTURAS, _dtEstatus); }));
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void xANP200111_SizeChanged(object sender, EventArgs e)
        {
            Console.WriteLine("Changed...");

            // Minimizing hides the form entirely, and returning to Normal shows it again. A
            // Maximized state falls through both branches and changes nothing.
            if (this.WindowState == FormWindowState.Minimized)
            {
                Hide();
            }
            else if (this.WindowState == FormWindowState.Normal)
            {
                Show();
            }
        }

        private void xANP200111_Resize(object sender, EventArgs e)
        {
            Console.WriteLine("Changed...");

            // Same check as in the SizeChanged handler, so both handlers may call Hide or Show for
            // a single window-state change.
            if (this.WindowState == FormWindowState.Minimized)
            {
                Hide();
            }
            else if (this.WindowState == FormWindowState.Normal)
            {
                Show();
            }
        }

        private void bbtnSalir_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            this.Close();
        }

        private void bbtnConsultar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Consultar is disabled so a second click cannot start another hilo1 while one is
            // running. In the code shown it is enabled again only on the empty-list path inside
            // the thread.
            barLargeButtonItemCancelar.Enabled = true;
            bbtnConsultar.Enabled = false;
            // Both grids are unbound before the thread starts, so no stale rows remain visible
            // while the check runs.
            gridControl1.DataSource = null;
            gridControl2.DataSource = null;

            // ShowWaitForm is called only when no wait form is up, so a form left open by an
            // earlier run is reused rather than shown twice.
            if (!splashScreenManager1.IsSplashFormVisible)
            {
                splashScreenManager1.ShowWaitForm();
            }
            splashScreenManager1.SetWaitFormCaption("Por favor espere...");

            // Lets the wait form paint before the thread is created.
            Application.DoEvents();
            try
            {
                CLS_Articulo69BAL m_CLS_Articulo69_BAL = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL m_CLS_Articulo69B_BAL = new CLS_Articulo69B_BAL();
                // The timer starts together with the verification thread.
                timer1.Enabled = true;
                timer1.Start();

                // This delegate runs on hilo1, not on the UI thread. The selected tab and the ID
                // list are read here on the UI thread, and message boxes and bar buttons are
                // posted back to the UI thread with BeginInvoke.
                bool esTabGeneral = xtraTabControl1.SelectedTabPage == this.xtraTabPage1;
                string listaEFC = textBoxListaEFC.Text;
                EjecurarVerificacion = delegate
                {
                    // The first tab runs the list check for the loaded RFCs. Any other tab runs
                    // the individual check, which needs a non-empty text list.
                    if (esTabGeneral)
                    {
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            ValidateGeneralArticulo69ByList();
                        }
                        else
                        {
                            ValidateGeneralArticulo69BByList();
                        }
                        // Automatic runs finish without a blocking message box. Only a run with
                        // AutoVerify set to No shows the result.
                        if (AutoVerify == AutoStart.No)
                        {
                            this.BeginInvoke((MethodInvoker)delegate
                            {
                                MessageBox.Show(MensajeVerificacion, " Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            });
                        }
                    }
                    else
                    {
                        // Tests the text captured on the UI thread at click time, not the live
                        // text box, because this code runs on hilo1.
                        if (!string.IsNullOrEmpty(listaEFC))
                        {
                            LRFC_TMP = "";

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
                            // With an empty list no check runs. The flag is set, the wait form is
                            // closed and Consultar is enabled again, all through the UI thread.
                            VerificacionFinalizada = true;
                            this.BeginInvoke((MethodInvoker)delegate
                            {
                                if (splashScreenManager1.IsSplashFormVisible)
                                {
                                    splashScreenManager1.CloseWaitForm();
                                }
                                bbtnConsultar.Enabled = true;
                                MessageBox.Show("No hay RFCs en la lista de Buscar RFCs", " Consultar", MessageBoxButtons.OK, MessageBoxIcon.None);
                            });
                        }
                        // Runs after both branches, so the stored list and the enabled acuse
                        // button reflect this click even when the list was empty.
                        ValidatedRFCsList = listaEFC;
                        this.BeginInvoke((MethodInvoker)delegate { VerAcuseVerifbarLargeButtonItem.Enabled = true; });
                    }
                };
                // A new Thread is a foreground thread by default, so hilo1 keeps the process
                // running until the delegate returns.
                hilo1 = new System.Threading.Thread(EjecurarVerificacion);
                hilo1.Start();
            }
            catch (ThreadAbortException ex)
            {
                MessageBox.Show(String.Format("bbtnConsultar_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {

                // This runs as soon as the thread has been started, not when it finishes. Cancelar
                // stays enabled while the verification thread is still running.
                if (hilo1 == null || !hilo1.IsAlive)
                {
                    barLargeButtonItemCancelar.Enabled = false;
                }
            }
        }

        private void btnBuscar_Click(object sender, EventArgs e)
        {
            // Unlike Consultar, this handler shows the wait form without first checking whether it
            // is already visible.
            splashScreenManager1.ShowWaitForm();
            splashScreenManager1.SetWaitFormCaption("Por favor espere un momento");
            splashScreenManager1.SetWaitFormDescription("Obteniendo Información del Proveedor...");

            try
            {
                CLS_Articulo69BAL m_CLS_Articulo69_BAL = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL m_CLS_Articulo69B_BAL = new CLS_Articulo69B_BAL();

                gridControl1.DataSource = null;
                gridControl2.DataSource = null;

                // When both combo boxes are on their first entry, the whole RFC list is requested
                // with no filter. Any other combination sends the two dates, the filter text and
                // the origin text.
                if (this.TipoFiltrocomboBoxEdit.SelectedIndex == 0 && this.comboBoxEditOrigen.SelectedIndex == 0)
                {
                    if (CurrentArticle == ArticleType.Articulo69)
                        dtRFCsInternos = m_CLS_Articulo69_BAL.GetListaRFC();
                    else
                        dtRFCsInternos = m_CLS_Articulo69B_BAL.GetListaRFC();
                }
                else
                {
                    // Each date is sent as "yyyy-MM-dd". An editor with a null EditValue goes
                    // through Convert.ToDateTime as DateTime.MinValue and is sent as "0001-01-01".
                    if (CurrentArticle == ArticleType.Articulo69)
                        dtRFCsInternos = m_CLS_Articulo69_BAL.GetListaRFC(
                            Convert.ToDateTime(dateEdit1.EditValue).ToString("yyyy-MM-dd"),
                            Convert.ToDateTime(dateEdit2.EditValue).ToString("yyyy-MM-dd"),
                            TipoFiltrocomboBoxEdit.Text,
                            comboBoxEditOrigen.Text);

                    else
                        dtRFCsInternos = m_CLS_Articulo69B_BAL.GetListaRFC(Convert.ToDateTime(dateEdit1.EditValue).ToString("yyyy-MM-dd"),
                            Convert.ToDateTime(dateEdit2.EditValue).ToString("yyyy-MM-dd"),
                            TipoFiltrocomboBoxEdit.Text,
                            comboBoxEditOrigen.Text);
                }

                // Runs on every load, including when the query returns an empty table.
                FindExtraColumns(dtRFCsInternos);

                // Invoices are fetched only when at least one RFC came back and VerRelacion is
                // Yes. If that test fails, dtFACTURAS keeps whatever it held before.
                if (dtRFCsInternos != null && dtRFCsInternos.Rows.Count > 0 && VerRelacion == xANP200111.VerRelacionType.Yes)
                {
                    int origen;
                    // The article choice becomes a number for the invoice query: 0 for Articulo69
                    // and 1 for Articulo69B. The call itself always goes through the Articulo69
                    // business object.
                    if (CurrentArticle == ArticleType.Articulo69)
                        origen = 0;
                    else
                        origen = 1;

                    // The combo box index is passed here, not its text as in the RFC query above.
                    dtFACTURAS = m_CLS_Articulo69_BAL.GetRelatedInvoicesCallBack(origen, comboBoxEditOrigen.SelectedIndex, false);
                    // Gives the table the name the DataSet will know it by.
                    dtFACTURAS.TableName = "Facturas";
                }

                if (ValidarDatatable == true)
                {
                    // The old relation is removed first, so the relation of the same name added
                    // below does not collide with it. DataRelationCollection.Add rejects a
                    // duplicate name.
                    if (dsVALIDATIONS.Relations.Contains("Facturas"))
                    {
                        dsVALIDATIONS.Relations.Remove("Facturas");
                    }

                    dsVALIDATIONS.Tables.Clear();

                    dtRFCsInternos.TableName = "RFCInternos";
                    dsVALIDATIONS.Tables.Add(dtRFCsInternos);

                    // dtFACTURAS must be non-null at this point, because DataTableCollection.Add
                    // does not accept null. Such a failure lands in the catch below, which closes
                    // the wait form and shows a message.
                    dsVALIDATIONS.Tables.Add(dtFACTURAS);
                }
                else
                {
                    // First fill of the DataSet. Setting the flag makes every later search drop
                    // the relation before rebuilding the tables.
                    dtRFCsInternos.TableName = "RFCInternos";
                    dsVALIDATIONS.Tables.Clear();
                    dsVALIDATIONS.Tables.Add(dtRFCsInternos);
                    dsVALIDATIONS.Tables.Add(dtFACTURAS);
                    ValidarDatatable = true;
                }

                if(VerRelacion == xANP200111.VerRelacionType.Yes)
                {
                    // Links each RFC row to the invoice rows with the same RFC value. The false
                    // argument creates no unique or foreign-key constraint, so duplicate RFCs in
                    // the parent table and invoices whose RFC has no parent row are both accepted.
                    DataRelation relation1 = new DataRelation("Facturas", dtRFCsInternos.Columns["RFC"], dtFACTURAS.Columns["RFC"], false);
                    dsVALIDATIONS.Relations.Add(relation1);
                }

                // Only the parent table is bound. The invoices are reached through the "Facturas"
                // relation as a detail level of each RFC row.
                gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
                gridControl1.RefreshDataSource();
                getDateVerification();

                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
            catch (Exception ex)
            {
                // The wait form is closed before the message box, so the box is not hidden behind
                // it.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
                MessageBox.Show("Error al Guardar archivo de excel.", "Exportar a Excel", MessageBoxButtons.OK);
            }
        }

        private void bbtnExportar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // The empty-grid check uses the main view of whichever tab is visible. The export
                // below uses that same tab's views and grid control.
                if (xtraTabControl1.SelectedTabPage == this.xtraTabPage1)
                {
                    if (gridViewBoletinados.RowCount == 0)
                    {
                        MessageBox.Show("El GridControl esta Vacio.", "Exportar a Excel", MessageBoxButtons.OK);
                        return;
                    }
                }
                else
                {
                    if (RFCSgridView.RowCount == 0)
                    {
                        MessageBox.Show("El GridControl esta Vacio.", "Exportar a Excel", MessageBoxButtons.OK);
                        return;
                    }
                }

                // The using block disposes the dialog once the export returns.
                using (SaveFileDialog saveFileDialog1 = new SaveFileDialog())
                {
                    saveFileDialog1.Filter = "Excel (.xlsx)|*.xlsx";
                    // Any result other than Cancel goes on to export to the chosen path.
                    if (saveFileDialog1.ShowDialog() != DialogResult.Cancel)
                    {
                        if (xtraTabControl1.SelectedTabPage == this.xtraTabPage1)
                            ExportToExcel(saveFileDialog1.FileName, gridViewBoletinados, gridViewFacturas, gridControl1, false, true);
                        else
                            ExportToExcel(saveFileDialog1.FileName, RFCSgridView, FacturasgridView, gridControl2, false, true);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error al Guardar archivo de excel.", "Exportar a Excel", MessageBoxButtons.OK);
            }

        }

        private void ButtonTEMP_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            CLS_EstatusInvestigacionBAL m_CLS_EI_BAL = new CLS_EstatusInvestigacionBAL();
            // dtEstatus must already be loaded before a status button is clicked. The clicked
            // caption is matched against the Estatus column, and only the first matching row is
            // used.
            foreach (DataRow dr in dtEstatus.Rows)
            {
                if (e.Item.Caption == dr["Estatus"].ToString())
                {
                    // The "Remover Estatus" entry is sent to ActualizarEstatus as an empty string,
                    // and every other status is sent as its own text. A caption with no matching
                    // row changes nothing.
                    string _Value = string.Equals(dr["Estatus"].ToString(), "Remover Estatus") ? string.Empty : dr["Estatus"].ToString();
                    ActualizarEstatus(_Value);
                    break;
                }
            }
        }

    }
}
