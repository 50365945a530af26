/*
 * Windows Forms screen that compares RFCs against the SAT lists for Article 69 or Article 69-B,
 * choosing the matching business-layer class from CurrentArticle at each step. Load prepares the
 * result structures and offers to refresh the black lists when either list was not verified today.
 * It then fills the combos and date editors and builds one research-status menu button per status
 * row. When AutoVerify is set, Load ends by pressing Consultar itself. The filter panel's search
 * puts an internal RFC list into the shared dsVALIDATIONS DataSet and binds it to the first grid.
 * Consultar runs the general or individual validation on a separate thread, based on the tab
 * active at the click, while export writes the active tab's views to an .xls file.
 */
using System;
using System.Data;
using System.Threading;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms.Articulo69
{
    public partial class xANP201111 : XtraForm
    {
        /// <summary>
        /// DataSet shared by the search and the grids; tables in it are reached by name, and the
        /// filter search keeps exactly one table called "RFCInternos" in it by removing any earlier
        /// one before adding the new list.
        /// </summary>
        DataSet dsVALIDATIONS;
        /// <summary>
        /// Result table for the general check; on the auto-verify path of Load its column structure
        /// comes from the Article 69 or 69-B business class, chosen by CurrentArticle.
        /// </summary>
        DataTable dtBOLETINADOS;
        DataTable dtBOLETINADOSIndividual;
        /// <summary>
        /// Turns true on the first filter-panel search; later searches leave it true.
        /// </summary>
        private Boolean ValidarDatatable = false;
        /// <summary>
        /// Internal RFC list from the latest btnBuscar call; it is renamed "RFCInternos" and added
        /// to dsVALIDATIONS, so from then on it belongs to that DataSet.
        /// </summary>
        DataTable dtRFCsInternos;
        /// <summary>
        /// Research-status rows loaded in Load; each row's "Estatus" text becomes a menu caption,
        /// and ButtonTEMP_ItemClick matches captions back against these same rows, so the table has
        /// to stay filled while the menu is in use.
        /// </summary>
        DataTable dtEstatus;
        int IDSeleccionada;
        int IDSeleccionadaIndividual;
        int ProveedoresSeleccionados = 0;
        int ProveedoresSeleccionadosIndividual = 0;
        private Boolean CancelarVerificacion = false;
        CLS_gMaestraSAT_BAL m_gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
        CLS_gMaestraBAL m_gMaestraBAL = new CLS_gMaestraBAL();
       
        CLS_CompaniaInfo CompanyInfo;
        string OutputNameFormat = string.Empty;
        string RFCProveedor = string.Empty;
        string RFCProveedorIndividual = string.Empty;
        string RFC_Activo = string.Empty;

        /// <summary>
        /// Delegate for one verification run, rebuilt on every Consultar click so it captures that
        /// click's tab choice and RFC list text.
        /// </summary>
        ThreadStart EjecurarVerificacion;
        /// <summary>
        /// Worker thread of the latest Consultar click; each click replaces this reference with a
        /// new thread.
        /// </summary>
        System.Threading.Thread hilo1;
        /// <summary>
        /// Reused as the loop variable when Load builds the status buttons, so afterwards it refers
        /// to the last button created; the instance made here is overwritten by the first status
        /// row.
        /// </summary>
        private BarButtonItem ButtonTEMP = new BarButtonItem();
        int Total_A_Verificar;
        int Total_Encontrado;
        private bool VerificacionFinalizada = false;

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
        private DevExpress.XtraGrid.Views.Grid.GridView gridViewBoletinados;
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
        private DevExpress.XtraGrid.Views.Grid.GridView RFCSgridView;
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


        /// <summary>
        /// Read by Load, Consultar and the filter search to pick between the Article 69 and 69-B
        /// business classes; in the consult thread any value other than Articulo69 takes the 69-B
        /// path. It has to be set before the form loads.
        /// </summary>
        public ArticleType CurrentArticle { get; set; }
        /// <summary>
        /// With AutoStart.Yes, Load skips InitData, builds empty result structures and finishes by
        /// clicking Consultar; with AutoStart.No it calls InitData and waits for the user.
        /// </summary>
        public AutoStart AutoVerify { get; set; }
        /// <summary>
        /// Cast to int and used as the selected index of comboBoxEditOrigen near the end of Load,
        /// so the enum's numeric values must line up with that combo's item order; a value of 1,
        /// for instance, selects the second item.
        /// </summary>
        public OriginType Origin { get; set; }

        public xANP201111()
        {
            // Only creates the designer controls; everything that reads CurrentArticle, AutoVerify
            // or Origin waits for Load, so callers can set those properties between construction
            // and showing the form.
            InitializeComponent();
        }

        private void xANP201111_Load(object sender, EventArgs e)
        {

            // Cancel stays disabled until a consult starts; bbtnConsultar_ItemClick turns it on
            // together with disabling itself.
            barLargeButtonItemCancelar.Enabled = false;
            barStaticItemProyecto.Caption = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName;
            // The two filter date editors are hidden, yet btnBuscar still reads them whenever a
            // filter is chosen, which is why they still get today's date and the yyyy-MM-dd format
            // further down.
            dateEdit1.Visible = false;
            dateEdit2.Visible = false;

            if (AutoVerify == AutoStart.No)
            {
                InitData();
            }
            else
            {
                // On the auto-verify path the DataSet and result table are built here, so the
                // consult fired at the end of Load has a structure to fill without going through
                // InitData.
                CLS_Articulo69BAL bal1 = new CLS_Articulo69BAL();
                CLS_Articulo69B_BAL bal2 = new CLS_Articulo69B_BAL();
                dsVALIDATIONS = new DataSet("ARTICULO69");
                dtBOLETINADOS = CurrentArticle == ArticleType.Articulo69 ? bal1.CreateDefaultResultTableStructureArticulo69() : bal2.CreateDefaultResultTableStructureArticulo69B();
                dtBOLETINADOS = CurrentArticle == ArticleType.Articulo69 ? bal1.CreateDefaultResultTableStructureArticulo69() : bal2.CreateDefaultResultTableStructureArticulo69B();
            }

            getDateVerification();
            CLS_Articulo69BAL Art69 = new CLS_Articulo69BAL();
            CLS_Articulo69B_BAL Art69B = new CLS_Articulo69B_BAL();

            // The prompt appears when either the Article 69 or the 69-B list has not been verified
            // today; answering No leaves the lists as they are and loading carries on.
            if (!Art69.isVerifiedToday() || !Art69B.isVerifiedToday())
            {
                if (MessageBox.Show("Las listas negras no se han actualizado el dia de hoy. ¿Desea correr el proceso?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == System.Windows.Forms.DialogResult.Yes)
                {
                    ExecUpdateBlackLists();
                }
            }

            CargarCamposArticulo69AND69B();

            CargarComboFiltros();

            xtraTabControl1.SelectedTabPageIndex = 0;

            // Index 0 on both filter combos is the case btnBuscar treats as unfiltered, although
            // comboBoxEditOrigen is set again from Origin a few steps later, which overrides this
            // default.
            TipoFiltrocomboBoxEdit.SelectedIndex = 0;
            comboBoxEditOrigen.SelectedIndex = 0;

            // All four date editors start at the current date and time; btnBuscar reduces
            // dateEdit1 and dateEdit2 to a yyyy-MM-dd string, so their time part never reaches the
            // query.
            dateEdit1.EditValue = DateTime.Now;
            dateEdit2.EditValue = DateTime.Now;
            dateEditFHAINI.EditValue = DateTime.Now;
            dateEditFHAFINAL.EditValue = DateTime.Now;

            comboBoxEditorigenindividual.SelectedIndex = 0;
            comboBoxEditTipoIndividual.SelectedIndex = 0;

            // Display, edit and mask formats all use yyyy-MM-dd, so what the user types, what the
            // editor shows and what the search sends share one date shape.
            dateEditFHAFINAL.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
            dateEditFHAFINAL.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
            dateEditFHAFINAL.Properties.DisplayFormat.FormatType = FormatType.DateTime;
            dateEditFHAFINAL.Properties.EditFormat.FormatString = "yyyy-MM-dd";
            dateEditFHAFINAL.Properties.EditFormat.FormatType = FormatType.DateTime;
            dateEditFHAFINAL.Properties.Mask.EditMask = @"yyyy-MM-dd";

            dateEditFHAINI.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
            dateEditFHAINI.Properties.DisplayFormat.FormatType = FormatType.DateTime;
            dateEditFHAINI.Properties.EditFormat.FormatString = "yyyy-MM-dd";
            dateEditFHAINI.Properties.EditFormat.FormatType = FormatType.DateTime;
            dateEditFHAINI.Properties.Mask.EditMask = @"yyyy-MM-dd";

            dateEdit1.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
            dateEdit1.Properties.DisplayFormat.FormatType = FormatType.DateTime;
            dateEdit1.Properties.EditFormat.FormatString = "yyyy-MM-dd";
            dateEdit1.Properties.EditFormat.FormatType = FormatType.DateTime;
            dateEdit1.Properties.Mask.EditMask = @"yyyy-MM-dd";

            dateEdit2.Properties.DisplayFormat.FormatString = "yyyy-MM-dd";
            dateEdit2.Properties.DisplayFormat.FormatType = FormatType.DateTime;
            dateEdit2.Properties.EditFormat.FormatString = "yyyy-MM-dd";
            dateEdit2.Properties.EditFormat.FormatType = FormatType.DateTime;
            dateEdit2.Properties.Mask.EditMask = @"yyyy-MM-dd";

            CLS_EstatusInvestigacionBAL estatus = new CLS_EstatusInvestigacionBAL();
            dtEstatus = estatus.ListaEstatusInvestigacion();

            // One bar button per status row: caption from "Estatus", Id from "num_doc", all wired
            // to ButtonTEMP_ItemClick and added under EstInvestbarSubItem. Convert.ToInt32 throws
            // if num_doc holds DBNull or non-numeric text, and an empty table leaves the submenu
            // empty.
            foreach (DataRow dr in dtEstatus.Rows)
            {
                ButtonTEMP = new DevExpress.XtraBars.BarButtonItem(bar1.Manager, dr["Estatus"].ToString());
                ButtonTEMP.Id = Convert.ToInt32(dr["num_doc"]);
                ButtonTEMP.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(ButtonTEMP_ItemClick);
                EstInvestbarSubItem.AddItem(ButtonTEMP);
            }
            // Runs after the index-0 default set earlier, so the caller's Origin decides the
            // origin filter the form opens with.
            comboBoxEditOrigen.SelectedIndex = (int)Origin;
            // DoEvents lets pending window messages, such as the first paint of the form and its
            // combos, be handled before an automatic consult starts.
            System.Windows.Forms.Application.DoEvents();
            if (AutoVerify == AutoStart.Yes)
            {
                // PerformClick raises the button's ItemClick, so the automatic run takes the same
                // path as a user click, including the wait form, the timer and the worker thread.
                bbtnConsultar.PerformClick();
            }
        }

        #region Metodos Barlarge
        private void bbtnSalir_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            Close();
        }
        /// <summary>
        /// Comparación de RFC con las listas SAT
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void bbtnConsultar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Swapping the two button states keeps a second consult from starting while a worker
            // thread runs and gives the user the cancel option.
            barLargeButtonItemCancelar.Enabled = true;
            bbtnConsultar.Enabled = false;

            // Both grids are unbound before the worker starts, so the previous results are not
            // left on screen while new ones are being built.
            gridControl1.DataSource = null;
            gridControl2.DataSource = null;

            // The guard avoids asking for a second wait form while one is already showing.
            if (!(splashScreenManager1.IsSplashFormVisible))
            {
                splashScreenManager1.ShowWaitForm();
            }
            splashScreenManager1.SetWaitFormCaption("Por favor espere...");
            // DoEvents gives the wait form a chance to paint before the thread is created.
            Application.DoEvents();

            try
            {
                // timer1 is a WinForms timer, so its Tick events run on the UI thread while the
                // worker thread does the checking.
                timer1.Enabled = true;
                timer1.Start();
                // The verification body runs on a separate thread, so the selected tab and
                // textBoxListaEFC.Text are read here on the UI thread, and its MessageBox is
                // marshalled back. These are WinForms controls owned by the UI thread,
                // so any new work in this lambda that touches controls has to be marshalled back
                // with Invoke or BeginInvoke.
                bool esTabGeneral = xtraTabControl1.SelectedTabPage == xtraTabPage1;
                string listaEFC = textBoxListaEFC.Text;
                EjecurarVerificacion = new ThreadStart(() => 
                {
                    // The branch uses the values captured above: on the general tab with
                    // Articulo69 it runs ValidateGeneralArticulo69 and returns, and any other
                    // article value falls through to the 69-B variant. On the other tab an empty
                    // RFC list runs no validation at all and only shows a message.
                    if (esTabGeneral)
                    {
                        if (CurrentArticle == ArticleType.Articulo69)
                        {
                            ValidateGeneralArticulo69();
                            return;
                        }
                        ValidateGeneralArticulo69B();
                    }
                    else
                    {
                        if (!string.IsNullOrEmpty(listaEFC))
                        {
                            if (CurrentArticle == ArticleType.Articulo69)
                            {
                                ValidateIndividualArticulo69();
                                return;
                            }
                            ValidateIndividualArticulo69B();
                        }
                        else
                        {
                            // BeginInvoke posts the message box to the UI thread, and the worker
                            // does not wait for the user to close it.
                            this.BeginInvoke(new Action(() => MessageBox.Show("No hay RFCs en la lista de Buscar RFCs", " Consultar", MessageBoxButtons.OK)));
                        }
                    }
                });
                // The thread is created with default settings, so it is a foreground thread and
                // the process stays alive until it finishes, even if the form closes first.
                hilo1 = new System.Threading.Thread(EjecurarVerificacion);
                hilo1.Start();
            }
            catch (System.Threading.ThreadAbortException ex)
            {
                MessageBox.Show(string.Format("bbtnConsultar_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        #endregion

        #region Metodos Panel Filtro
        /// <summary>
        /// Boton Buscar en Panel Filtro.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnBuscar_Click(object sender, EventArgs e)
        {
            CLS_Articulo69BAL m_Articulo69 = new CLS_Articulo69BAL();
            CLS_Articulo69B_BAL m_Articulo69B = new CLS_Articulo69B_BAL();
            // The second grid is cleared so individual results from an earlier consult are not
            // shown beside a freshly loaded list.
            gridControl2.DataSource = null;

            // Only the pair "both combos at index 0" loads the full list. Any other combination,
            // for example filter type at index 0 with origin at index 1, passes both hidden dates
            // as yyyy-MM-dd strings plus the two combos' display texts to the filtered
            // GetListaRFC.
            if ((TipoFiltrocomboBoxEdit.SelectedIndex == 0) && (comboBoxEditOrigen.SelectedIndex == 0))
            {
                dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? m_Articulo69.GetListaRFC() : m_Articulo69B.GetListaRFC();
            }
            else
            {
                dtRFCsInternos = CurrentArticle == ArticleType.Articulo69 ? m_Articulo69.GetListaRFC(Convert.ToDateTime(dateEdit1.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEdit2.EditValue).ToString("yyyy-MM-dd"), TipoFiltrocomboBoxEdit.Text, comboBoxEditOrigen.Text) : m_Articulo69B.GetListaRFC(Convert.ToDateTime(dateEdit1.EditValue).ToString("yyyy-MM-dd"), Convert.ToDateTime(dateEdit2.EditValue).ToString("yyyy-MM-dd"), TipoFiltrocomboBoxEdit.Text, comboBoxEditOrigen.Text);
            }       

            // The old table is removed first because a DataSet rejects a second table with the
            // same name. This needs dsVALIDATIONS to exist already; if it is null, this line
            // throws a NullReferenceException.
            if (dsVALIDATIONS.Tables.Contains("RFCInternos"))
            {
                dsVALIDATIONS.Tables.Remove("RFCInternos");
            }

            // The grid binding and later lookups go through the name "RFCInternos", so the
            // returned table is renamed whatever name it came back with.
            dtRFCsInternos.TableName = "RFCInternos";
            dsVALIDATIONS.Tables.Add(dtRFCsInternos);

            if (ValidarDatatable == false)
            {
                ValidarDatatable = true;
            }

            gridControl1.DataSource = dsVALIDATIONS.Tables["RFCInternos"];
            // RefreshDataSource makes the grid re-read the rows of the newly bound table.
            gridControl1.RefreshDataSource();
            getDateVerification();
        }

        #endregion

        #region Metodos de Barlarge


        /// <summary>
        /// Exports only when the active tab's master view has rows. The general tab exports
        /// gridViewBoletinados with gridViewFacturas from gridControl1, the other tab RFCSgridView
        /// with FacturasgridView from gridControl2. Any exception from the dialog or from
        /// ExportToExcel ends in one generic message without the exception's details.
        /// </summary>
        private void bbtnExportar_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
                try
                {
                    if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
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

                    using (SaveFileDialog sfdLoad = new SaveFileDialog())
                    {
                        // The filter offers only the .xls extension, so the chosen file name
                        // normally ends in .xls.
                        sfdLoad.Filter = "Excel (2010) (.xls)|*.xls";

                        // Any result other than Cancel goes on to export; SaveFileDialog by
                        // default asks before overwriting an existing file, so a confirmed name
                        // may replace that file.
                        if (sfdLoad.ShowDialog() != DialogResult.Cancel)
                        {

                            if (xtraTabControl1.SelectedTabPage == xtraTabPage1)
                            {
                              
                                ExportToExcel(sfdLoad.FileName, gridViewBoletinados,gridViewFacturas, gridControl1,false,true);
                            }
                            else
                            {
                                ExportToExcel(sfdLoad.FileName, RFCSgridView, FacturasgridView, gridControl2,false,true);
                            }
                        }
                    }
                }
                catch
                {
                    MessageBox.Show("Error al Guardar archivo de excel.", "Exportar a Excel", MessageBoxButtons.OK);
                }
            
        }

        /// <summary>
        /// Maps a clicked status button back to its status by comparing its caption with every row
        /// of dtEstatus; the Id taken from num_doc plays no part in the match. If two rows share a
        /// caption, ActualizarEstatus runs once per match, and a caption with no match does
        /// nothing.
        /// </summary>
        private void ButtonTEMP_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            foreach (DataRow dr in dtEstatus.Rows)
            {
                if (e.Item.Caption == dr["Estatus"].ToString())
                {
                    ActualizarEstatus(dr["Estatus"].ToString());
                }
            }
        }
        #endregion
    }
}
