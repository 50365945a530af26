/*
 * Signs in to the tax portal inside an embedded WebBrowser with an RFC and CIEC password, searches
 * the issued-invoice query page for one month, and downloads each result's XML into a configured
 * folder. The Descargar click stores the credentials and calls authenticate, which only starts
 * navigation; every later step runs in SATBrowser_DocumentCompleted, which branches on the URL
 * that just finished loading. On the issuer query page that handler reads the period and calls
 * getComprobantesEmitidos, which repeats the search page by page and then calls
 * downloadComprobantes. Fields carry state between these calls: credentials, currentUrl,
 * initialDate, year, month, the Comprobantes table and the rowIndex progress counter. Waiting
 * loops pump Application.DoEvents so the page keeps loading on the UI thread while the code spins.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraSplashScreen;
using DevExpress.Utils;
using DevExpress.XtraVerticalGrid;
using System.Data;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using DevExpress.XtraLayout;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using System.Threading.Tasks;

namespace AuditaNET.Forms
{
    public class xANC200010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Created in the Load handler rather than in InitializeComponent, so it is null until Load
        /// has run; every navigation and DOM read below goes through it.
        /// </summary>
        WebBrowser SATBrowser;
        /// <summary>
        /// userName and password are copied from the text boxes on each click. They build the login
        /// URL and are also used to recognise the failed-login page by rebuilding that same URL.
        /// </summary>
        string userName = "";
        string password = "";
        /// <summary>
        /// URL of the last completed page, stored at the end of DocumentCompleted. The query-page
        /// branches run only when the new URL differs from it, so the same page completing twice
        /// does not start a second search.
        /// </summary>
        string currentUrl = "";
        string UUID = "";
        int year;
        int month;
        /// <summary>
        /// Start of the current search window. The click resets it to DateTime.MinValue as a
        /// sentinel, and each search pass moves it forward to the last row's emission date.
        /// </summary>
        DateTime initialDate;
        /// <summary>
        /// When true, authenticate leaves the wait-form text alone, and a completed load of the
        /// lofc.jsp page triggers a new login.
        /// </summary>
        bool downloadFlag;
        /// <summary>
        /// Number of XML files seen created in the target folder during the current download batch;
        /// it is shown as "n de total".
        /// </summary>
        int rowIndex;
        /// <summary>
        /// Table from the last issuer search; the download loop and onCreated read it.
        /// </summary>
        DataTable Comprobantes;
        private IContainer components;
        private BarButtonItem DownloadbarButtonItem;
        private RibbonPage ribbonPage1;
        private RibbonPageGroup ribbonPageGroup1;
        private LayoutControl layoutControl1;
        private LayoutControlGroup layoutControlGroup1;
        private RadioButton RecibidasradioButton;
        private RadioButton EmitidasradioButton;
        private TextEdit PasstextEdit;
        private TextEdit RFCtextEdit;
        private LayoutControlGroup layoutControlGroup2;
        private LayoutControlItem layoutControlItem2;
        private LayoutControlItem layoutControlItem1;
        private LayoutControlGroup layoutControlGroup3;
        private LayoutControlItem layoutControlItem4;
        private LayoutControlItem layoutControlItem5;
        private SpinEdit AniospinEdit;
        private ComboBoxEdit MonthcomboBoxEdit;
        private LayoutControlGroup layoutControlGroup4;
        private LayoutControlItem layoutControlItem3;
        private LayoutControlItem layoutControlItem6;
        private SplashScreenManager splashScreenManager1;

        public xANC200010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The month combo is zero-based, so the current month is reduced by one: March (3) selects
        /// index 2, "Marzo".
        /// </summary>
        private void loadDate()
        {
            AniospinEdit.EditValue = System.DateTime.Now.Year;
            MonthcomboBoxEdit.SelectedIndex = System.DateTime.Now.Month - 1;
        }
        /// <summary>
        /// Navigate only starts the load, so success or failure is decided later in
        /// DocumentCompleted. Uri.EscapeDataString keeps characters such as &amp; or = in the
        /// credentials from splitting the query string.
        /// </summary>
        private void authenticate()
        {
            try
            {
                Uri SATUri = new Uri(string.Format("https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0&Ecom_User_ID={0}&Ecom_Password={1}", Uri.EscapeDataString(userName), Uri.EscapeDataString(password)));



                if (!splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.ShowWaitForm();
                }
                if (!downloadFlag)
                {
                    splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
                    splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", userName));
                }
                SATBrowser.Navigate(SATUri);
            }
            catch (Exception exc)
            {
                // Rethrown as a plain Exception whose message starts with the method name, so the
                // message box shows which step failed.
                throw new Exception(string.Format("Authenticate: {0}", exc.Message));
            }
        }

        private void terminateSesion()
        {
            try
            {
                Uri SATUri = new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/logout.aspx?salir=y");
                SATBrowser.Navigate(SATUri);
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("TerminateSesion: {0}", exc.Message));
            }
        }

        /// <summary>
        /// Drives the issuer query form by element id. Each pass searches from initialDate to a
        /// fixed finalDate, collects the grid, and starts the next pass at the last row's emission
        /// date. It stops when nothing comes back, when the last UUID repeats, or when the window
        /// closes.
        /// </summary>
        private DataTable getComprobantesEmitidos()
        {
            string SearchType = "ctl00_MainContent_RdoFechas";
            string RFCreciever = "ctl00_MainContent_TxtRfcReceptor";
            string initialDateId = "ctl00_MainContent_CldFechaInicial2_Calendario_text";
            string endDateId = "ctl00_MainContent_CldFechaFinal2_Calendario_text";
            string SearchButtonName = "ctl00_MainContent_BtnBusqueda";
            string UpdateProgressId = "ctl00_MainContent_UpdateProgress1";
            string initialDateHour = "ctl00_MainContent_CldFechaInicial2_DdlHora";
            string initialDateMin = "ctl00_MainContent_CldFechaInicial2_DdlMinuto";
            string initialDateSec = "ctl00_MainContent_CldFechaInicial2_DdlSegundo";
            string idSelector = "sbSelector_";
            string EmptyResult = "ctl00_MainContent_PnlNoResultados";
            try
            {
                DataTable dt = CLS_SATBot.FormatTable();
                // Clicking the date-range option enables the receiver RFC box. The loop spins
                // until that box exists without disabled="disabled" and has no time limit.
                SATBrowser.Document.GetElementById(SearchType).InvokeMember("Click");
                while (true)
                {
                    Application.DoEvents();
                    HtmlElement RFC = SATBrowser.Document.GetElementById(RFCreciever);
                    if (RFC != null)
                    {
                        if (!string.Equals(RFC.GetAttribute("disabled"), "disabled"))
                            break;
                    }
                }

                // The first pass starts at midnight on day 1 of the chosen period: year 2015,
                // month 3 gives 01/03/2015 00:00:00.
                if (initialDate == DateTime.MinValue)
                    initialDate = new DateTime(year, month, 1, 0, 0, 0);

                // Computed once, so it stays at one month after the first start for every pass,
                // e.g. 01/04/2015.
                DateTime finalDate = initialDate.AddMonths(1);
                bool end = false;
                string lastUUID = "";
                while (true)
                {
                    // Dates are written as dd/MM/yyyy text. Hour, minute and second are set both
                    // as the select's value and as the text of its visible selector element, whose
                    // id is "sbSelector_" plus the select's sb attribute.
                    SATBrowser.Document.GetElementById(initialDateId).InnerText = initialDate.ToString("dd/MM/yyyy");
                    SATBrowser.Document.GetElementById(endDateId).InnerText = finalDate.ToString("dd/MM/yyyy");
                    SATBrowser.Document.GetElementById(initialDateHour).SetAttribute("value", initialDate.Hour.ToString("D2"));
                    SATBrowser.Document.GetElementById(initialDateMin).SetAttribute("value", initialDate.Minute.ToString("D2"));
                    SATBrowser.Document.GetElementById(initialDateSec).SetAttribute("value", initialDate.Second.ToString("D2"));
                    SATBrowser.Document.GetElementById(idSelector + SATBrowser.Document.GetElementById(initialDateHour).GetAttribute("sb")).InnerText = initialDate.Hour.ToString("D2");
                    SATBrowser.Document.GetElementById(idSelector + SATBrowser.Document.GetElementById(initialDateMin).GetAttribute("sb")).InnerText = initialDate.Minute.ToString("D2");
                    SATBrowser.Document.GetElementById(idSelector + SATBrowser.Document.GetElementById(initialDateSec).GetAttribute("sb")).InnerText = initialDate.Second.ToString("D2");

                    SATBrowser.Document.GetElementById(SearchButtonName).InvokeMember("Click");
                    int waitCount = 0;
                    bool EmptyCharge = false;
                    // Ends when the no-results panel becomes inline, which sets EmptyCharge, or
                    // when the progress indicator is hidden after more than 100000 polls. The
                    // counter only advances while both elements exist, so a hidden indicator right
                    // after the click does not end the wait.
                    while (true)
                    {
                        Application.DoEvents();
                        HtmlElement UpdateProgress = SATBrowser.Document.GetElementById(UpdateProgressId);
                        HtmlElement NullGrid = SATBrowser.Document.GetElementById(EmptyResult);
                        if (UpdateProgress != null && NullGrid != null)
                        {
                            if (string.Equals(UpdateProgress.Style, "display: none;") && waitCount > 100000)
                            {
                                break;
                            }
                            if (string.Equals(NullGrid.Style, "text-align:center;display:inline;"))
                            {
                                EmptyCharge = true;
                                break;
                            }
                            waitCount++;
                        }
                    }

       

                    // The same dt is passed on every pass; the checks below read its row count and
                    // its last row.
                    CLS_SATBot SATBot = new CLS_SATBot();
                    SATBot.getResultsDataTable(SATBrowser, dt);

                    if (EmptyCharge)
                        MessageBox.Show(string.Format("No se han podido recuperar xml a partir de esta fecha: {0}", initialDate), "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                    if (dt.Rows.Count > 0)
                    {
                        if (splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.SetWaitFormCaption("Buscando");
                            splashScreenManager1.SetWaitFormDescription(string.Format("{0} Comprobantes encontrados...", dt.Rows.Count));
                        }

                        // The comparison ignores case. If pass 1 ends on UUID A dated 12/03/2015
                        // 10:15:30, pass 2 starts at that time to the second. If pass 2 again ends
                        // on A, no progress was made and end is set.
                        if (!lastUUID.ToUpper().Equals(dt.Rows[dt.Rows.Count - 1]["UUID"].ToString().ToUpper()))
                        {
                            initialDate = Convert.ToDateTime(dt.Rows[dt.Rows.Count - 1]["Fecha de Emisión"]);
                            lastUUID = dt.Rows[dt.Rows.Count - 1]["UUID"].ToString();
                        }
                        else
                        {
                            end = true;
                        }
                    }

                    // No rows at all, or no progress, stops the loop. Otherwise it stops once the
                    // start reaches or passes finalDate (TotalDays <= 0).
                    if (end || dt.Rows.Count == 0) break;

                    TimeSpan span;
                    if ((span = finalDate - initialDate).TotalDays <= 0)
                        break;
                }

                // Comprobantes must hold the results before downloadComprobantes runs, because
                // that method reads the rows from the field rather than from a parameter.
                Comprobantes = CLS_SATBot.FormatTable();
                Comprobantes = dt;
                downloadComprobantes();
                return dt;
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("GetComprobantesEmitidos: {0}", exc.Message));
            }

        }

        private DataTable getComprobantesRecibidos() {
            return null;
        }

        /// <summary>
        /// The cookie is taken for the browser's current URL and passed to every download, so the
        /// requests use the logged-in session. The target folder follows the Emitidos/Recibidos
        /// choice. An empty folder setting downloads nothing and raises no message.
        /// </summary>
        private void downloadComprobantes()
        {
            try
            {
                string cookie = XMLSATHandler.getCookie(SATBrowser.Document.Url.ToString());
                string folder = "";
                CLS_GeneralConfig_BAL generalConfigBO = new CLS_GeneralConfig_BAL();
                CLS_GeneralConfig_Info generalConfigInfo = generalConfigBO.GetGeneralConfigInfo();
                XMLSATHandler XmlHandler = new XMLSATHandler();
                if (EmitidasradioButton.Checked)
                {
                    folder = generalConfigInfo.FolderFacturasEmitidas;
                }
                else
                {
                    folder = generalConfigInfo.FolderFacturasRecibidas;
                }

                if (!string.IsNullOrEmpty(folder))
                {
                    if (!splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.ShowWaitForm();
                    }
                    splashScreenManager1.SetWaitFormCaption("Descargando");

                    rowIndex = 0;
                    // Watches the folder for new *.xml files to drive the progress text. The
                    // finally block disables, unsubscribes and disposes it even if a download
                    // throws.
                    FileSystemWatcher watcher = new FileSystemWatcher();
                    watcher.Path = folder;
                    watcher.Filter = "*.xml";
                    watcher.Created += onCreated;
                    watcher.EnableRaisingEvents = true;

                    try
                    {
                        // Parallel.For blocks until every row is processed. Rows with an empty XML
                        // column are skipped, and each download gets the row's UUID, the folder,
                        // the XML value and the cookie.
                        Parallel.For(0, Comprobantes.Rows.Count, index =>
                        {
                            if (!string.IsNullOrEmpty(Comprobantes.Rows[index]["XML"].ToString()))
                            {
                                XmlHandler.downloadXML(Comprobantes.Rows[index]["UUID"].ToString(), folder, Comprobantes.Rows[index]["XML"].ToString(), cookie);
                            }
                        });
                    }
                    finally
                    {
                        watcher.EnableRaisingEvents = false;
                        watcher.Created -= onCreated;
                        watcher.Dispose();
                    }
                }
            }
            catch (TimeoutException)
            {
                // A timeout restarts the login flow, thrown either directly or wrapped by
                // Parallel.For.
                authenticate();
            }
            catch (AggregateException exc)
            {
                // Parallel.For wraps iteration failures in AggregateException. Any timeout among
                // them re-authenticates; otherwise only the first inner message is reported.
                if (exc.Flatten().InnerExceptions.Any(inner => inner is TimeoutException))
                    authenticate();
                else
                    throw new Exception(string.Format("DownloadComprobantes: {0}", exc.Flatten().InnerExceptions[0].Message));
            }
            catch (Exception exc)
            {
                throw new Exception(string.Format("DownloadComprobantes: {0}", exc.Message));
            }
        }

        #region Eventos

        /// <summary>
        /// bEnableEvents blocks re-entry while the handler runs. The login page opens without
        /// credentials; its URL matches none of the DocumentCompleted branches, so that load only
        /// fills currentUrl before any query page is reached.
        /// </summary>
        private void xANC200010_Load(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    loadDate();
                    EmitidasradioButton.Checked = true;

                    SATBrowser = new WebBrowser();
                    SATBrowser.DocumentCompleted += SATBrowser_DocumentCompleted;
                    SATBrowser.Navigate("https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally {
                    bEnableEvents = true;
                }
            }
        }

       

        /// <summary>
        /// Called for every completed page. Branches compare the loaded Uri with fixed portal
        /// addresses, and a branch may start a new navigation that calls back into this handler.
        /// </summary>
        private void SATBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SATBrowser.Document != null)
                {
                    // The landing page after a successful login. Navigation continues to the
                    // issuer or receiver query page according to the radio buttons.
                    if (SATBrowser.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/app?sid=0"))
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                        splashScreenManager1.SetWaitFormCaption("Autentificado correctamente.");
                        SetProgramMessage(string.Format("Usuario {0} Autentificado correctamente.",userName));
                        if (EmitidasradioButton.Checked)
                        {
                            SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx");
                        }
                        else if (RecibidasradioButton.Checked)
                        {
                            SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx");
                        }
                    }
                    // Still being on the login URL that carries the same credentials is treated as
                    // a rejected login. The password text is selected so the user can retype it.
                    if (SATBrowser.Url == new Uri(string.Format("https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0&Ecom_User_ID={0}&Ecom_Password={1}",Uri.EscapeDataString(userName),Uri.EscapeDataString(password))))
                    {
                        PasstextEdit.Focus();
                        PasstextEdit.SelectionStart = 0;
                        PasstextEdit.SelectionLength = password.Length;
                        MessageBox.Show("Clave CIEC incorrecta, favor de verificar RFC y Clave");
                    }
                    // On the receiver page only the period is read and checked; no search is
                    // started.
                    if (SATBrowser.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx") && SATBrowser.Url != new Uri(currentUrl))
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                        splashScreenManager1.SetWaitFormCaption("Comprobantes Recibidos.");
                        year = Convert.ToInt32(AniospinEdit.EditValue);
                        month = MonthcomboBoxEdit.SelectedIndex + 1;

                        // Throwing here is caught below and shown in a message box, which stops
                        // the flow for years before 2011.
                        if (year < 2011)
                            throw new Exception("No se pueden recuperar registros anteriores al año 2011");
                    }

                    if (SATBrowser.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx") && SATBrowser.Url != new Uri(currentUrl))
                    {
                        if (!splashScreenManager1.IsSplashFormVisible)
                        {
                            splashScreenManager1.ShowWaitForm();
                        }
                        splashScreenManager1.SetWaitFormCaption("Comprobantes Emitidos.");

                        year = Convert.ToInt32(AniospinEdit.EditValue);
                        month = MonthcomboBoxEdit.SelectedIndex + 1;

                        if (year < 2011)
                            throw new Exception("No se pueden recuperar registros anteriores al año 2011");
                        // Cleared before the new search, which assigns it again before
                        // downloading.
                        Comprobantes = null;
                        splashScreenManager1.SetWaitFormDescription("Obteniendo lista de comprobantes");
                        getComprobantesEmitidos();
                    }
                    else if (SATBrowser.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") && downloadFlag)
                    {

                        authenticate();
                    }


                    // Pumps messages until the browser stops loading, so currentUrl records the
                    // settled URL.
                    do
                        Application.DoEvents();
                    while (SATBrowser.IsBusy);

                    currentUrl = SATBrowser.Url.ToString();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally {
                // The wait form closes each time this handler returns. Branches that keep working
                // reopen it on the next completed page.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }

        }

        /// <summary>
        /// Requires an internet connection and both credential fields. initialDate is reset so the
        /// next search starts at the first of the month. authenticate returns right after starting
        /// navigation, so the finally block runs at once and the rest happens in DocumentCompleted.
        /// </summary>
        private void DownloadbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try {
                    if (!CLS_Internet.isConnectedtoInternet()) {
                        throw new Exception("No ha sido posible acceder a internet");
                    }
                    if (!string.IsNullOrEmpty(RFCtextEdit.Text) && !string.IsNullOrEmpty(PasstextEdit.Text))
                    {
                        userName = RFCtextEdit.Text;
                        password = PasstextEdit.Text;
                        initialDate = DateTime.MinValue;
                        authenticate();
                    }
                    else {
                        throw new Exception("Los datos de inicio de sesión no son correctos.");
                    }
                }
                catch (Exception exc)
                {
                    MessageBox.Show(exc.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {

                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    if (splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }
                }
            }

        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Runs for each XML file created in the watched folder. The third file of a 40-row table
        /// shows "3 de 40 Comprobantes."; the wait form is reopened if it had closed.
        /// </summary>
        private void onCreated(object sender, FileSystemEventArgs e)
        {
            rowIndex++;
            if (!splashScreenManager1.IsSplashFormVisible)
            {
                splashScreenManager1.ShowWaitForm();
                splashScreenManager1.SetWaitFormCaption("Descargando");
            }

            splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));
        }

        /// <summary>
        /// The month combo lists its 12 names in calendar order, which keeps SelectedIndex + 1
        /// equal to the month number. The year spin edit accepts whole numbers only.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(xANC200010));
            this.ribbonPage1 = new RibbonPage();
            this.ribbonPageGroup1 = new RibbonPageGroup();
            this.DownloadbarButtonItem = new BarButtonItem();
            this.layoutControl1 = new LayoutControl();
            this.AniospinEdit = new SpinEdit();
            this.MonthcomboBoxEdit = new ComboBoxEdit();
            this.RecibidasradioButton = new RadioButton();
            this.EmitidasradioButton = new RadioButton();
            this.PasstextEdit = new TextEdit();
            this.RFCtextEdit = new TextEdit();
            this.layoutControlGroup1 = new LayoutControlGroup();
            this.layoutControlGroup2 = new LayoutControlGroup();
            this.layoutControlItem2 = new LayoutControlItem();
            this.layoutControlItem1 = new LayoutControlItem();
            this.layoutControlGroup3 = new LayoutControlGroup();
            this.layoutControlItem4 = new LayoutControlItem();
            this.layoutControlItem5 = new LayoutControlItem();
            this.layoutControlGroup4 = new LayoutControlGroup();
            this.layoutControlItem3 = new LayoutControlItem();
            this.layoutControlItem6 = new LayoutControlItem();
            this.splashScreenManager1 = new SplashScreenManager(this, typeof(WaitForm1), true, true);
            ((ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((ISupportInitialize)(this.AniospinEdit.Properties)).BeginInit();
            ((ISupportInitialize)(this.MonthcomboBoxEdit.Properties)).BeginInit();
            ((ISupportInitialize)(this.PasstextEdit.Properties)).BeginInit();
            ((ISupportInitialize)(this.RFCtextEdit.Properties)).BeginInit();
            ((ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((ISupportInitialize)(this.layoutControlGroup2)).BeginInit();
            ((ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((ISupportInitialize)(this.layoutControlGroup3)).BeginInit();
            ((ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((ISupportInitialize)(this.layoutControlGroup4)).BeginInit();
            ((ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((ISupportInitialize)(this.layoutControlItem6)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new BarItem[] {
            this.DownloadbarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(674, 131);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 131);
            this.ClientPanel.Size = new System.Drawing.Size(674, 115);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Herramientas";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.DownloadbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Herramientas";
            // 
            // DownloadbarButtonItem
            // 
            this.DownloadbarButtonItem.Caption = "Descargar";
            this.DownloadbarButtonItem.Id = 9;
            this.DownloadbarButtonItem.Name = "DownloadbarButtonItem";
            this.DownloadbarButtonItem.ItemClick += new ItemClickEventHandler(this.DownloadbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.AniospinEdit);
            this.layoutControl1.Controls.Add(this.MonthcomboBoxEdit);
            this.layoutControl1.Controls.Add(this.RecibidasradioButton);
            this.layoutControl1.Controls.Add(this.EmitidasradioButton);
            this.layoutControl1.Controls.Add(this.PasstextEdit);
            this.layoutControl1.Controls.Add(this.RFCtextEdit);
            this.layoutControl1.Dock = DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(674, 115);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // AniospinEdit
            // 
            this.AniospinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AniospinEdit.Location = new System.Drawing.Point(500, 67);
            this.AniospinEdit.MenuManager = this.RibbonControl;
            this.AniospinEdit.Name = "AniospinEdit";
            this.AniospinEdit.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton()});
            this.AniospinEdit.Properties.DisplayFormat.FormatString = "{0:F0}";
            this.AniospinEdit.Properties.DisplayFormat.FormatType = FormatType.Numeric;
            this.AniospinEdit.Properties.IsFloatValue = false;
            this.AniospinEdit.Properties.Mask.EditMask = "F00";
            this.AniospinEdit.Size = new System.Drawing.Size(133, 20);
            this.AniospinEdit.StyleController = this.layoutControl1;
            this.AniospinEdit.TabIndex = 10;
            // 
            // MonthcomboBoxEdit
            // 
            this.MonthcomboBoxEdit.Location = new System.Drawing.Point(500, 43);
            this.MonthcomboBoxEdit.MenuManager = this.RibbonControl;
            this.MonthcomboBoxEdit.Name = "MonthcomboBoxEdit";
            this.MonthcomboBoxEdit.Properties.Appearance.Options.UseTextOptions = true;
            this.MonthcomboBoxEdit.Properties.Appearance.TextOptions.HAlignment = HorzAlignment.Far;
            this.MonthcomboBoxEdit.Properties.AppearanceDropDown.Options.UseTextOptions = true;
            this.MonthcomboBoxEdit.Properties.AppearanceDropDown.TextOptions.HAlignment = HorzAlignment.Far;
            this.MonthcomboBoxEdit.Properties.Buttons.AddRange(new EditorButton[] {
            new EditorButton(ButtonPredefines.Combo)});
            this.MonthcomboBoxEdit.Properties.Items.AddRange(new object[] {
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
            this.MonthcomboBoxEdit.Size = new System.Drawing.Size(133, 20);
            this.MonthcomboBoxEdit.StyleController = this.layoutControl1;
            this.MonthcomboBoxEdit.TabIndex = 9;
            // 
            // RecibidasradioButton
            // 
            this.RecibidasradioButton.Location = new System.Drawing.Point(291, 72);
            this.RecibidasradioButton.Name = "RecibidasradioButton";
            this.RecibidasradioButton.Size = new System.Drawing.Size(118, 25);
            this.RecibidasradioButton.TabIndex = 8;
            this.RecibidasradioButton.TabStop = true;
            this.RecibidasradioButton.Text = "Recibidos";
            this.RecibidasradioButton.UseVisualStyleBackColor = true;
            // 
            // EmitidasradioButton
            // 
            this.EmitidasradioButton.Location = new System.Drawing.Point(291, 43);
            this.EmitidasradioButton.Name = "EmitidasradioButton";
            this.EmitidasradioButton.Size = new System.Drawing.Size(118, 25);
            this.EmitidasradioButton.TabIndex = 7;
            this.EmitidasradioButton.TabStop = true;
            this.EmitidasradioButton.Text = "Emitidos";
            this.EmitidasradioButton.UseVisualStyleBackColor = true;
            // 
            // PasstextEdit
            // 
            this.PasstextEdit.Location = new System.Drawing.Point(87, 67);
            this.PasstextEdit.MenuManager = this.RibbonControl;
            this.PasstextEdit.Name = "PasstextEdit";
            this.PasstextEdit.Properties.PasswordChar = '*';
            this.PasstextEdit.Size = new System.Drawing.Size(176, 20);
            this.PasstextEdit.StyleController = this.layoutControl1;
            this.PasstextEdit.TabIndex = 5;
            // 
            // RFCtextEdit
            // 
            this.RFCtextEdit.Location = new System.Drawing.Point(87, 43);
            this.RFCtextEdit.MenuManager = this.RibbonControl;
            this.RFCtextEdit.Name = "RFCtextEdit";
            this.RFCtextEdit.Size = new System.Drawing.Size(176, 20);
            this.RFCtextEdit.StyleController = this.layoutControl1;
            this.RFCtextEdit.TabIndex = 4;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.CustomizationFormText = "layoutControlGroup1";
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new BaseLayoutItem[] {
            this.layoutControlGroup2,
            this.layoutControlGroup3,
            this.layoutControlGroup4});
            this.layoutControlGroup1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup1.Name = "layoutControlGroup1";
            this.layoutControlGroup1.Size = new System.Drawing.Size(657, 121);
            this.layoutControlGroup1.Text = "layoutControlGroup1";
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlGroup2
            // 
            this.layoutControlGroup2.CustomizationFormText = "layoutControlGroup2";
            this.layoutControlGroup2.Items.AddRange(new BaseLayoutItem[] {
            this.layoutControlItem2,
            this.layoutControlItem1});
            this.layoutControlGroup2.Location = new System.Drawing.Point(0, 0);
            this.layoutControlGroup2.Name = "layoutControlGroup2";
            this.layoutControlGroup2.Size = new System.Drawing.Size(267, 101);
            this.layoutControlGroup2.Text = "Datos SAT";
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.PasstextEdit;
            this.layoutControlItem2.CustomizationFormText = "layoutControlItem2";
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(243, 34);
            this.layoutControlItem2.Text = "Contraseña:";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(60, 13);
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.RFCtextEdit;
            this.layoutControlItem1.CustomizationFormText = "layoutControlItem1";
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(243, 24);
            this.layoutControlItem1.Text = "RFC:";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(60, 13);
            // 
            // layoutControlGroup3
            // 
            this.layoutControlGroup3.CustomizationFormText = "TipoComprobante";
            this.layoutControlGroup3.Items.AddRange(new BaseLayoutItem[] {
            this.layoutControlItem4,
            this.layoutControlItem5});
            this.layoutControlGroup3.Location = new System.Drawing.Point(267, 0);
            this.layoutControlGroup3.Name = "layoutControlGroup3";
            this.layoutControlGroup3.Size = new System.Drawing.Size(146, 101);
            this.layoutControlGroup3.Text = "TipoComprobante";
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.EmitidasradioButton;
            this.layoutControlItem4.CustomizationFormText = "layoutControlItem4";
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(122, 29);
            this.layoutControlItem4.Text = "layoutControlItem4";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextToControlDistance = 0;
            this.layoutControlItem4.TextVisible = false;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.RecibidasradioButton;
            this.layoutControlItem5.CustomizationFormText = "layoutControlItem5";
            this.layoutControlItem5.Location = new System.Drawing.Point(0, 29);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(122, 29);
            this.layoutControlItem5.Text = "layoutControlItem5";
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextToControlDistance = 0;
            this.layoutControlItem5.TextVisible = false;
            // 
            // layoutControlGroup4
            // 
            this.layoutControlGroup4.CustomizationFormText = "Periodo";
            this.layoutControlGroup4.Items.AddRange(new BaseLayoutItem[] {
            this.layoutControlItem3,
            this.layoutControlItem6});
            this.layoutControlGroup4.Location = new System.Drawing.Point(413, 0);
            this.layoutControlGroup4.Name = "layoutControlGroup4";
            this.layoutControlGroup4.Size = new System.Drawing.Size(224, 101);
            this.layoutControlGroup4.Text = "Periodo";
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.MonthcomboBoxEdit;
            this.layoutControlItem3.CustomizationFormText = "Mes";
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(200, 24);
            this.layoutControlItem3.Text = "Mes";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(60, 13);
            // 
            // layoutControlItem6
            // 
            this.layoutControlItem6.Control = this.AniospinEdit;
            this.layoutControlItem6.CustomizationFormText = "Año";
            this.layoutControlItem6.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem6.Name = "layoutControlItem6";
            this.layoutControlItem6.Size = new System.Drawing.Size(200, 34);
            this.layoutControlItem6.Text = "Año";
            this.layoutControlItem6.TextSize = new System.Drawing.Size(60, 13);
            // 
            // xANC200010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(674, 277);
            this.Name = "xANC200010";
            this.Text = "xANC200010";
            this.WindowState = FormWindowState.Maximized;
            this.Load += new EventHandler(this.xANC200010_Load);
            ((ISupportInitialize)(this.RibbonControl)).EndInit();
            ((ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((ISupportInitialize)(this.AniospinEdit.Properties)).EndInit();
            ((ISupportInitialize)(this.MonthcomboBoxEdit.Properties)).EndInit();
            ((ISupportInitialize)(this.PasstextEdit.Properties)).EndInit();
            ((ISupportInitialize)(this.RFCtextEdit.Properties)).EndInit();
            ((ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((ISupportInitialize)(this.layoutControlGroup2)).EndInit();
            ((ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((ISupportInitialize)(this.layoutControlGroup3)).EndInit();
            ((ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((ISupportInitialize)(this.layoutControlGroup4)).EndInit();
            ((ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((ISupportInitialize)(this.layoutControlItem6)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
