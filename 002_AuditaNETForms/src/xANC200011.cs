/*
 * Logs in to the SAT portal in a hidden WebBrowser with the RFC and password typed on the form,
 * queries the issued or received CFDI for the picked day, and then downloads and imports their XML
 * files. Control runs through SATBrowser_DocumentCompleted: each completed page is matched by its
 * URL, and downloadFlag decides whether the query page is used to build the list or to download
 * it. The query methods page through results by moving initialDate to the latest emission date
 * found. Lists longer than batchLengh are split into batches tracked by isBatched, batches and
 * currentBatch. After the last download, import stores each XML and the user is asked whether to
 * save the new clients, suppliers, workers and products it found.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using System.Windows.Forms;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core;
using AuditaNET.Classes;
using System.IO;
using System.Data;

namespace AuditaNET.Forms
{
    public partial class xANC200011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region Atributos
        /// <summary>
        /// Does all portal navigation. It is created in the constructor and not placed on the form,
        /// so pages load without being shown, and the form reads their DOM through Document.
        /// </summary>
        private WebBrowser SATBrowser;
        /// <summary>
        /// Copied from the RFC and password boxes on each Download click. Besides logging in, they
        /// rebuild the credential URL that the DocumentCompleted handler compares against to detect
        /// a failed login.
        /// </summary>
        private string userName = "";
        private string password = "";
        private int year = 0;
        private int month = 0;
        /// <summary>
        /// Start of the current query window. The query methods set it to midnight of the picked
        /// day and then move it forward to the latest emission time returned, so each new search
        /// resumes where the last one ended.
        /// </summary>
        private DateTime initialDate;
        /// <summary>
        /// False while the list of comprobantes is being built and true once a non-empty list
        /// exists and the XML files are being downloaded. While it is true, authenticate and the
        /// handler skip their login captions, and the query page branches download instead of
        /// searching again.
        /// </summary>
        private bool downloadFlag;
        /// <summary>
        /// Address of the last completed document, recorded at the end of every DocumentCompleted.
        /// The query page branches run only when the new address differs from it, so a second
        /// completion of the same page is ignored.
        /// </summary>
        private string currentUrl = "";
        /// <summary>
        /// Number of XML files created in the target folder so far. onCreated raises it, and it is
        /// reset on each Download click and when a new list is fetched.
        /// </summary>
        private int rowIndex = 0;
        /// <summary>
        /// Full result list from the last query. Downloads take their rows from it, and import
        /// looks up each file's UUID here to read its Estado column.
        /// </summary>
        DataTable Comprobantes;
        private string UUID = "";
        /// <summary>
        /// Maximum number of rows downloaded per batch. Lists longer than this are split into
        /// batches.
        /// </summary>
        private int batchLengh = 2000;
        /// <summary>
        /// Number of full batches, set by integer division when the list is longer than batchLengh.
        /// Any remainder rows are downloaded separately after the last full batch.
        /// </summary>
        private int batches = 1;
        /// <summary>
        /// Index of the next full batch to download. It goes up after each batch download.
        /// </summary>
        private int currentBatch = 0;
        /// <summary>
        /// Set when the list is longer than batchLengh. While it is true, downloadComprobantes only
        /// saves files and skips the import and the prompts.
        /// </summary>
        private bool isBatched = false;
        /// <summary>
        /// The six book datasets are recreated empty at the start of each import and filled by
        /// FillAdditionalBooks. The import prompts then offer their HeaderTable rows for saving.
        /// </summary>
        private CLS_BookDataset ClientsDataset;
        private CLS_BookDataset SuppliersDataset;
        private CLS_BookDataset TrabajadorDataset;
        private CLS_BookDataset ProductDataset;
        private CLS_BookDataset SupplierProductDataset;
        private CLS_BookDataset TrabajadorProductDataset;
        DataTable FaltantesSAT;
        /// <summary>
        /// Read by showErrors, which only prompts when this table is non-null and has rows.
        /// </summary>
        DataTable ErroresSAT;
        #endregion


        #region Constructor
        public xANC200011()
        {
            // The designer controls must exist before the browser is created. The
            // DocumentCompleted handler is attached later, in Load, not here.
            InitializeComponent();
            SATBrowser = new WebBrowser();
        }
        #endregion

        #region Métodos

        /// <summary>
        /// Opens the portal login page with no credentials. Its completion only records currentUrl,
        /// because none of the URL branches in the handler match this address.
        /// </summary>
        private void go2Home()
        {
            string url = string.Format(@"https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0");
            SATBrowser.Navigate(url);
        }

        /// <summary>
        /// Starts a login by sending the escaped RFC and password in the login URL's query string.
        /// For example, a user name ABC&amp;1 is sent as ABC%261 so the ampersand cannot split the
        /// query. Navigate returns without waiting for the page, so success, failure and the next
        /// steps are all handled in SATBrowser_DocumentCompleted. Any error is rethrown with only
        /// its message, under an "Authenticate:" prefix.
        /// </summary>
        private void authenticate()
        {
            try
            {
                Uri uri = new System.Uri(string.Format(@"https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0&Ecom_User_ID={0}&Ecom_Password={1}", Uri.EscapeDataString(userName), Uri.EscapeDataString(password)));

                // The wait form is shown and given login captions only for a first login. A
                // re-login during a download keeps the download captions.
                if (!this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.ShowWaitForm();
                }

                if (!downloadFlag)
                {
                    this.splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
                    this.splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", userName));
                }

                SATBrowser.Navigate(uri);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("Authenticate: {0}", ex.Message));
            }
            finally
            {
                // Navigate has already returned by this point, so the wait form closes right away.
                // Later stages reopen it from the event handlers.
                if (splashScreenManager1.IsSplashFormVisible)
                {
                    splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Ends the portal session. It clicks the page's logout link if the current document has
        /// one, and otherwise navigates straight to the logout address. SATBrowser.Document must
        /// already be loaded. Errors are rethrown under a "TerminateSesion:" prefix.
        /// </summary>
        private void terminateSesion()
        {
            try
            {

                // GetElementById returns null when the loaded page has no such link, which sends
                // control to the direct navigation below.
                HtmlElement logOffButton = SATBrowser.Document.GetElementById("ctl00_LnkBtnCierraSesion");
                if (logOffButton != null)
                {
                    logOffButton.InvokeMember("Click");
                }
                else
                {
                    Uri uri = new Uri(@"https://portalcfdi.facturaelectronica.sat.gob.mx/logout.aspx?salir=y");
                    SATBrowser.Navigate(uri);
                }

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("TerminateSesion: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Drives the issued-invoices query page to list every comprobante for the picked day. It
        /// selects search by dates, waits for the form to be ready, then repeats search, wait and
        /// read, moving the start time to the latest emission date found each time. Rows build up
        /// in one table built by CLS_SATBot.FormatTable; the rest of the form reads its UUID, Fecha
        /// de Emisión and Estado columns. Must run on a loaded query page, since it reads
        /// SATBrowser.Document directly. It loops until the window closes, nothing new is returned,
        /// or the no-results panel shows.
        /// </summary>
        private DataTable getComprobantesEmitidos()
        {

            string fechaIdetifier = "ctl00_MainContent_RdoFechas";

            string rfcIdetifier = "ctl00_MainContent_TxtRfcReceptor";

            string inicialDateIdentifier = "ctl00_MainContent_CldFechaInicial2_Calendario_text";

            string finalDateIdentifier = "ctl00_MainContent_CldFechaFinal2_Calendario_text";

            string buttonSearchIdentifier = "ctl00_MainContent_BtnBusqueda";

            string upDateProgressIdentifier = "ctl00_MainContent_UpdateProgress1";

            string trIdentifier = "ctl00_MainContent_CldFechaInicial2_DdlHora";

            string tmIdentifier = "ctl00_MainContent_CldFechaInicial2_DdlMinuto";

            string tsIdentifier = "ctl00_MainContent_CldFechaInicial2_DdlSegundo";

            string NoResultsIdentifier = "ctl00_MainContent_PnlNoResultados";

            try
            {
                // One table gathers the rows of every search pass, so later passes add to the
                // earlier ones instead of replacing them.
                DataTable comprobantes = CLS_SATBot.FormatTable();

                // Selecting the date search makes the page enable its other fields. The loop below
                // spins until the RFC field exists and has no disabled attribute, which is the
                // sign used that the form is ready.
                SATBrowser.Document.GetElementById(fechaIdetifier).InvokeMember("Click");

                // Application.DoEvents lets the browser process its pending messages while this
                // loop spins on the UI thread. Without it the page could never update and the loop
                // would not end.
                while (true)
                {
                    Application.DoEvents();
                    HtmlElement rfcInput = SATBrowser.Document.GetElementById(rfcIdetifier);
                    if (rfcInput != null)
                    {
                        if (!(string.Equals(rfcInput.GetAttribute("disabled"), "disabled")))
                        {
                            break;
                        }
                    }
                }


                // The window starts at midnight of the picked day and ends at midnight of the next
                // day. Any time of day set on the picker is dropped.
                initialDate = new DateTime(DatePicker.Value.Year, DatePicker.Value.Month, DatePicker.Value.Day, 0, 0, 0);

                DateTime finalDate = initialDate.AddDays(1);
                bool exitLoop = false;
                CLS_SATBot SatBot = new CLS_SATBot();
                string lastUUID = "";

                bool notFound = false;

                // Each pass writes the current window into the page's date fields and time
                // dropdowns and then clicks search. The do-while repeats while more than one
                // second remains between initialDate and finalDate.
                do
                {
                    SATBrowser.Document.GetElementById(inicialDateIdentifier).InnerText = initialDate.ToString("dd/MM/yyyy");
                    SATBrowser.Document.GetElementById(finalDateIdentifier).InnerText = finalDate.ToString("dd/MM/yyyy");
                    // The hour is written without padding, while minutes and seconds are padded to
                    // two digits. For example, 09:05:03 is written as 9, 05 and 03.
                    SATBrowser.Document.GetElementById(trIdentifier).SetAttribute("value", initialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(tmIdentifier).SetAttribute("value", initialDate.Minute.ToString("D2"));
                    SATBrowser.Document.GetElementById(tsIdentifier).SetAttribute("value", initialDate.Second.ToString("D2"));
                    SATBrowser.Document.GetElementById(buttonSearchIdentifier).InvokeMember("Click");

                    int iterations = 0;

                    // Waits for the search to finish. It exits when the progress indicator is
                    // hidden after more than 100000 polls, or when the no-results panel is shown
                    // inline. The poll count keeps a hidden indicator, seen before the postback
                    // starts, from being taken as a finished search. Polls are counted only while
                    // both elements exist; if either is missing, the loop keeps spinning.
                    while (true)
                    {
                        Application.DoEvents();
                        HtmlElement upDateProgress = SATBrowser.Document.GetElementById(upDateProgressIdentifier);
                        HtmlElement noResults = SATBrowser.Document.GetElementById(NoResultsIdentifier);

                        if (upDateProgress != null)
                        {
                            if (noResults != null)
                            {
                                if (string.Equals(upDateProgress.Style, "display: none;") && iterations > 100000)
                                {

                                    break;
                                }

                                // The no-results panel only counts when its style matches this
                                // exact text. It sets notFound, which stops paging after the
                                // current rows are read.
                                if (string.Equals(noResults.Style, "text-align: center; display: inline;"))
                                {
                                    notFound = true;
                                    break;
                                }

                                iterations++;
                            }
                        }
                    }

                    // The rows on the current result page are read into comprobantes, which the
                    // checks below inspect.
                    SatBot.getResultsDataTable(SATBrowser, comprobantes);

                    // No results for the current start time ends the paging. The user is told from
                    // which date nothing more could be retrieved.
                    if (notFound)
                    {
                        MessageBox.Show(string.Format("No se han podido recuperar xml a partir de esta fecha: {0}", initialDate), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        exitLoop = true;
                    }

                    // The paging step only runs if rows exist. On an empty table it is skipped and
                    // the loop condition alone decides whether to search again.
                    if (comprobantes.Rows.Count > 0)
                    {
                        if (this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.SetWaitFormCaption("Buscando");
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("{0} Comprobantes encontrados...", comprobantes.Rows.Count));
                        }

                        SetProgramMessage(string.Format("{0} Comprobantes encontrados...", comprobantes.Rows.Count));

                        // If the last row's UUID matches the one seen on the previous pass, the
                        // search returned nothing new, so paging stops. This keeps the same window
                        // from being searched forever.
                        if (!string.Equals(lastUUID.ToUpper(), comprobantes.Rows[comprobantes.Rows.Count - 1]["UUID"].ToString().ToUpper()))
                        {
                            initialDate = Convert.ToDateTime(comprobantes.Rows[comprobantes.Rows.Count - 1]["Fecha de Emisión"]);
                            lastUUID = comprobantes.Rows[comprobantes.Rows.Count - 1]["UUID"].ToString().ToUpper();

                            // The next search starts at the latest emission date among all rows
                            // gathered, which replaces the value taken from the last row. For
                            // example, if the 5 March search returns rows up to 14:32:10, the next
                            // search runs from 5 March 14:32:10 to 6 March 00:00. Once the latest
                            // date is 23:59:59, only one second is left and the loop ends.
                            DateTime temp = comprobantes.AsEnumerable().Select(col => Convert.ToDateTime(col.Field<object>("Fecha de Emisión"))).OrderByDescending(p => p.Ticks).FirstOrDefault();

                            initialDate = temp;
                        }
                        else
                        {
                            exitLoop = true;
                        }
                    }

                    if (exitLoop)
                    {
                        break;
                    }

                } while ((finalDate - initialDate).TotalSeconds > 1);

                return comprobantes;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetComprobantesEmitidos: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Lists the received comprobantes for the picked day, in the same search, wait, read and
        /// advance pattern as getComprobantesEmitidos. The differences are that this page takes the
        /// start time through year, month, day, hour, minute and second dropdowns, the window ends
        /// at 23:59:59 of the picked day, and the next start comes from the last row's emission
        /// date rather than the latest of all rows. Errors are rethrown with the message prefix
        /// shown in the catch.
        /// </summary>
        private DataTable getComprobantesRecibidos()
        {

            string fechaIdentifier = "ctl00_MainContent_RdoFechas";

            string rfcIdetifier = "ctl00_MainContent_TxtRfcReceptor";

            string yearIdetifier = "DdlAnio";
            string monthIdentifier = "ctl00_MainContent_CldFecha_DdlMes";
            string dayIdentifier = "ctl00_MainContent_CldFecha_DdlDia";
            string hourIdentifier = "ctl00_MainContent_CldFecha_DdlHora";
            string minuteIdentifier = "ctl00_MainContent_CldFecha_DdlMinuto";
            string secondIdentifier = "ctl00_MainContent_CldFecha_DdlSegundo";

            string buttonSearchIdentifier = "ctl00_MainContent_BtnBusqueda";

            string upDateProgressIdentifier = "ctl00_MainContent_UpdateProgress1";

            string NoResultsIdentifier = "ctl00_MainContent_PnlNoResultados";

            try
            {
                DataTable comprobantes = CLS_SATBot.FormatTable();

                SATBrowser.Document.GetElementById(fechaIdentifier).InvokeMember("Click");

                while (true)
                {
                    Application.DoEvents();
                    HtmlElement rfcInput = SATBrowser.Document.GetElementById(rfcIdetifier);
                    if (rfcInput != null)
                    {
                        if (!(string.Equals(rfcInput.GetAttribute("disabled"), "disabled")))
                        {
                            break;
                        }
                    }
                }


                this.initialDate = new DateTime(DatePicker.Value.Year, DatePicker.Value.Month, DatePicker.Value.Day, 0, 0, 0);

                // The window ends one second before the next midnight. For example, a picked 5
                // March gives 00:00:00 to 23:59:59.
                DateTime finalDate = initialDate.AddDays(1).AddSeconds(-1);
                bool exitLoop = false;
                CLS_SATBot SatBot = new CLS_SATBot();
                string lastUUID = "";

                bool notFound = false;

                // The loop repeats while no exit was flagged and more than one second remains
                // before finalDate. It breaks otherwise, and the second test below restates the
                // same condition.
                while (true)
                {

                    // Only the start date and time are written. No end date field is set on this
                    // page.
                    SATBrowser.Document.GetElementById(yearIdetifier).SetAttribute("value", initialDate.Year.ToString());
                    SATBrowser.Document.GetElementById(monthIdentifier).SetAttribute("value", initialDate.Month.ToString());
                    SATBrowser.Document.GetElementById(dayIdentifier).SetAttribute("value", initialDate.Day.ToString());
                    SATBrowser.Document.GetElementById(hourIdentifier).SetAttribute("value", initialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(minuteIdentifier).SetAttribute("value", initialDate.Minute.ToString("D2"));
                    SATBrowser.Document.GetElementById(secondIdentifier).SetAttribute("value", initialDate.Second.ToString("D2"));
                    SATBrowser.Document.GetElementById(buttonSearchIdentifier).InvokeMember("Click");

                    int iterations = 0;

                    while (true)
                    {
                        Application.DoEvents();
                        HtmlElement upDateProgress = SATBrowser.Document.GetElementById(upDateProgressIdentifier);
                        HtmlElement noResults = SATBrowser.Document.GetElementById(NoResultsIdentifier);

                        if (upDateProgress != null)
                        {
                            if (noResults != null)
                            {
                                if (string.Equals(upDateProgress.Style, "display: none;") && iterations > 100000)
                                {

                                    break;
                                }

                                if (string.Equals(noResults.Style, "text-align: center; display: inline;"))
                                {
                                    notFound = true;
                                    break;
                                }

                                iterations++;
                            }
                        }
                    }

                    SatBot.getResultsDataTable(SATBrowser, comprobantes);

                    if (notFound)
                    {
                        MessageBox.Show(string.Format("No se han podido recuperar xml a partir de esta fecha: {0}", initialDate), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        exitLoop = true;
                    }

                    if (comprobantes.Rows.Count > 0)
                    {
                        if (this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.SetWaitFormCaption("Buscando");
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("{0} Comprobantes encontrados...", comprobantes.Rows.Count));
                        }

                        SetProgramMessage(string.Format("{0} Comprobantes encontrados...", comprobantes.Rows.Count));

                        // The next search resumes at the last row's emission date. A repeat of the
                        // last UUID means nothing new came back, so paging stops.
                        if (!string.Equals(lastUUID.ToUpper(), comprobantes.Rows[comprobantes.Rows.Count - 1]["UUID"].ToString().ToUpper()))
                        {
                            initialDate = Convert.ToDateTime(comprobantes.Rows[comprobantes.Rows.Count - 1]["Fecha de Emisión"]);
                            lastUUID = comprobantes.Rows[comprobantes.Rows.Count - 1]["UUID"].ToString().ToUpper();
                        }
                        else
                        {
                            exitLoop = true;
                        }
                    }

                    if (!exitLoop)
                    {
                        if ((finalDate - initialDate).TotalSeconds > 1)
                        {
                            continue;
                        }
                    }

                    // Stops on an exit flag or when the start time has reached finalDate. For
                    // example, a last row dated 23:59:58 leaves one second and ends the loop.
                    if (exitLoop || (finalDate - initialDate).TotalSeconds <= 1)
                    {
                        break;
                    }
                }

                return comprobantes;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetComprobantesEmitidos: {0}", ex.Message));
            }

        }

        /// <summary>
        /// Downloads the XML for every row of dt into the folder configured for issued or received
        /// comprobantes, picked by the radio buttons. The download uses the browser session's
        /// cookie. A FileSystemWatcher on that folder drives the progress count in onCreated while
        /// XMLSATHandler.ParallelDownload runs. When the run is not batched, it then imports the
        /// folder and runs the prompts. An empty folder setting makes the method do nothing.
        /// </summary>
        private void downloadComprobantes(DataTable dt)
        {
            try
            {

                // The cookie is read for the current document's URL so the downloads share the
                // logged-in session of the hidden browser.
                String cookie = XMLSATHandler.getCookie(SATBrowser.Document.Url.ToString());
                String folder = "";

                CLS_GeneralConfig_BAL generalConfig = new CLS_GeneralConfig_BAL();
                CLS_GeneralConfig_Info generalConfigInfo = generalConfig.GetGeneralConfigInfo();
                XMLSATHandler xmlH = new XMLSATHandler();

                if (this.SendedradioButton.Checked)
                {
                    folder = generalConfigInfo.FolderFacturasEmitidas;
                }
                else
                {
                    folder = generalConfigInfo.FolderFacturasRecibidas;
                }

                if (!string.IsNullOrEmpty(folder))
                {
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    this.splashScreenManager1.SetWaitFormCaption("Descargando");

                    // Only .xml creations in the target folder count toward progress. Each one
                    // calls onCreated.
                    FileSystemWatcher watcher = new FileSystemWatcher
                    {
                        Path = folder,
                        Filter = "*.xml",
                    };

                    watcher.Created += new FileSystemEventHandler(onCreated);
                    watcher.EnableRaisingEvents = true;

                    // The watcher is stopped, detached and disposed in finally, so a failed
                    // download leaves no handler attached to raise progress after this method
                    // exits.
                    try
                    {
                        xmlH.ParallelDownload(dt, folder, cookie);
                    }
                    finally
                    {
                        watcher.EnableRaisingEvents = false;

                        watcher.Created -= new FileSystemEventHandler(onCreated);
                        watcher.Dispose();
                    }

                    // Batched downloads skip this block. The import and prompts run only after the
                    // final, non-batched download, or from the handler when the list is an exact
                    // multiple of batchLengh.
                    if (!isBatched) { 
                    
                        if (this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.CloseWaitForm();
                        }
                        downloadFlag = false;
                        import(folder);
                        importClients();
                        importSuppliers();
                        importWorkers();
                        importProducts();
                        importSupplierProducts();
                        importWorkerProducts();
                        showErrors();
                        // Reports the emission date of dt's last row. dt has at least one row on
                        // this path, because the callers only download non-empty lists.
                        MessageBox.Show(string.Format("Fecha del último comprobante: {0}", dt.Rows[dt.Rows.Count - 1]["Fecha de Emisión"]), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
            }
            catch (TimeoutException)
            {
                // A timeout starts a new login instead of failing. The resulting page completions
                // in SATBrowser_DocumentCompleted decide what happens next.
                authenticate();
            }
            catch (Exception ex)
            {
                // Other errors are rethrown with only their message, under a
                // "DownloadComprobantes:" prefix.
                throw new Exception(string.Format("DownloadComprobantes: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Imports every .xml file in folder into the database, including files left there by
        /// earlier runs, and writes one log record per file. Each file is parsed into a gMaestra
        /// record. New UUIDs are saved with their detail record and their extra book rows, while
        /// known UUIDs only get their Cancelado flag updated from Comprobantes. A failure on one
        /// file is logged and the loop moves on. An empty folder throws before any work starts.
        /// </summary>
        private void import(string folder)
        {
            if (!string.IsNullOrEmpty(folder))
            {
                try
                {
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    this.splashScreenManager1.SetWaitFormCaption("Importando al sistema.");
                    this.splashScreenManager1.SetWaitFormDescription("");
                    // iterator counts files for the progress text, starting at 1. It only goes up
                    // after a file succeeds, so a failed file does not advance the displayed
                    // count.
                    int iterator = 1;
                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacoraInfo = new CLS_BitacoraInfo();
                    DirectoryInfo directory = new DirectoryInfo(folder);
                    CLS_IoXML_BAL handler = new CLS_IoXML_BAL();
                    List<CLS_gMaestraInfo> gMaestraInfoCollection = new List<CLS_gMaestraInfo>();
                    CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                    CLS_gComproanteSAT_BAL gComprobanteSATBAL = new CLS_gComproanteSAT_BAL();
                    string xml = "";
                    int index = 0;
                    // The six datasets are opened with the filter "1 > 2", which is never true, so
                    // they are expected to start with no rows. Only what FillAdditionalBooks adds
                    // during this import is then offered by the prompts. Clients and suppliers
                    // both use the eClient book.
                    this.ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    this.SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    this.TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    this.ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    this.SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    this.TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    // Files are listed once, before the loop. Files created after this point are
                    // not imported in this pass.
                    FileInfo[] files = directory.GetFiles("*.xml");

                    foreach (FileInfo file in files)
                    {

                        // The try is per file, so one bad XML only produces an error log record
                        // and does not stop the import.
                        try
                        {
                            this.splashScreenManager1.SetWaitFormDescription(string.Format(" {0} de {1} comprobantes", iterator, files.Length));
                            System.Windows.Forms.Application.DoEvents();
                            // GetXMLInfo also receives the log record by reference. A null result
                            // is checked only after the CFDI is loaded, and it throws into the
                            // per-file catch.
                            CLS_gMaestraInfo gMaestra = handler.GetXMLInfo(file.FullName, ref bitacoraInfo);

                            bitacoraInfo = new CLS_BitacoraInfo();
                            bitacoraInfo = bitacoraBAL.GetEntityObjects(index);

                            LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante com = LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(file.FullName);

                            if (gMaestra == null)
                            {
                                throw new Exception("No he podido crear el objeto gMaestraInfo");
                            }

                            CLS_ReciboSAT_BAL receiptSatBAL = new CLS_ReciboSAT_BAL();

                            // Payroll receipts are saved first, and the key they return is stored
                            // on gMaestra. The receipt fields are then filled by the version 1.2
                            // filler or by the other filler, depending on the version Save
                            // reports.
                            if (gMaestra.Origen == "Recibos de Nómina") {

                                string version = "";
                                gMaestra.ClaveNomina = receiptSatBAL.Save(file.FullName, com, ref version, gMaestra.uuid);
                                gMaestra.TipoNomina = com.Conceptos[0].descripcion;


                                if (version == "1.2") {
                                    receiptSatBAL.FillgMaestraObjectWithRecibo12(ref gMaestra, file.FullName);
                                } else
                                {
                                    receiptSatBAL.FillgMaestraObjectWithRecibo(ref gMaestra, file.FullName);
                                }
                            }


                            // New UUID: the record is marked valid and saved, and the detail
                            // record is saved only if Save returned a positive id.
                            if (!gMaestraSATBAL.ExistComprobante(gMaestra.uuid))
                            {
                                gMaestra.IsValid = true;

                                // The UUID is uppercased and its single quotes are doubled to fit
                                // DataTable.Select syntax. If the list has no such UUID,
                                // FirstOrDefault yields null and the record is saved as not
                                // cancelled.
                                if (string.Equals(Comprobantes.Select(string.Format("UUID ='{0}'", gMaestra.uuid.ToUpper().Replace("'", "''"))).Select(r => r["Estado"].ToString().ToUpper()).FirstOrDefault(), "CANCELADO"))
                                {
                                    gMaestra.Cancelado = true;
                                }
                                else
                                {
                                    gMaestra.Cancelado = false;
                                }
                                CLS_AdditionalComponentsBAL bal = new CLS_AdditionalComponentsBAL();
                                // Adds the clients, suppliers, workers and products found in this
                                // XML, by its Origen, to the form's datasets. The prompts after
                                // the import then offer them for saving.
                                bal.FillAdditionalBooks(gMaestra.Origen, file.FullName, ref this.ClientsDataset, ref this.SuppliersDataset, ref this.TrabajadorDataset, ref this.ProductDataset, ref this.SupplierProductDataset, ref this.TrabajadorProductDataset);
                                int id = gMaestraSATBAL.Save(gMaestra);
                                if (id > 0)
                                {
                                    CLS_gComprobanteInfo gComprobante = CLS_IoXMLBAL.CreategComprobanteObject(file.FullName, id, gMaestra.VersionCFDI);

                                    if (gComprobante == null)
                                    {
                                        throw new Exception("Se ha producido un error por lo que no he podido guardar la informacion del comprobante.");
                                    }

                                    gComprobanteSATBAL.Save(gComprobante);
                                    bitacoraInfo.IdgMaestra = id;
                                    bitacoraInfo.Message = "Importado ok";
                                }
                            }
                            else
                            {
                                // Known UUID: the stored record is reloaded and only its Cancelado
                                // flag is updated. Here the lookup indexes the first match, so a
                                // UUID missing from Comprobantes throws into the per-file catch
                                // and is logged with that error.
                                gMaestra = gMaestraSATBAL.GetEntityObjectsByUUID(gMaestra.uuid, new CLS_gMaestraSATFieldNames());

                                if (string.Equals(Comprobantes.Select(string.Format("UUID ='{0}'", gMaestra.uuid.ToUpper().Replace("'", "''")))[0]["Estado"].ToString().ToUpper(), "CANCELADO"))
                                {
                                    gMaestra.Cancelado = true;
                                }
                                else
                                {
                                    gMaestra.Cancelado = false;
                                }
                                gMaestraSATBAL.Save(gMaestra);
                                bitacoraInfo.Message = string.Format("Ya existe el comprobante {0}-{1}", gMaestra.Serie, gMaestra.Folio);
                            }

                            // The log record is completed from the final gMaestra for both
                            // branches. An empty XML becomes an empty string and an empty Origen
                            // becomes "Desconocido".
                            xml = gMaestra.XML;
                            bitacoraInfo.FileName = file.Name;
                            bitacoraInfo.FechaImportacion = DateTime.Now;
                            bitacoraInfo.XML = string.IsNullOrEmpty(xml) ? "" : xml;
                            bitacoraInfo.FullFileName = file.FullName;
                            bitacoraInfo.Origen = string.IsNullOrEmpty(gMaestra.Origen) ? "Desconocido" : gMaestra.Origen;
                            bitacoraInfo.FechaDeEvento = DateTime.Now;
                            bitacoraInfo.Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                            bitacoraInfo.Evento = "Importación";
                            iterator++;
                            if (bitacoraInfo != null)
                            {
                                bitacoraBAL.Save(bitacoraInfo);
                            }
                        }
                        catch (Exception ex)
                        {
                            // The exception message replaces any earlier message, so the log row
                            // shows why this file failed.
                            bitacoraInfo.Message = ex.Message;
                            if (bitacoraInfo != null)
                            {
                                bitacoraBAL.Save(bitacoraInfo);
                            }
                        }

                    }

                }
                catch (Exception ex)
                {
                    // Errors outside the per-file loop are shown to the user rather than rethrown.
                    // The finally block always closes the wait form.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }
            else
            {
                throw new Exception("No se pudo encontrar el directorio de origen");
            }

        }

        /// <summary>
        /// Updates the database from the FaltantesSAT rows. A UUID already stored is marked
        /// cancelled. A UUID not stored is saved as a new record built only from the list's
        /// columns, with Cancelado taken from Estado. A null or empty table does nothing, and
        /// errors are shown in a message box.
        /// </summary>
        private void importFaltantes()
        {
            try
            {
                if (this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.ShowWaitForm();
                }
                this.splashScreenManager1.SetWaitFormCaption("Verificando Cancelados.");
                this.splashScreenManager1.SetWaitFormDescription("");

                if (FaltantesSAT != null && FaltantesSAT.Rows.Count > 0)
                {

                    CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();

                    foreach (DataRow row in FaltantesSAT.Rows)
                    {
                        if (gMaestraSATBAL.ExistComprobante(row["UUID"].ToString()))
                        {
                            CLS_gMaestraInfo gMaestra = gMaestraSATBAL.GetEntityObjectsByUUID(row["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                            gMaestra.Cancelado = true;
                            gMaestraSATBAL.Save(gMaestra);
                        }
                        else
                        {
                            CLS_gMaestraInfo gMaestra = new CLS_gMaestraInfo();
                            gMaestra.uuid = row["UUID"].ToString();
                            gMaestra.RFCEmisor = row["RFC Emisor"].ToString();
                            gMaestra.RFCReceptor = row["RFC Receptor"].ToString();
                            gMaestra.RazonSocialEmisor = row["Razón Social Emisor"].ToString();
                            gMaestra.RazonSocialReceptor = row["Razón Social Receptor"].ToString();
                            gMaestra.FechaFacturacion = Convert.ToDateTime(row["Fecha de Emisión"]);
                            gMaestra.FechaTimbrado = Convert.ToDateTime(row["Fecha de Timbrado"].ToString());
                            // The Total text has its currency sign and thousands separators
                            // removed before parsing. For example, "$1,234.50" becomes "1234.50".
                            gMaestra.Total = Convert.ToDouble(row["Total"].ToString().Replace("$", "").Replace(",", ""));
                            gMaestra.TipoComprobante = row["Tipo Comprobante"].ToString().ToUpper();
                            gMaestra.Cancelado = string.Equals(row["Estado"].ToString().ToUpper(), "CANCELADO") ? true : false;

                            gMaestraSATBAL.Save(gMaestra);

                        }
                    }
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                if (this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// When ErroresSAT has rows, asks whether to view them and, on Yes, opens xANR120010
        /// modally with that table as its data source.
        /// </summary>
        private void showErrors()
        {
            if (ErroresSAT != null && ErroresSAT.Rows.Count > 0)
            {
                if (MessageBox.Show(string.Format("No se han podido descargar {0} comprobantes. Desea visualizarlos?", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                {
                    using (xANR120010 getErrors = new xANR120010())
                    {
                        getErrors.setDatasource(ErroresSAT);
                        getErrors.ShowDialog();
                    }
                }
            }
        }

        /// <summary>
        /// Offers the new clients gathered by import for saving. It asks with their count and, on
        /// Yes, shows xANC180010 modally over ClientsDataset.HeaderTable. A null or empty dataset
        /// asks nothing, and errors are shown rather than rethrown. The five methods that follow
        /// repeat this pattern for their own dataset, title and import form.
        /// </summary>
        private void importClients()
        {
            try
            {

                if (ClientsDataset != null)
                {
                    if (ClientsDataset.HeaderTable.Rows.Count > 0)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Clientes. Desea guardarlos?", ClientsDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC180010 importForm = new xANC180010())
                            {
                                importForm.setDataSource(ClientsDataset.HeaderTable);
                                importForm.Text = "Clientes";
                                importForm.ShowDialog();
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }


        }

        /// <summary>
        /// Same prompt for the supplier rows, shown in xANC180010 titled Proveedores.
        /// </summary>
        private void importSuppliers()
        {
            try
            {

                if (SuppliersDataset != null)
                {
                    if (SuppliersDataset.HeaderTable.Rows.Count > 0)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Proveedores. Desea guardarlos?", SuppliersDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC180010 importForm = new xANC180010())
                            {
                                importForm.setDataSource(SuppliersDataset.HeaderTable);
                                importForm.Text = "Proveedores";
                                importForm.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        /// <summary>
        /// Same prompt for the worker rows, shown in xANC180010 titled Trabajadores.
        /// </summary>
        private void importWorkers()
        {
            try
            {

                if (TrabajadorDataset != null)
                {
                    if (TrabajadorDataset.HeaderTable.Rows.Count > 0)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Trabajadores. Desea guardarlos?", TrabajadorDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC180010 importForm = new xANC180010())
                            {
                                importForm.setDataSource(TrabajadorDataset.HeaderTable);
                                importForm.Text = "Trabajadores";
                                importForm.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }


        }

        /// <summary>
        /// Same prompt for the product rows, this time shown in xANC190010.
        /// </summary>
        private void importProducts()
        {

            try
            {

                if (ProductDataset != null)
                {
                    if (ProductDataset.HeaderTable.Rows.Count > 0)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Productos. Desea guardarlos?", ProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC190010 importForm = new xANC190010())
                            {
                                importForm.setDataSource(ProductDataset.HeaderTable);
                                importForm.Text = "Productos";
                                importForm.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same prompt for the supplier product rows, shown in xANC190010.
        /// </summary>
        private void importSupplierProducts()
        {

            try
            {

                if (SupplierProductDataset != null)
                {
                    if (SupplierProductDataset.HeaderTable.Rows.Count > 0)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Productos de proveedor. Desea guardarlos?", SupplierProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC190010 importForm = new xANC190010())
                            {
                                importForm.setDataSource(SupplierProductDataset.HeaderTable);
                                importForm.Text = "Productos Proveedores";
                                importForm.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }


        /// <summary>
        /// Same prompt for the worker product rows. It uses the supplier product question text, but
        /// the form title Productos Trabajador.
        /// </summary>
        private void importWorkerProducts()
        {

            try
            {

                if (TrabajadorProductDataset != null)
                {
                    if (TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                    {
                        if (MessageBox.Show(string.Format("Se han encontrado {0} nuevos Productos de proveedor. Desea guardarlos?", TrabajadorProductDataset.HeaderTable.Rows.Count), "Atención", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            using (xANC190010 importForm = new xANC190010())
                            {
                                importForm.setDataSource(TrabajadorProductDataset.HeaderTable);
                                importForm.Text = "Productos Trabajador";
                                importForm.ShowDialog();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }


        #endregion



        #region Eventos

        private void xANC200011_Load(object sender, EventArgs e)
        {
            // bEnableEvents, from the base form, is cleared for the duration of the work so that
            // handlers which check it do nothing meanwhile. finally sets it back even after an
            // error.
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                try
                {
                    CLS_CompaniaInfo companiaInfo = new CLS_CompaniaBAL().GetCompaniaInfo();
                    // The RFC comes from the company record. The RFC box is read-only, so only the
                    // password is typed, which is why focus moves there.
                    RFCtextEdit.Text = companiaInfo.Rfc.Trim();
                    PasstextEdit.Focus();
                    FormNameBarStaticItem.Caption = this.Name;
                    // The handler is attached before the first navigation, so the login page's
                    // completion is already seen and sets currentUrl.
                    SATBrowser.DocumentCompleted += SATBrowser_DocumentCompleted;
                    go2Home();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Runs every step of the portal flow, choosing by the URL of each completed page. After a
        /// login it opens the issued or received query page. On the query page it either builds the
        /// list, when downloadFlag is false, or downloads it in whole or in batches. A return to
        /// the credential URL is treated as a failed login. Errors close the wait form and are
        /// shown to the user.
        /// </summary>
        private void SATBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {

                if (SATBrowser.Document != null)
                {
                    // The post-login address opens the query page that matches the selected radio
                    // button. Its completion comes back into this handler.
                    if (SATBrowser.Url == new Uri(@"https://cfdiau.sat.gob.mx/nidp/app?sid=0"))
                    {

                        if (!downloadFlag)
                        {
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.ShowWaitForm();
                            }

                            this.splashScreenManager1.SetWaitFormCaption("Autentificado correctamente.");
                            SetProgramMessage(string.Format("Usuario {0} Autentificado correctamente.", userName));
                        }

                        if (SendedradioButton.Checked)
                        {
                            SATBrowser.Navigate(@"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx");
                        }
                        else if(ReceivedradioButton.Checked)
                        {
                            SATBrowser.Navigate(@"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx");
                        }
                        

                    }

                    // Landing back on the credential URL means the login did not succeed. The
                    // password is selected so it can be retyped, and the user is warned.
                    if (SATBrowser.Url == new Uri(string.Format(@"https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0&Ecom_User_ID={0}&Ecom_Password={1}", Uri.EscapeDataString(userName), Uri.EscapeDataString(password))))
                    {

                        this.PasstextEdit.Focus();
                        this.PasstextEdit.SelectionStart = 0;
                        this.PasstextEdit.SelectionLength = password.Length;
                        MessageBox.Show("Clave CIEC incorrecta, favor de verificar RFC y Clave");
                    }


                    // Received query page, first time only: the currentUrl check skips a
                    // completion for the same address as the previous document.
                    if (SATBrowser.Url == new Uri(@"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx") && SATBrowser.Url != new Uri(currentUrl))
                    {

                        if (!downloadFlag)
                        {
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.ShowWaitForm();
                            }

                            this.splashScreenManager1.SetWaitFormCaption("Comprobantes Recibidos.");

                            // Dates before 2011 are refused. The exception goes to this handler's
                            // catch, which closes the wait form and shows the message.
                            if (this.DatePicker.Value.Year < 2011)
                            {

                                throw new Exception("No se pueden recuperar registros anteriores al año 2011");
                            }
                            this.Comprobantes = null;
                            this.splashScreenManager1.SetWaitFormDescription("Obteniendo lista de comprobantes");

                            this.Comprobantes = getComprobantesRecibidos();

                            // An empty list closes the wait form and stops here, with downloadFlag
                            // still false.
                            if (this.Comprobantes != null && this.Comprobantes.Rows.Count > 0)
                            {

                                this.rowIndex = 0;
                                // From now on, completions of the query page download instead of
                                // searching again.
                                this.downloadFlag = true;

                                if (this.Comprobantes.Rows.Count > this.batchLengh)
                                {
                                    this.isBatched = true;
                                    // Integer division gives the full batches. For example, 4500
                                    // rows with batchLengh 2000 give batches 2, and 500 remainder
                                    // rows are handled after them.
                                    this.batches = this.Comprobantes.Rows.Count / this.batchLengh;
                                    this.currentBatch = 0;
                                }

                                // Logs out after building the list. The download then starts on a
                                // later completion of the query page, with downloadFlag set.
                                terminateSesion();
                            }
                            else
                            {
                                if (this.splashScreenManager1.IsSplashFormVisible)
                                {
                                    this.splashScreenManager1.CloseWaitForm();
                                }
                            }
                        }
                        else
                        {
                            // Unbatched lists are downloaded in one call, and downloadComprobantes
                            // then runs the import and the prompts itself.
                            if (!isBatched)
                            {
                                downloadComprobantes(this.Comprobantes);
                            }
                            else
                            {
                                if (currentBatch < batches)
                                {
                                    // A full batch is the rows skipped past earlier batches. For
                                    // example, currentBatch 1 skips 2000 rows and takes rows 2000
                                    // to 3999. While isBatched is set, downloadComprobantes only
                                    // saves files.
                                    DataTable ComprobantesLote = this.Comprobantes.AsEnumerable().Skip(batchLengh * currentBatch).Take(batchLengh).CopyToDataTable();
                                    downloadComprobantes(ComprobantesLote);
                                    currentBatch++;
                                    
                                        // The download closes nothing on the batched path, so the
                                        // wait form is reopened here with a waiting caption for
                                        // the next completion.
                                        if (!this.splashScreenManager1.IsSplashFormVisible)
                                        {
                                            this.splashScreenManager1.ShowWaitForm();
                                        }
                                        this.splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                                    
                                }
                                else
                                {
                                    // After the full batches, any remainder rows are downloaded
                                    // last. With 4500 rows, the code skips 4500 - 500 = 4000 rows
                                    // and takes 500. isBatched is cleared first so that this final
                                    // download runs the import and the prompts.
                                    if (this.Comprobantes.Rows.Count % batchLengh != 0)
                                    {
                                        this.isBatched = false;
                                        DataTable ComprobantesLote = this.Comprobantes.AsEnumerable().Skip(this.Comprobantes.Rows.Count - (this.Comprobantes.Rows.Count % batchLengh)).Take(this.Comprobantes.Rows.Count % batchLengh).CopyToDataTable();
                                        downloadComprobantes(ComprobantesLote);
                                        downloadFlag = false;
                                    }
                                    else
                                    {

                                        // An exact multiple of batchLengh leaves no remainder
                                        // download to trigger the import, so the folder is chosen
                                        // and imported here, followed by the same prompts. For
                                        // example, 4000 rows fall into two full batches and
                                        // nothing is left over.
                                        string folder = "";

                                        CLS_GeneralConfig_BAL generalConfig = new CLS_GeneralConfig_BAL();
                                        CLS_GeneralConfig_Info generalConfigInfo = generalConfig.GetGeneralConfigInfo();


                                        if (this.SendedradioButton.Checked)
                                        {
                                            folder = generalConfigInfo.FolderFacturasEmitidas;
                                        }
                                        else
                                        {
                                            folder = generalConfigInfo.FolderFacturasRecibidas;
                                        }

                                        if (this.splashScreenManager1.IsSplashFormVisible)
                                        {
                                            this.splashScreenManager1.CloseWaitForm();
                                        }
                                        import(folder);
                                        importClients();
                                        importSuppliers();
                                        importWorkers();
                                        importProducts();
                                        importSupplierProducts();
                                        importWorkerProducts();
                                        showErrors();

                                        // Reports the emission date of the full list's last row.
                                        MessageBox.Show(string.Format("Fecha del último comprobante: {0}", this.Comprobantes.Rows[this.Comprobantes.Rows.Count - 1]["Fecha de Emisión"]), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                                    }

                                    // The session is closed after the last batch, whether or not a
                                    // remainder was downloaded.
                                    terminateSesion();
                                }


                            }

                        }

                    }

                    // Issued query page, handled exactly like the received branch above but
                    // listing through getComprobantesEmitidos.
                    if (SATBrowser.Url == new Uri(@"https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx") && SATBrowser.Url != new Uri(currentUrl))
                    {
                        if (!downloadFlag)
                        {
                            if (!this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.ShowWaitForm();
                            }

                            this.splashScreenManager1.SetWaitFormCaption("Comprobantes Emitidos.");

                            if (this.DatePicker.Value.Year < 2011)
                            {

                                throw new Exception("No se pueden recuperar registros anteriores al año 2011");
                            }
                            this.Comprobantes = null;
                            this.splashScreenManager1.SetWaitFormDescription("Obteniendo lista de comprobantes");

                            this.Comprobantes = getComprobantesEmitidos();

                            if (this.Comprobantes != null && this.Comprobantes.Rows.Count > 0)
                            {


                                this.rowIndex = 0;
                                this.downloadFlag = true;

                                if (this.Comprobantes.Rows.Count > this.batchLengh)
                                {
                                    this.isBatched = true;
                                    this.batches = this.Comprobantes.Rows.Count / this.batchLengh;
                                    this.currentBatch = 0;
                                }

                                terminateSesion();
                            }
                            else
                            {
                                if (this.splashScreenManager1.IsSplashFormVisible)
                                {
                                    this.splashScreenManager1.CloseWaitForm();
                                }
                            }
                        }
                        else
                        {
                            if (!isBatched)
                            {
                                downloadComprobantes(this.Comprobantes);
                            }
                            else
                            {
                                if (currentBatch < batches)
                                {
                                    DataTable ComprobantesLote = this.Comprobantes.AsEnumerable().Skip(batchLengh * currentBatch).Take(batchLengh).CopyToDataTable();
                                    downloadComprobantes(ComprobantesLote);
                                    currentBatch++;
                                    
                                     if (!this.splashScreenManager1.IsSplashFormVisible)
                                        {
                                            this.splashScreenManager1.ShowWaitForm();
                                        }
                                        this.splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                                    
                                }
                                else
                                {
                                    if (this.Comprobantes.Rows.Count % batchLengh != 0)
                                    {
                                        this.isBatched = false;
                                        DataTable ComprobantesLote = this.Comprobantes.AsEnumerable().Skip(this.Comprobantes.Rows.Count - (this.Comprobantes.Rows.Count % batchLengh)).Take(this.Comprobantes.Rows.Count % batchLengh).CopyToDataTable();
                                        downloadComprobantes(ComprobantesLote);
                                        downloadFlag = false;
                                    }
                                    else
                                    {

                                        string folder = "";
                                        CLS_GeneralConfig_BAL generalConfig = new CLS_GeneralConfig_BAL();
                                        CLS_GeneralConfig_Info generalConfigInfo = generalConfig.GetGeneralConfigInfo();


                                        if (this.SendedradioButton.Checked)
                                        {
                                            folder = generalConfigInfo.FolderFacturasEmitidas;
                                        }
                                        else
                                        {
                                            folder = generalConfigInfo.FolderFacturasRecibidas;
                                        }


                                        if (this.splashScreenManager1.IsSplashFormVisible)
                                        {
                                            this.splashScreenManager1.CloseWaitForm();
                                        }
                                        import(folder);
                                        importClients();
                                        importSuppliers();
                                        importWorkers();
                                        importProducts();
                                        importSupplierProducts();
                                        importWorkerProducts();
                                        showErrors();
                                        MessageBox.Show(string.Format("Fecha del último comprobante: {0}", this.Comprobantes.Rows[this.Comprobantes.Rows.Count - 1]["Fecha de Emisión"]), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                                    }
                                    terminateSesion();
                                }
                            }
                        }
                    }
                    else if (SATBrowser.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/lofc.jsp") && downloadFlag)
                    {
                        // This else-if belongs to the issued-page test only. When the page at this
                        // address completes while downloadFlag is still set, the handler logs in
                        // again so the download can continue on the query page.
                        authenticate();

                    }

                    // Pumps messages until the browser is idle, so the address recorded below
                    // belongs to the settled page.
                    do
                    {
                        Application.DoEvents();
                    } while (SATBrowser.IsBusy);

                    currentUrl = SATBrowser.Url.ToString();
                }

            }
            catch (Exception ex)
            {
                // Any failure in the flow closes the wait form before showing the message, so no
                // step leaves it open after an error.
                if (this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.CloseWaitForm();
                }
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Runs for each .xml created in the download folder and shows progress as files created so
        /// far out of the total rows in Comprobantes. rowIndex is not reset between batches, so the
        /// count runs across the whole list.
        /// </summary>
        private void onCreated(object sender, System.IO.FileSystemEventArgs e)
        {

            this.rowIndex++;
            
            if (!this.splashScreenManager1.IsSplashFormVisible)
            {
                this.splashScreenManager1.ShowWaitForm();
                this.splashScreenManager1.SetWaitFormCaption("Descargando");
            }

            this.splashScreenManager1.SetWaitFormDescription(string.Format("{0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));

        }

        private void DownloadbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Clears the previous run's progress and list before the guard, so even a click that
            // is ignored leaves them cleared.
            rowIndex = 0;
            Comprobantes = null;
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    // The internet check and empty-field checks throw into the catch, which shows
                    // their message. The finally block then restores the form state.
                    if (!CLS_Internet.isConnectedtoInternet())
                    {
                        throw new Exception("No ha sido posible acceder a internet");
                    }

                    // Both the RFC and the password are required. The values are copied into the
                    // fields that authenticate and the failed-login check read.
                    if (!string.IsNullOrEmpty(this.RFCtextEdit.Text) && !string.IsNullOrEmpty(PasstextEdit.Text))
                    {

                        this.userName = this.RFCtextEdit.Text;
                        this.password = this.PasstextEdit.Text;

                        // authenticate only starts navigation, so by the time finally runs here,
                        // the login and everything after it are left to
                        // SATBrowser_DocumentCompleted.
                        authenticate();
                    }
                    else { throw new Exception("Los datos de inicio de sesión no son correctos."); }

                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Re-enables events, restores the cursor, clears the status message and closes
                    // any wait form. This runs whether or not the login start succeeded.
                    base.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    base.SetProgramMessage("");
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        #endregion
    }

}
