/*
 * Lets the user pick a month, a year and issued or received vouchers, shows one stored download
 * record per day of that month, and downloads the checked days from the SAT portal. A WebBrowser
 * created in code does the work: authenticate logs in with the FIEL files and password, and
 * SATBrowser_DocumentCompleted reacts to each loaded page to search, download, log out and log in
 * again for the next day. State kept in fields carries this across page loads, chiefly
 * numInicioSesion, clicAFiel, estaEnPaginaFIEL, downloadFlag, currentDay and the batch counters.
 * The form's Load event must run before the download button, because it loads generalConfig and
 * CompanyInfo and creates the browser; the button then builds registrosSeleciconados and
 * TablaResultados before the first login.
 */
namespace AuditaNET.Forms {
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Net.NetworkInformation;
    using System.Windows.Forms;
    using DevExpress.Utils;
    using DevExpress.Utils.ViewInfo;
    using DevExpress.XtraBars;
    using DevExpress.XtraBars.Ribbon;
    using DevExpress.XtraEditors;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.BandedGrid;
    using DevExpress.XtraGrid.Views.Grid;
    using DevExpress.XtraGrid.Views.Layout;
    using DevExpress.XtraLayout;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
    using AuditaNET.Classes;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
    using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.MINETRA.WinForms.Common;
    using LORVAVEX.EVRERA;

    public partial class xANC200012 : eBookGeneralRibbonForm {
        /// <summary>
        /// URL of the last page that finished loading, stored once the browser stops being busy.
        /// The query-page branches compare against it so that a page that fires its load event
        /// again at the same URL is not processed twice.
        /// </summary>
        private string currentURL = "";
        /// <summary>
        /// Number of result rows handed to one download call when a day's results exceed it. For
        /// example, 4500 rows give two full batches of 2000 plus a remainder of 500.
        /// </summary>
        private int batchLengh = 2000;
        /// <summary>
        /// Count of full batches, computed by integer division of the row count by batchLengh. With
        /// 4500 rows it is 2, and the 500 left over are handled by the remainder branch in
        /// SATBrowser_DocumentCompleted.
        /// </summary>
        private int batches = 1;
        /// <summary>
        /// Browser that drives the whole portal session. It is created in the Load handler, and its
        /// DocumentCompleted event is the dispatcher that moves the process from one page to the
        /// next.
        /// </summary>
        private WebBrowser SATBrowser;
        /// <summary>
        /// Check-mark selection over gridView1. At download time its checked rows become
        /// registrosSeleciconados, and loadRegistros clears it whenever the grid is reloaded.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;
        /// <summary>
        /// Reads and saves the general configuration. The download button writes the import
        /// check-box states back through it before each run.
        /// </summary>
        private CLS_GeneralConfig_BAL generalConfigBAL;
        /// <summary>
        /// Holds the folders for issued and received XML files, the SAT password, the auto-import
        /// flags and TipoFecha. It is loaded in the Load handler and read throughout download and
        /// import.
        /// </summary>
        private CLS_GeneralConfig_Info generalConfig;
        /// <summary>
        /// Company record loaded at startup. It supplies the RFC shown in the form and is passed to
        /// each voucher import.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        private CLS_BookInfo gMaestraBookInfo;
        private CLS_BookInfo BookInfoIT;
        private CLS_BookInfo BookInfoIR;
        private CLS_BookInfo BookInfoComprobante;
        private CLS_BookInfo BookInfoBitacora;
        /// <summary>
        /// False while a day still has to be searched. It is set true once the search has filled
        /// Comprobantes, so the next arrival at the query page downloads instead of searching
        /// again, and it is set false again before the day's import.
        /// </summary>
        private bool downloadFlag;
        /// <summary>
        /// Number of XML files seen by the file watcher during the current day. It is reset to 0
        /// when a search returns rows and is shown as the progress numerator.
        /// </summary>
        private int rowIndex;
        /// <summary>
        /// Index of the next full batch to download from Comprobantes. It starts at 0 and is
        /// incremented after each batch call.
        /// </summary>
        private int currentBatch;
        /// <summary>
        /// True when Comprobantes holds more rows than batchLengh. While it is true,
        /// downloadComprobantes only downloads and leaves the import and the advance to the next
        /// day for the remainder call.
        /// </summary>
        private bool isBatched;
        private bool update;
        /// <summary>
        /// Rows found by the latest search for the current day. They are the input to
        /// downloadComprobantes and the denominator of the progress text in onCreated.
        /// </summary>
        private DataTable Comprobantes;
        /// <summary>
        /// Accumulates every distinct result row, keyed by UUID, across all windows and days of one
        /// run. import and importFaltantes add the Importado and Resultado columns to it, and
        /// ShowResults shows it as the summary.
        /// </summary>
        private DataTable TablaResultados;
        /// <summary>
        /// Start of the current search window. It begins at midnight of the selected day and moves
        /// forward to the latest emission time found, so each new window resumes where the last
        /// results ended.
        /// </summary>
        private DateTime initialDate;
        /// <summary>
        /// Days whose search showed the no-results panel. The list is created on first use and set
        /// back to null at the start of each run.
        /// </summary>
        private List<DateTime> NoDescargados;
        /// <summary>
        /// Catalog datasets are rebuilt at the start of each import and then filled file by file by
        /// FillAdditionalBooks. Afterwards the import* methods each show one of them in a popup
        /// when it has header rows.
        /// </summary>
        private CLS_BookDataset ClientsDataset;
        private CLS_BookDataset SuppliersDataset;
        private CLS_BookDataset TrabajadorDataset;
        private CLS_BookDataset ProductDataset;
        private CLS_BookDataset SupplierProductDataset;
        private CLS_BookDataset TrabajadorProductDataset;
        private DataTable FaltantesSAT;
        private DataTable ErroresSAT;
        /// <summary>
        /// Data access for the per-day download records. A new instance is created on every
        /// loadRegistros call and is also used by downloadComprobantes to save a finished day.
        /// </summary>
        private CLS_RegistroComprobantesDescargados_BAL registrosBAL;
        /// <summary>
        /// Records for the days checked in the grid when the download started, in selection order.
        /// currentDay indexes into this list.
        /// </summary>
        private List<CLS_RegistroComprobantesDescargados> registrosSeleciconados;
        /// <summary>
        /// Count of selected days, compared with currentDay to decide whether another login cycle
        /// is needed.
        /// </summary>
        private int selectedDays;
        /// <summary>
        /// Index of the day now being processed. It is incremented after each day's import, and
        /// reaching selectedDays ends the run on the logout page.
        /// </summary>
        private int currentDay;
        private int idComprobanteGuardado;
        /// <summary>
        /// Number of times the FIEL login form has been submitted. At 0, authenticate fills and
        /// submits the form; above 0, reaching the portal root counts as logged in. The error
        /// handler resets it to 0.
        /// </summary>
        private int numInicioSesion;
        /// <summary>
        /// Set after the FIEL button was clicked and the next page loaded. It tells authenticate
        /// that the certificate form is present and can be filled.
        /// </summary>
        private bool estaEnPaginaFIEL;
        /// <summary>
        /// Set by authenticate right after clicking the FIEL button. The next unmatched page load
        /// turns it into estaEnPaginaFIEL and calls authenticate again.
        /// </summary>
        private bool clicAFiel;
        private List<CLS_gMaestraInfo> FacturasInfoXDia = new List<CLS_gMaestraInfo>();
        private CLS_gMaestraSATFieldNames campos = new CLS_gMaestraSATFieldNames();
        /// <summary>
        /// Reads the stored FIEL data at load time.
        /// </summary>
        private CLS_FielTemporal_BAL FielBAL = new CLS_FielTemporal_BAL();
        /// <summary>
        /// FIEL data whose RFC and private-key password fill the login form. If it is null at load
        /// time, the form shows a message and closes.
        /// </summary>
        private CLS_FielTemporalInfo FielInfo;
        /// <summary>
        /// Path of the certificate file written by DowloadCerAndKey. It is placed into the login
        /// form and deleted by the error handler of SATBrowser_DocumentCompleted.
        /// </summary>
        private string rutaCer;
        /// <summary>
        /// Path of the key file, written, used and deleted together with rutaCer.
        /// </summary>
        private string rutaKey;
        /// <summary>
        /// Short date text of the day being downloaded. When a window starts on a different date,
        /// the download folder is emptied first. The download button resets it to "" so the first
        /// day always starts with an empty folder.
        /// </summary>
        private string FechaDeDescarga = "";

        public xANC200012() {
            InitializeComponent();
        }

        /// <summary>
        /// Fills the grid with 31 fixed records for January 2015, shown from day 31 down to day 1.
        /// Index i gives Dia = i + 1 and is marked downloaded when i is even, so days 1, 3, 5 … 31
        /// show as downloaded.
        /// </summary>
        private void loadGrid() {
            var list = new List<CLS_RegistroComprobantesDescargados>();
            for (var i = 0; i < 31; i++) {
                list.Add(new CLS_RegistroComprobantesDescargados() {
                    Dia =  i + 1,
                    Mes = 1,
                    Año = 2015,
                    Descargado = i%2 == 0,
                });
            }
            var data = list.OrderByDescending(x => x.Dia);
            gridControl1.DataSource = data;
        }

        /// <summary>
        /// Presets the period to today. The month index is one less than the month number, so March
        /// selects index 2, "Marzo". The Load handler calls this while bEnableEvents is false, so
        /// the change handlers skip and Load calls loadRegistros itself.
        /// </summary>
        private void loadDate() {
            YearspinEdit.EditValue = DateTime.Now.Year;
            MonthcomboBoxEdit.SelectedIndex = DateTime.Now.Month - 1;
        }

        /// <summary>
        /// Advances the login by one step, depending on where the browser is. Off the FIEL page, it
        /// clicks the FIEL button and sets clicAFiel. On the FIEL page with no submission yet, it
        /// fills and submits the form. On later calls, it navigates to the portal root, where
        /// SATBrowser_DocumentCompleted treats the load as logged in. If a click fails, it falls
        /// back to navigating to the root.
        /// </summary>
        private void authenticate() {
            try {
                if (estaEnPaginaFIEL) {
                    if (numInicioSesion == 0) {
                        // Counting the submission here means that the root page arriving
                        // afterwards is taken as a successful login rather than a fresh start.
                        numInicioSesion++;

                        // Matches the form inputs by their name attribute and writes the
                        // certificate path, key path, RFC and private-key password into them.
                        foreach (HtmlElement element in this.SATBrowser.Document.GetElementsByTagName("input")) {
                            switch (element.Name) {
                            case "certificate":
                                element.InnerText = rutaCer;
                                break;
                            case "privateKey":
                                element.InnerText = rutaKey;
                                break;
                            case "userID":
                                element.InnerText = FielInfo.RFC;
                                break;
                            case "privateKeyPassword":
                                element.InnerText = FielInfo.ClavePrivada;
                                break;
                            }
                        }

                        // The wait form is shown only for the submit call, because the finally
                        // block below closes it before this method returns.
                        if (!this.splashScreenManager1.IsSplashFormVisible) {
                            this.splashScreenManager1.ShowWaitForm();
                        }

                        if (!this.downloadFlag) {
                            this.splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", this.RFCtextEdit.Text));
                        }

                        // If the submit button is missing, clicking it throws, and the catch
                        // restarts from the portal root.
                        try {
                            SATBrowser.Document.GetElementById("submit").InvokeMember("Click");
                        }
                        catch {
                            SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                        }
                    }
                    else {
                        if (!this.splashScreenManager1.IsSplashFormVisible) {
                            this.splashScreenManager1.ShowWaitForm();
                        }

                        if (!this.downloadFlag) {
                            this.splashScreenManager1.SetWaitFormCaption("Iniciando sesión");
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("Usuario: {0}", this.RFCtextEdit.Text));
                        }

                        SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                    }
                }
                else {
                    // Clicking the FIEL option loads the certificate form. Setting clicAFiel makes
                    // the next page load call this method again with estaEnPaginaFIEL set.
                    try { //buttonFiel
                        SATBrowser.Document.GetElementById("buttonFiel").InvokeMember("Click");
                        clicAFiel = true;
                    }
                    catch {
                        SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                    }
                }
            }
            catch (Exception ex) {
                // Prefixes the method name to the message. The original exception object is not
                // kept.
                throw new Exception(String.Format("Authenticate: {0}", ex.Message));
            }
            finally {
                if (this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Logs out by navigating to the logout address. The resulting logout page reaches
        /// SATBrowser_DocumentCompleted, which logs in again while a download is pending or days
        /// remain. The wait form is left open for the next step to reuse or close.
        /// </summary>
        private void terminateSesion() {
            try {
                if (!this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.ShowWaitForm();
                }

                this.splashScreenManager1.SetWaitFormCaption("Conectando con el SAT");
                this.splashScreenManager1.SetWaitFormDescription("Este proceso pueder tardar algunos minutos...");
                Uri url = new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/logout.aspx?salir=y");
                SATBrowser.Navigate(url);
            }
            catch (Exception ex) {
                throw new Exception(String.Format("TerminateSesion: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Shows the stored day records for the chosen month and year, filtered to "ingreso" when
        /// Emitidos is checked and "egreso" otherwise. If none match, it saves two undownloaded
        /// records per day, one of each type, and calls itself once more to show them. For example,
        /// February 2016 has 29 days, so 58 records are saved and the second pass lists 29.
        /// </summary>
        private void loadRegistros() {
            try {
                if (!this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.ShowWaitForm();
                }

                this.splashScreenManager1.SetWaitFormCaption("Espere un segundo");
                this.splashScreenManager1.SetWaitFormDescription("Cargando los datos importados del mes...");

                // The old check marks refer to rows of the previous data source, so they are
                // cleared before the grid is rebound.
                if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0) {
                    TempGridCheckMarkSelection.ClearSelection();
                }

                registrosBAL = new CLS_RegistroComprobantesDescargados_BAL();
                List<CLS_RegistroComprobantesDescargados> data = registrosBAL.GetEntityObjectsByMesAño(MonthcomboBoxEdit.SelectedIndex + 1, Convert.ToInt32(YearspinEdit.EditValue));

                if (data != null && data.Count > 0) {
                    // Keeps only the records whose voucher type matches the selected radio button.
                    data = data.FindAll(x => string.Equals(x.TipoComprobante, (SendedradioButton.Checked) ? "ingreso" : "egreso")).ToList();
                }
         
                if (data != null && data.Count > 0) {
                    gridControl1.DataSource = data;
                }
                else {
                    // DaysInMonth bounds the loop, so leap years and 30-day months get the right
                    // number of days.
                    for (int i = 0; i < DateTime.DaysInMonth(Convert.ToInt32(YearspinEdit.EditValue), MonthcomboBoxEdit.SelectedIndex + 1); i++) {
                        var registro = new CLS_RegistroComprobantesDescargados();
                        registro.Año = Convert.ToInt32(YearspinEdit.EditValue);
                        registro.Mes = (MonthcomboBoxEdit.SelectedIndex + 1);
                        registro.Dia = i + 1;
                        registro.Descargado = false;
                        registro.TipoComprobante = "ingreso";
                        registrosBAL.save(registro);

                        registro = new CLS_RegistroComprobantesDescargados();
                        registro.Año = Convert.ToInt32(YearspinEdit.EditValue);
                        registro.Mes = (MonthcomboBoxEdit.SelectedIndex + 1);
                        registro.Dia = i + 1;
                        registro.Descargado = false;
                        registro.TipoComprobante = "egreso";
                        registrosBAL.save(registro);
                    }

                    // The second pass depends on the saves above being readable through
                    // GetEntityObjectsByMesAño.
                    loadRegistros();
                }
            }
            catch (Exception e) {
                // Only the message is kept when rethrowing; the caller shows it.
                throw new Exception(e.Message);
            }
            finally {
                if (this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Checks that the search page is usable by writing the window's start date into it. For
        /// "emitidas" it sets the start-date text; for anything else it sets the year drop-down.
        /// Any exception, such as a missing element leaving GetElementById null, yields false.
        /// </summary>
        private bool SesionIniciada(string tipo) {
            try {
                if (tipo == "emitidas") {
                    const string InputIDFechaI = "ctl00_MainContent_CldFechaInicial2_Calendario_text";
                    SATBrowser.Document.GetElementById(InputIDFechaI).InnerText = this.initialDate.ToString("dd/MM/yyyy");
                }
                else {
                    const string InputIDYear = "DdlAnio";
                    SATBrowser.Document.GetElementById(InputIDYear).SetAttribute("value", this.initialDate.Year.ToString());
                }

                return true;
            }
            catch {
                return false;
            }
        }

        /// <summary>
        /// Searches the issued-voucher page for the current day and returns all rows found. It
        /// selects the date search and waits until the RFC field is enabled. It then queries
        /// windows from initialDate onward: a window that hits the record-limit panel is halved;
        /// otherwise its rows are scraped and merged into TablaResultados, and the next window
        /// starts at the latest emission time. The loop ends on no results, a repeated last UUID,
        /// or when less than one second of the day is left.
        /// </summary>
        private DataTable getComprobantesEmitidos() {
            //tipos de busqueda 
            string InputIDRadioEmitidos = "ctl00_MainContent_RdoFechas";

            string InputIDRfc = "ctl00_MainContent_TxtRfcReceptor";
            string InputIDFechaI = "ctl00_MainContent_CldFechaInicial2_Calendario_text";
            string InputIDFechaF = "ctl00_MainContent_CldFechaFinal2_Calendario_text";
            string btnBuscar = "ctl00_MainContent_BtnBusqueda";
            const string lblProgress = "ctl00_MainContent_UpdateProgress1";

            string InputIDInitialHH = "ctl00_MainContent_CldFechaInicial2_DdlHora";
            string InputIDInitialmm = "ctl00_MainContent_CldFechaInicial2_DdlMinuto";
            string InputIDInitialSS = "ctl00_MainContent_CldFechaInicial2_DdlSegundo";

            string InputIDFinalHH = "ctl00_MainContent_CldFechaFinal2_DdlHora";
            string InputIDFinalmm = "ctl00_MainContent_CldFechaFinal2_DdlMinuto";
            string InputIDFinalSS = "ctl00_MainContent_CldFechaFinal2_DdlSegundo";

            const string NoResultados = "ctl00_MainContent_PnlNoResultados";

            try {
                // Starts with an empty table in the column layout the scraper fills.
                DataTable ResultadosSAT = CLS_SATBot.FormatTable();
                SATBrowser.Document.GetElementById(InputIDRadioEmitidos).InvokeMember("Click");

                // Polls with DoEvents so the page can keep loading while this code waits.
                while (true) {
                    System.Windows.Forms.Application.DoEvents();
                    HtmlElement rfcInput = this.SATBrowser.Document.GetElementById(InputIDRfc);

                    if ((rfcInput != null) && !string.Equals(rfcInput.GetAttribute("disabled"), "disabled")) {
                        // Builds midnight of the selected day from the day record at currentDay.
                        this.initialDate = new DateTime(this.registrosSeleciconados[this.currentDay].Año, this.registrosSeleciconados[this.currentDay].Mes, this.registrosSeleciconados[this.currentDay].Dia);
                        // For 5 March 2015 the first window ends at midnight of 6 March, and
                        // endOfDay is 5 March 23:59:59.
                        DateTime finalDate = initialDate.AddDays(1);
                        DateTime endOfDay = finalDate.AddSeconds(-1);
                        bool diaTerminado = false;
                        CLS_SATBot bot = new CLS_SATBot();
                        string uuid = "";
                        bool cancelDownload = false;

                        do {
                            if (!this.splashScreenManager1.IsSplashFormVisible) {
                                this.splashScreenManager1.ShowWaitForm();
                            }

                            string folder = "";
                            if (this.SendedradioButton.Checked) {
                                folder = this.generalConfig.FolderFacturasEmitidas;
                            }
                            else {
                                folder = this.generalConfig.FolderFacturasRecibidas;
                            }

                            // Since FechaDeDescarga is updated right after this check, only the
                            // first window of each new day empties the folder; later windows of
                            // the same day keep the files.
                            if (FechaDeDescarga != initialDate.ToShortDateString()) {
                                Array.ForEach(Directory.GetFiles(folder), File.Delete);
                            }

                            FechaDeDescarga = initialDate.ToShortDateString();
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("Fecha actual: {0}", FechaDeDescarga));
                            // Hours are written without padding, and minutes and seconds with two
                            // digits; 09:05:07 becomes "9", "05" and "07".
                            SATBrowser.Document.GetElementById(InputIDFechaI).InnerText = this.initialDate.ToString("dd/MM/yyyy");
                            SATBrowser.Document.GetElementById(InputIDInitialHH).SetAttribute("value", initialDate.Hour.ToString());
                            SATBrowser.Document.GetElementById(InputIDInitialmm).SetAttribute("value", initialDate.Minute.ToString("D2"));
                            SATBrowser.Document.GetElementById(InputIDInitialSS).SetAttribute("value", initialDate.Second.ToString("D2"));
                            SATBrowser.Document.GetElementById(InputIDFechaF).InnerText = finalDate.ToString("dd/MM/yyyy");
                            SATBrowser.Document.GetElementById(InputIDFinalHH).SetAttribute("value", (finalDate.Hour).ToString());
                            SATBrowser.Document.GetElementById(InputIDFinalmm).SetAttribute("value", finalDate.Minute.ToString("D2"));
                            SATBrowser.Document.GetElementById(InputIDFinalSS).SetAttribute("value", finalDate.Second.ToString("D2"));
                            SATBrowser.Document.GetElementById(btnBuscar).InvokeMember("Click");

                            // Counts polls, so that a hidden progress panel only counts as
                            // finished after more than 100000 polls.
                            int counter = 0;

                            // Ends only when both panels exist and either the progress panel's
                            // style is exactly "display: none;" after enough polls, or the
                            // no-results panel is displayed inline, which marks the day as having
                            // nothing to fetch.
                            while (true) {
                                Application.DoEvents();
                                HtmlElement prog = SATBrowser.Document.GetElementById(lblProgress);              
                                HtmlElement results = SATBrowser.Document.GetElementById(NoResultados);

                                if (prog != null && results != null) {

                                    if (string.Equals(prog.Style, "display: none;") && counter > 100000) {
                                        break;
                                    }

                                    if (string.Equals(results.Style, "text-align: center; display: inline;")) {
                                        cancelDownload = true;
                                        break;
                                    }

                                    counter++;
                                }
                            }

                            // When the portal shows its record-limit panel, the window is halved
                            // and retried from the same start. A full day of 86400 seconds first
                            // ends at 12:00:00, then at 06:00:00, and so on.
                            if (SATBrowser.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros") != null) {
                                TimeSpan delta = finalDate - initialDate;
                                finalDate = initialDate.AddSeconds(delta.TotalSeconds/2);
                            }
                            else {
                                // After a window fits under the limit, the next one reaches to the
                                // end of the day again.
                                finalDate = endOfDay;
                                bot.getResultsDataTable(SATBrowser, ResultadosSAT);

                                // A day with no results is recorded in NoDescargados and ends the
                                // loop after this pass.
                                if (cancelDownload) {
                                    if (NoDescargados == null) {
                                        NoDescargados = new List<DateTime>();
                                    }
                                    NoDescargados.Add(initialDate);
                                    diaTerminado = true;
                                }

                                if (ResultadosSAT.Rows.Count > 0) {
                                    if (this.splashScreenManager1.IsSplashFormVisible) {
                                        this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                        this.splashScreenManager1.SetWaitFormDescription(string.Format("{0} Comprobantes encontrados...", ResultadosSAT.Rows.Count));
                                    }

                                    //agregar al grid de la forma
                                    foreach ( DataRow row in ResultadosSAT.Rows) {
                                        DataRow[] foundRows; // se verifica que el rows no exista dentro del grid
                                        // Overlapping windows return the same vouchers again, so a
                                        // row is copied into TablaResultados only if its UUID is
                                        // not there yet.
                                        foundRows = TablaResultados.Select(String.Format("UUID = '{0}'", row["UUID"]), "", DataViewRowState.CurrentRows);

                                        if (foundRows == null || foundRows.Length == 0) {
                                            TablaResultados.ImportRow(row);
                                        }
                                    }

                                    SetProgramMessage(string.Format("{0} Comprobantes encontrados...", ResultadosSAT.Rows.Count));

                                    // If the last row has the same UUID as after the previous
                                    // pass, the window produced nothing new and the day ends;
                                    // otherwise the search moves on.
                                    if (!string.Equals(uuid.ToUpper(), ResultadosSAT.Rows[ResultadosSAT.Rows.Count - 1]["UUID"].ToString().ToUpper())) {
                                        initialDate = Convert.ToDateTime(ResultadosSAT.Rows[ResultadosSAT.Rows.Count - 1]["Fecha de Emisión"]);
                                        uuid = ResultadosSAT.Rows[ResultadosSAT.Rows.Count - 1]["UUID"].ToString().ToUpper();

                                        // The next window starts at the latest emission time among
                                        // all rows, which replaces the value just taken from the
                                        // last row.
                                        var date = ResultadosSAT.AsEnumerable().Select(col => Convert.ToDateTime(col.Field<object>("Fecha de Emisión"))).OrderByDescending(p => p.Ticks).FirstOrDefault();
                                        initialDate = date;
                                    }
                                    else {
                                        diaTerminado = true;
                                    }

                                }
                            }
                            if (diaTerminado) {
                                break;
                            }
                            // Stops once the start is within one second of 23:59:59, because no
                            // later window is left in the day.
                            TimeSpan delta2 = endOfDay - initialDate;

                            if (delta2.TotalSeconds <= 1) {
                                break;
                            }
                        }
                        while (true);
                        // Returns every row scraped for the day; downloadComprobantes receives
                        // them through Comprobantes.
                        return ResultadosSAT;
                    }


                }
            }
            catch (Exception e) {
                // Prefixes the method name so that errors from the two search methods can be told
                // apart.
                throw new Exception(string.Format("GetComprobantesEmitidos: {0}", e.Message));
            }
        }

        /// <summary>
        /// Searches the received-voucher page for the current day in the same way as
        /// getComprobantesEmitidos. This page takes a year, month and day drop-down plus start and
        /// end times within that one day, so the first window ends at 23:59:59 rather than at the
        /// next midnight. Halving that window moves its end from 23:59:59 to 11:59:59.
        /// </summary>
        private DataTable getComprobantesRecibidos() {
            //tipos de busqueda 
            var InputIDRadioRecibidos = "ctl00_MainContent_RdoFechas";

            var InputIDRfc = "ctl00_MainContent_TxtRfcReceptor";
            // The year drop-down is looked up by a bare id, while the other fields use the page's
            // prefixed ids.
            var InputIDYear = "DdlAnio";
            var InputIDMonth = "ctl00_MainContent_CldFecha_DdlMes";
            var InputIDDay = "ctl00_MainContent_CldFecha_DdlDia";
            var InputIDInitialHH = "ctl00_MainContent_CldFecha_DdlHora";
            var InputIDInitialmm = "ctl00_MainContent_CldFecha_DdlMinuto";
            var InputIDInitialSS = "ctl00_MainContent_CldFecha_DdlSegundo";
            var InputIDFinalHH = "ctl00_MainContent_CldFecha_DdlHoraFin";
            var InputIDFinalmm = "ctl00_MainContent_CldFecha_DdlMinutoFin";
            var InputIDFinalSS = "ctl00_MainContent_CldFecha_DdlSegundofin";

            var btnBuscar = "ctl00_MainContent_BtnBusqueda";
            var lblProgress = "ctl00_MainContent_UpdateProgress1";
            var NoResultados = "ctl00_MainContent_PnlNoResultados";

            try {
                DataTable ResultadosSAT = CLS_SATBot.FormatTable();
                SATBrowser.Document.GetElementById(InputIDRadioRecibidos).InvokeMember("Click");

                while (true) {
                    Application.DoEvents();
                    HtmlElement rfcInput = this.SATBrowser.Document.GetElementById(InputIDRfc);

                    if ((rfcInput != null) && !string.Equals(rfcInput.GetAttribute("disabled"), "disabled")) {
                        // Midnight of the selected day, taken from the record at currentDay.
                        this.initialDate = new DateTime(this.registrosSeleciconados[this.currentDay].Año, this.registrosSeleciconados[this.currentDay].Mes, this.registrosSeleciconados[this.currentDay].Dia);
                        DateTime dt = this.initialDate.AddDays(1);
                        DateTime endOfDay = dt.AddSeconds(-1);
                        // The end of the window starts as 23:59:59 of the same day, equal to
                        // endOfDay.
                        DateTime finalDate = this.initialDate.AddDays(1);
                        finalDate = finalDate.AddSeconds(-1);
                        bool diaTerminado = false;
                        CLS_SATBot bot = new CLS_SATBot();
                        string uuid = "";
                        bool cancelDownload = false;

                        do {
                            if (!this.splashScreenManager1.IsSplashFormVisible) {
                                this.splashScreenManager1.ShowWaitForm();
                            }

                            string folder = "";
                            if (this.SendedradioButton.Checked) {
                                folder = this.generalConfig.FolderFacturasEmitidas;
                            }
                            else {
                                folder = this.generalConfig.FolderFacturasRecibidas;
                            }

                            // As on the issued page, the folder is emptied only when the download
                            // date changes.
                            if (FechaDeDescarga != initialDate.ToShortDateString()) {
                                Array.ForEach(Directory.GetFiles(folder), File.Delete);
                            }
                            FechaDeDescarga = initialDate.ToShortDateString();
                            this.splashScreenManager1.SetWaitFormDescription(string.Format("Fecha actual: {0}", FechaDeDescarga));

                            // The month is written without padding and the day with two digits, so
                            // 5 March gives "3" and "05".
                            SATBrowser.Document.GetElementById(InputIDYear).SetAttribute("value", initialDate.Year.ToString());
                            SATBrowser.Document.GetElementById(InputIDMonth).SetAttribute("value", initialDate.Month.ToString());
                            SATBrowser.Document.GetElementById(InputIDDay).SetAttribute("value", initialDate.Day.ToString("D2"));
                            SATBrowser.Document.GetElementById(InputIDInitialHH).SetAttribute("value", initialDate.Hour.ToString());
                            SATBrowser.Document.GetElementById(InputIDInitialmm).SetAttribute("value", initialDate.Minute.ToString("D2"));
                            SATBrowser.Document.GetElementById(InputIDInitialSS).SetAttribute("value", initialDate.Second.ToString("D2"));
                            SATBrowser.Document.GetElementById(InputIDFinalHH).SetAttribute("value", finalDate.Hour.ToString());
                            SATBrowser.Document.GetElementById(InputIDFinalmm).SetAttribute("value", finalDate.Minute.ToString("D2"));
                            SATBrowser.Document.GetElementById(InputIDFinalSS).SetAttribute("value", finalDate.Second.ToString("D2"));
                            SATBrowser.Document.GetElementById(btnBuscar).InvokeMember("Click");

                            int counter = 0;

                            // Same wait as on the issued page: progress hidden after more than
                            // 100000 polls, or the no-results panel displayed inline.
                            while (true) {
                                Application.DoEvents();
                                HtmlElement prog = SATBrowser.Document.GetElementById(lblProgress);
                                HtmlElement results = SATBrowser.Document.GetElementById(NoResultados);

                                if (prog != null && results != null) {

                                    if (string.Equals(prog.Style, "display: none;") && counter > 100000) {
                                        break;
                                    }

                                    if (string.Equals(results.Style, "text-align: center; display: inline;")) {
                                        cancelDownload = true;
                                        break;
                                    }

                                    counter++;
                                }
                            }


                            // An 86399-second window starting at midnight is halved to end near
                            // 11:59:59, and its start stays the same.
                            if (SATBrowser.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros") != null) {
                                TimeSpan delta = finalDate - initialDate;
                                finalDate = initialDate.AddSeconds(delta.TotalSeconds/2);
                            }
                            else {
                                finalDate = endOfDay;
                                // Scrapes the page once the window is no longer over the limit.
                                bot.getResultsDataTable(SATBrowser, ResultadosSAT);

                                if (cancelDownload) {
                                    if (NoDescargados == null) {
                                        NoDescargados = new List<DateTime>();
                                    }
                                    NoDescargados.Add(initialDate);
                                    diaTerminado = true;
                                }

                                if (ResultadosSAT.Rows.Count > 0) {
                                    if (this.splashScreenManager1.IsSplashFormVisible) {
                                        this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                        this.splashScreenManager1.SetWaitFormDescription(string.Format("{0} Comprobantes encontrados...", ResultadosSAT.Rows.Count));
                                    }

                                    //agregar al grid de la forma
                                    foreach (DataRow row in ResultadosSAT.Rows) {
                                        DataRow[] foundRows; // se verifica que el rows no exista dentro del grid

                                        
                                        foundRows = TablaResultados.Select(String.Format("UUID = '{0}'", row["UUID"]), "", DataViewRowState.CurrentRows);

                                        if (foundRows == null || foundRows.Length == 0) {
                                            TablaResultados.ImportRow(row);
                                        }
                                    }

                                    SetProgramMessage(string.Format("{0} Comprobantes encontrados...", ResultadosSAT.Rows.Count));

                                    // A repeated last UUID means no progress was made, so the day
                                    // is finished.
                                    if (!string.Equals(uuid.ToUpper(), ResultadosSAT.Rows[ResultadosSAT.Rows.Count - 1]["UUID"].ToString().ToUpper())) {
                                        initialDate = Convert.ToDateTime(ResultadosSAT.Rows[ResultadosSAT.Rows.Count - 1]["Fecha de Emisión"]);
                                        uuid = ResultadosSAT.Rows[ResultadosSAT.Rows.Count - 1]["UUID"].ToString().ToUpper();

                                        var date = ResultadosSAT.AsEnumerable().Select(col => Convert.ToDateTime(col.Field<object>("Fecha de Emisión"))).OrderByDescending(p => p.Ticks).FirstOrDefault();
                                        initialDate = date;
                                    }
                                    else {
                                        diaTerminado = true;
                                    }

                                }
                            }
                            if (diaTerminado) {
                                break;
                            }
                            // Less than one second left before 23:59:59 ends the day's search.
                            TimeSpan delta2 = endOfDay - initialDate;

                            if (delta2.TotalSeconds <= 1) {
                                break;
                            }

                           
                        }
                        while (true);
                        // Rows gathered over all windows of the day.
                        return ResultadosSAT;
                    }

                }
            }
            catch (Exception e) {
                // Marks received-page errors with this method's name.
                throw new Exception(string.Format("GetComprobantesRecibidos: {0}", e.Message));
            }
        }

        /// <summary>
        /// Downloads the XML of every row in dt into the folder for the selected type, using the
        /// browser session's cookies, while a file watcher reports progress. Rows still lacking XML
        /// are saved from their grid data through importFaltantes. When the run is not batched, it
        /// imports the files, shows the catalog popups, marks the day downloaded and logs out,
        /// which leads to the next day. With two days selected, the first call moves currentDay to
        /// 1 and the second to 2, and the logout page then finishes the run.
        /// </summary>
        private void downloadComprobantes(DataTable dt) {
            try {
                //Obtiene las cookies válidas
                string cookies = XMLSATHandler.getCookie(SATBrowser.Document.Url.ToString());

                // The folder follows the radio button, matching the one the search methods
                // emptied.
                string folder = "";
                if (this.SendedradioButton.Checked) {
                    folder = this.generalConfig.FolderFacturasEmitidas;
                }
                else {
                    folder = this.generalConfig.FolderFacturasRecibidas;
                }

                // With an empty folder setting, nothing is downloaded or imported.
                if (!string.IsNullOrEmpty(folder)) {
                    if (!Directory.Exists(folder)) {
                        Directory.CreateDirectory(folder);
                    }

                    if (!this.splashScreenManager1.IsSplashFormVisible) {
                        this.splashScreenManager1.ShowWaitForm();
                    }

                    this.splashScreenManager1.SetWaitFormCaption(string.Format("Descargando {0}...", FechaDeDescarga));

                    // The watcher counts created XML files to update the progress text and mark
                    // rows as downloaded; its events run on the form's thread.
                    FileSystemWatcher fw = new FileSystemWatcher { Path = folder, Filter = "*.xml", SynchronizingObject = this };
                    // onCreated counts each new XML file and marks its row in TablaResultados.
                    fw.Created += this.onCreated;
                    fw.EnableRaisingEvents = true;

                    try {
                        XMLSATHandler xmlHandler = new XMLSATHandler();
                        // Downloads the rows of dt into the folder, passing the session cookies.
                        xmlHandler.ParallelDownload(dt, folder, cookies);

                        // Rows whose XML column is still null after the download are saved from
                        // their table data and counted as imported.
                        DataRow[] nulls = dt.Select("[XML] is null");
                        if (nulls != null && nulls.Length > 0) {
                            this.importFaltantes(nulls);
                        }
                    }
                    finally {
                        // Stopping and unsubscribing the watcher before the import keeps onCreated
                        // from running during the import.
                        fw.EnableRaisingEvents = false;
                        fw.Created -= this.onCreated;
                        fw.Dispose();
                    }

                    int totalComprobantes = 0;

                    if (!this.isBatched) {
                        if (this.splashScreenManager1.IsSplashFormVisible) {
                            this.splashScreenManager1.CloseWaitForm();
                        }

                        // Cleared before the import so that the next arrival at a query page
                        // searches the next day instead of downloading again.
                        this.downloadFlag = false;
                        // The order matters: import fills the catalog datasets that the six popups
                        // below read, and the error list is offered last.
                        this.import(folder, out totalComprobantes);
                        this.importClients();
                        this.importSuppliers();
                        this.importWorkers();
                        this.importProducts();
                        this.importSupplierProducts();
                        this.importWorkerProducts();
                        this.showErrors();

                        // True for every day of the run, including the last, because the check
                        // comes before currentDay is incremented.
                        if (this.currentDay < selectedDays) {
                            this.registrosSeleciconados[currentDay].Descargado = true;
                            if (dt.Rows.Count > 0) {
                                // The last row's emission date is stored as the day's latest
                                // voucher time.
                                this.registrosSeleciconados[currentDay].FechaUltimoComprobante = Convert.ToDateTime(dt.Rows[dt.Rows.Count - 1]["Fecha de Emisión"]);
                            }
                            // Counts only files that imported successfully, not the rows found.
                            this.registrosSeleciconados[currentDay].TotalComprobantes = totalComprobantes; //numero total descargado en dicho dia
                            this.registrosBAL.save(this.registrosSeleciconados[currentDay]);
                            this.gridView1.RefreshData();
                            Application.DoEvents();
                            // Moves the grid focus one row down, to follow the advance to the next
                            // day.
                            this.gridView1.MoveNext();
                            this.currentDay++;
                            this.downloadFlag = false;
                            // Logging out makes the logout page's handler log in again for the
                            // next day, or finish the run when none are left.
                            this.terminateSesion();
                        }
                        else {
                            // Reached only when this is called with currentDay already at
                            // selectedDays; it shows the summary and the last voucher date.
                            this.update = true;
                            this.ShowResults();
                            var message = "Descarga terminada correctamente";

                            if (dt != null && dt.Rows.Count > 0) {
                                message = string.Format(@"Fecha del último comprobante: {0}", dt.Rows[dt.Rows.Count - 1]["Fecha de Emisión"]);
                            }

                            MessageBox.Show(message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
            }
            catch (TimeoutException) {
                this.authenticate();
            }
            catch (Exception ex) {
                // Only the message is kept; the page-load handler shows it.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Imports every XML file in the folder into the database. Each file is matched to its
        /// TablaResultados row by the file name up to the first dot, so "1234-ABCD.xml" looks up
        /// UUID "1234-ABCD". For each file it builds and imports the voucher, gathers catalog
        /// entries, writes a log record and sets Importado and Resultado. totalComprobantes counts
        /// the successes, and all files in the current type's folder are deleted at the end.
        /// </summary>
        private void import(string folder, out int totalComprobantes) {
            totalComprobantes = 0;

            if (!string.IsNullOrEmpty(folder)) {
                try {
                    CLS_MAESTRA maestra = new CLS_MAESTRA();
                    string tableName = maestra.GetHeaderTableName("gComprobanteSATENC");

                    if (!this.splashScreenManager1.IsSplashFormVisible) {
                        this.splashScreenManager1.ShowWaitForm();
                    }

                    this.splashScreenManager1.SetWaitFormCaption(string.Format("Importando {0}...", FechaDeDescarga));
                    this.splashScreenManager1.SetWaitFormDescription("");

                    int archivoActual = 1;
                    CLS_Bitacora_BAL bitacoraBal = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();
                    DirectoryInfo info = new DirectoryInfo(folder);
                    CLS_gMaestraSAT_BAL maestraBal = new CLS_gMaestraSAT_BAL();
                    // The catalog datasets start fresh for each import and collect entries from
                    // every file of the day.
                    ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, maestraBal.ConnectionString);
                    SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, maestraBal.ConnectionString);
                    TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, maestraBal.ConnectionString);
                    ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, maestraBal.ConnectionString);
                    SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, maestraBal.ConnectionString);
                    TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, maestraBal.ConnectionString);
                    FileInfo[] files = info.GetFiles("*.xml");

                    // The status columns are added once and shared with importFaltantes, which
                    // adds them only if missing.
                    if (!TablaResultados.Columns.Contains("Importado")) {
                        TablaResultados.Columns.Add("Importado", typeof(bool));
                    }

                    if (!TablaResultados.Columns.Contains("Resultado")) { 
                        TablaResultados.Columns.Add("Resultado", typeof(string));
                    }

                    foreach (FileInfo fileInfo in files) {

                        DataRow[] row;
                        // When no row has this UUID, row[0] below throws, and the catch records
                        // the failure only in the log record.
                        row = TablaResultados.Select(String.Format("UUID = '{0}'", fileInfo.Name.Substring(0, fileInfo.Name.IndexOf('.'))), "", DataViewRowState.CurrentRows);

                        try {
                            this.splashScreenManager1.SetWaitFormDescription(string.Format(" {0} de {1} comprobantes", archivoActual, files.Length));
                            Application.DoEvents();
                            CLS_gMaestraInfo comprobante = new CLS_gMaestraInfo();
                            // The voucher fields are filled from the scraped row together with the
                            // configuration and company data.
                            comprobante = CLS_SATBot.GetgMaestraInfoFromData(comprobante, row[0], this.generalConfig, this.CompanyInfo);

                            // Passed by ref, so the import can replace the voucher and the log
                            // record that are used below.
                            maestraBal.ImportComprobante(ref comprobante, ref bitacora, this.CompanyInfo, fileInfo, row[0]);

                            //Agregar todos los catalogos al finalizar uno comprobante
                            CLS_AdditionalComponentsBAL additionalBAl = new CLS_AdditionalComponentsBAL();
                            // Catalog errors are appended to Resultado and do not stop the file
                            // from counting as imported.
                            try { 
                            additionalBAl.FillAdditionalBooks(comprobante.Origen, fileInfo.FullName, ref this.ClientsDataset, ref this.SuppliersDataset, ref this.TrabajadorDataset, ref this.ProductDataset, ref this.SupplierProductDataset, ref this.TrabajadorProductDataset);
                            }
                            catch (Exception ex) { //Para que no detenga la importación
                                if (row != null && row.Length > 0) {
                                    row[0]["Resultado"] = string.Format("{0} - {1}", row[0]["Resultado"], ex.Message);
                                }
                            }

                            //fill bitacora
                            bitacora.FileName = fileInfo.Name;
                            bitacora.FechaImportacion = DateTime.Now;
                            // An empty string is stored when the voucher or its XML is missing.
                            bitacora.XML = comprobante == null || string.IsNullOrEmpty(comprobante.XML) ? "" : comprobante.XML;
                            bitacora.FullFileName = fileInfo.FullName;
                            // An empty origin is logged as "Desconocido".
                            bitacora.Origen = string.IsNullOrEmpty(comprobante.Origen) ? "Desconocido" : comprobante.Origen;
                            bitacora.FechaDeEvento = DateTime.Now;
                            bitacora.Usuario = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login;
                            bitacora.Evento = "Importación";
                            // Advances only on this path, so after a failed file the next progress
                            // text shows the same position again.
                            archivoActual++;

                            if (bitacora != null) {
                                bitacoraBal.Save(bitacora);
                            }

                            // A file counts as imported only when it matched a result row.
                            if (row != null && row.Length > 0) {
                                row[0]["Importado"] = true;
                                row[0]["Resultado"] = string.Format("{0} - {1}", row[0]["Resultado"], "OK");
                                totalComprobantes++;
                            }
                        }
                        catch (Exception ex2) {
                            // On failure the row keeps only the error message, and the log record
                            // gets the message and fresh timestamps.
                            if (row != null && row.Length > 0) {
                                row[0]["Importado"] = false;
                                row[0]["Resultado"] = ex2.Message;
                            }

                            if (bitacora != null) {
                                bitacora.Message = ex2.Message;
                                bitacora.FechaImportacion = DateTime.Now;
                                bitacora.FechaDeEvento = DateTime.Now;
                                bitacoraBal.Save(bitacora);
                            }
                        }
                    }
                }
                catch (Exception ex3) {
                    // Errors outside the per-file loop are shown and not rethrown, so the caller
                    // continues with the count reached so far.
                    MessageBox.Show(ex3.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally {
                    if (this.splashScreenManager1.IsSplashFormVisible) {
                        this.splashScreenManager1.CloseWaitForm();
                    }

                    // The downloaded files are deleted whether or not the import succeeded,
                    // leaving the folder empty for the next day.
                    if (this.SendedradioButton.Checked) {
                        Array.ForEach(Directory.GetFiles(this.generalConfig.FolderFacturasEmitidas), File.Delete);
                    }
                    else {
                        Array.ForEach(Directory.GetFiles(this.generalConfig.FolderFacturasRecibidas), File.Delete);
                    }
                }
            }
            else {
                // A missing folder setting is an error here, while downloadComprobantes just skips
                // the download.
                throw new Exception("No se pudo encontrar el directorio de origen");
            }
        }

        /// <summary>
        /// For each row of FaltantesSAT, flags an existing voucher with the same UUID as cancelled,
        /// or saves a new voucher built from the row's columns. The total is parsed after removing
        /// "$" and ",", so "$1,234.50" becomes 1234.5 under the current culture.
        /// </summary>
        private void importFaltantes() {
            try {
                if (!this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.ShowWaitForm();
                }

                this.splashScreenManager1.SetWaitFormCaption("Verificando Cancelados.");
                this.splashScreenManager1.SetWaitFormDescription("");

                if (FaltantesSAT != null && FaltantesSAT.Rows.Count > 0) {
                    CLS_gMaestraSAT_BAL bal = new CLS_gMaestraSAT_BAL();
                    foreach (DataRow f in this.FaltantesSAT.Rows) {
                        if (bal.ExistComprobante(f["UUID"].ToString())) {
                            CLS_gMaestraInfo m = bal.GetEntityObjectsByUUID(f["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                            m.Cancelado = true;
                            bal.Save(m);
                        }
                        else {
                            var comprobante = new CLS_gMaestraInfo {
                                uuid = f["UUID"].ToString(),
                                RFCEmisor = f["RFC Emisor"].ToString(),
                                RFCReceptor = f["RFC Receptor"].ToString(),
                                RazonSocialEmisor = f["Razón Social Emisor"].ToString(),
                                RazonSocialReceptor = f["Razón Social Receptor"].ToString(),
                                FechaFacturacion = Convert.ToDateTime(f["Fecha de Emisión"]),
                                FechaTimbrado = Convert.ToDateTime(f["Fecha de Timbrado"]),
                                Total = Convert.ToDouble(f["Total"].ToString().Replace("$", "").Replace(",", "")),
                                TipoComprobante = f["Tipo Comprobante"].ToString().ToUpper(),
                                Cancelado = string.Equals(f["Estado"].ToString().ToUpper(), "CANCELADO")
                            };
                            bal.Save(comprobante);
                        }
                    }
                }
            }
            catch (Exception e) {
                MessageBox.Show(e.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally {
                if (this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Saves the rows that have no XML. A UUID already stored is flagged as cancelled.
        /// Otherwise a voucher is built from the row with a placeholder XML of one space, given a
        /// month and year, an origin and the unclassified group for that origin and type, saved,
        /// and its row marked Importado with Resultado "OK". An exception skips the remaining rows
        /// and is shown as a message.
        /// </summary>
        private void importFaltantes(DataRow[] rows) {
            try {
                if (!this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.ShowWaitForm();
                }

                this.splashScreenManager1.SetWaitFormCaption("Verificando Cancelados.");
                this.splashScreenManager1.SetWaitFormDescription("");
                CLS_gMaestraSAT_BAL bal = new CLS_gMaestraSAT_BAL();

                foreach (DataRow f in rows) {
                    // Finds the summary row to mark. The row is expected to exist, because these
                    // rows come from the same search results.
                    DataRow[] row = TablaResultados.Select(String.Format("UUID = '{0}'", f["UUID"]), "", DataViewRowState.CurrentRows);
                    if (bal.ExistComprobante(f["UUID"].ToString())) {
                        CLS_gMaestraInfo gMaestraInfo2 = bal.GetEntityObjectsByUUID(f["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                        gMaestraInfo2.Cancelado = true;
                        bal.Save(gMaestraInfo2);
                        if (!TablaResultados.Columns.Contains("Importado")) {
                            TablaResultados.Columns.Add("Importado", typeof(bool));
                        }

                        row[0]["Importado"] = true;
                    }
                    else {
                        CLS_AgrupacionesBAL agrupacionesBAL = new CLS_AgrupacionesBAL();

                        CLS_gMaestraInfo m = new CLS_gMaestraInfo {
                            uuid = f["UUID"].ToString(),
                            RFCEmisor = f["RFC Emisor"].ToString(),
                            RFCReceptor = f["RFC Receptor"].ToString(),
                            RazonSocialEmisor = f["Razón Social Emisor"].ToString(),
                            RazonSocialReceptor = f["Razón Social Receptor"].ToString(),
                            FechaFacturacion = Convert.ToDateTime(f["Fecha de Emisión"]),
                            FechaTimbrado = Convert.ToDateTime(f["Fecha de Timbrado"]),
                            Total = Convert.ToDouble(f["Total"].ToString().Replace("$", "").Replace(",", "")),
                            TipoComprobante = f["Tipo Comprobante"].ToString().ToUpper(),
                            Cancelado = string.Equals(f["Estado"].ToString().ToUpper(), "CANCELADO"),
                            XML = " "
                        };
                        // "Fecha de Timbrado" or an empty setting dates the voucher by stamping
                        // time; any other value uses the emission date.
                        DateTime fecha = string.Equals(this.generalConfig.TipoFecha, "Fecha de Timbrado") ? Convert.ToDateTime(m.FechaTimbrado) : (string.IsNullOrEmpty(this.generalConfig.TipoFecha) ? Convert.ToDateTime(m.FechaTimbrado) : m.FechaFacturacion);
                        // Stores the Spanish month name, such as "Marzo" for month 3, the same
                        // text the month combo shows.
                        m.Mes = this.getMonthName(fecha.Month);
                        m.Año = fecha.Year;

                        // A voucher issued by the company's own RFC counts as a client voucher;
                        // all others count as supplier vouchers.
                        if (string.Equals(m.RFCEmisor, this.RFCtextEdit.EditValue.ToString().ToUpper())) {
                            m.Origen = "Clientes";
                        }
                        else {
                            m.Origen = "Proveedores";
                        }

                        m.AgrupacionId = agrupacionesBAL.GetAgrupacionSinClasificar(m.Origen, m.TipoComprobante).Id;
                        bal.Save(m);
                        if (!TablaResultados.Columns.Contains("Importado")) {
                            TablaResultados.Columns.Add("Importado", typeof(bool));
                        }

                        if (!TablaResultados.Columns.Contains("Resultado")) {
                            TablaResultados.Columns.Add("Resultado", typeof(string));
                        }

                        row[0]["Importado"] = true;
                        row[0]["Resultado"] = "OK";
                    }
                }
            }
            catch (Exception e2) {
                MessageBox.Show(e2.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally {
                if (this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.CloseWaitForm();
                }
            }
        }

        /// <summary>
        /// Maps 1 to 12 to Spanish month names in the order of the month combo. Any other number,
        /// such as 0 or 13, returns "".
        /// </summary>
        private string getMonthName(int month) {
            switch (month) {
            case 1:
                return "Enero";
            case 2:
                return "Febrero";
            case 3:
                return "Marzo";
            case 4:
                return "Abril";
            case 5:
                return "Mayo";
            case 6:
                return "Junio";
            case 7:
                return "Julio";
            case 8:
                return "Agosto";
            case 9:
                return "Septiembre";
            case 10:
                return "Octubre";
            case 11:
                return "Noviembre";
            case 12:
                return "Diciembre";
            default:
                return "";
            }
        }

        /// <summary>
        /// Asks whether to list ErroresSAT when it has rows, and shows it in the results dialog
        /// only if the user answers Yes.
        /// </summary>
        private void showErrors() {
            if (ErroresSAT != null && ErroresSAT.Rows.Count > 0) {
                    if (MessageBox.Show(string.Format("No se han podido descargar {0} comprobantes. Desea visualizarlos?", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes) {
                    using (xANR120010 frmErrors = new xANR120010()) {
                        frmErrors.setDatasource(ErroresSAT);
                        frmErrors.ShowDialog();
                    }
                }
            }
        }

        /// <summary>
        /// Shows TablaResultados, with the status columns added during import, in the results
        /// dialog under a summary title.
        /// </summary>
        private void ShowResults() {
            using (xANR120010 frmErrors = new xANR120010 { Text = "RESUMEN DE LA DESCARGA" }) {
                frmErrors.setDatasource(TablaResultados);
                frmErrors.ShowDialog();
            }
        }

        /// <summary>
        /// Opens the catalog popup for the gathered client rows only when there are any, passing
        /// the state of the Clientes check box. Errors are shown, not rethrown, so the other
        /// catalog steps still run.
        /// </summary>
        private void importClients() {
            try {
                if (ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0) {
                    using (xANC180010 frmClientPopup = new xANC180010(ClientsDataset.HeaderTable, ClientsCheckEdit.Checked)) {
                        frmClientPopup.Text = @"Clientes";
                        frmClientPopup.ShowDialog();
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Same as importClients, for the supplier rows and the Proveedores check box.
        /// </summary>
        private void importSuppliers() {
            try {
                if (SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0) {
                    using (xANC180010 frmClientPopup = new xANC180010(SuppliersDataset.HeaderTable, SupplierCheckEdit.Checked)) {
                        frmClientPopup.Text = @"Proveedores";
                        frmClientPopup.ShowDialog();
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Same pattern, for the worker rows and the Trabajadores check box.
        /// </summary>
        private void importWorkers() {
            try {
                if (TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0) {
                    using (xANC180010 frmClientPopup = new xANC180010(TrabajadorDataset.HeaderTable, WorkerCheckEdit.Checked)) {
                        frmClientPopup.Text = @"Trabajadores";
                        frmClientPopup.ShowDialog();
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Opens the product popup for the product rows, passing the Productos check box.
        /// </summary>
        private void importProducts() {
            try {
                if (ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0) {
                    using (xANC190010 frmClientPopup = new xANC190010(ProductDataset.HeaderTable, ProducCheckEdit.Checked)) {
                        frmClientPopup.Text = @"Productos";
                        frmClientPopup.ShowDialog();
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Product popup for supplier product rows, with the Productos Proveedor check box.
        /// </summary>
        private void importSupplierProducts() {
            try {
                if (SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0) {
                    using (xANC190010 frmClientPopup = new xANC190010(SupplierProductDataset.HeaderTable, SupplierProcutCheckEdit.Checked)) {
                        frmClientPopup.Text = @"Productos Proveedores";
                        frmClientPopup.ShowDialog();
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Product popup for worker product rows, with the Productos Trabajador check box.
        /// </summary>
        private void importWorkerProducts() {
            try {
                if (TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0) {
                    using (xANC190010 frmClientPopup = new xANC190010(TrabajadorProductDataset.HeaderTable, WorkerProductCheckEdit.Checked)) {
                        frmClientPopup.Text = @"Productos Trabajador";
                        frmClientPopup.ShowDialog();
                    }
                }
            }
            catch (Exception ex) {
                MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Writes the FIEL certificate and key to disk and keeps their paths for the login form. It
        /// returns false when no FIEL is stored or any step throws. The local FielInfo hides the
        /// field of the same name, so the field is not changed here.
        /// </summary>
        private bool DowloadCerAndKey(CLS_FielTemporalInfo Fiel) {
            try {
                CLS_FIEL_BAL BAL = new CLS_FIEL_BAL("");
                var FielInfo = BAL.GetFiel();
                if (FielInfo == null) { 
                    return false;
                }

                FielInfo.SaveToDisk();
                rutaCer = FielInfo.CerFilePath;
                rutaKey = FielInfo.KeyFilePath;

                return true;
            }
            catch {
                return false;
            }
        }

        /// <summary>
        /// Prepares the form once, with events off so that the edits made here do not start their
        /// handlers. It loads the FIEL data, the period, the day records, the configuration and the
        /// company, then creates the browser and opens the portal. On this first page load
        /// numInicioSesion is 0 and clicAFiel is false, so nothing happens until the download
        /// button calls authenticate.
        /// </summary>
        private void xANC200012_Load(object sender, EventArgs e) {
            if (this.bEnableEvents) {
                this.bEnableEvents = false;
                try {
                    FielInfo = FielInfo = FielBAL.GetFIELInfo();
                    if (FielInfo == null) {
                        MessageBox.Show("Primero debe configurar FIEL");
                        this.Close();
                    }

                    // The period has to be set before loadRegistros, which reads the month and
                    // year controls.
                    this.loadDate();
                    this.loadRegistros();
                    this.FormNameBarStaticItem.Caption = this.Name;
                    // Created after the first loadRegistros, which is why that method checks the
                    // selection for null.
                    this.TempGridCheckMarkSelection = new GridCheckMarksSelection(this.gridView1);
                    this.generalConfigBAL = new CLS_GeneralConfig_BAL();
                    this.generalConfig = this.generalConfigBAL.GetGeneralConfigInfo();

                    if (this.generalConfig != null) {
                        // Prefills the SAT password and the six import check boxes from the stored
                        // configuration.
                        this.PasstextEdit.Text = this.generalConfig.ContrasenaSAT;
                        this.ClientsCheckEdit.Checked = this.generalConfig.AutoImmportClient;
                        this.SupplierCheckEdit.Checked = this.generalConfig.AutoImmportSupplier;
                        this.WorkerCheckEdit.Checked = this.generalConfig.AutoImmportTrabajador;
                        this.ProducCheckEdit.Checked = this.generalConfig.AutoImmportProduct;
                        this.SupplierProcutCheckEdit.Checked = this.generalConfig.AutoImportSupplierProduct;
                        this.WorkerProductCheckEdit.Checked = this.generalConfig.AutoImportTrabajadorProduct;
                    }

                    LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book book = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book();
                    string s = book.GetBook("gComprobanteSATENC").HeaderTableName;
                    this.gMaestraBookInfo = book.GetBook("gMaestraSAT");
                    this.BookInfoIT = book.GetBook("Aud_ImpuestosTraslados");
                    this.BookInfoIR = book.GetBook("Aud_ImpuestosRetenciones");
                    this.BookInfoComprobante = book.GetBook("gComprobanteSATENC");
                    this.BookInfoBitacora = book.GetBook("gBitacoraSAT");
                    CLS_CompaniaBAL companiaBal = new CLS_CompaniaBAL();
                    this.CompanyInfo = companiaBal.GetCompaniaInfo();
                    // The RFC box is read-only and always shows the company's RFC, trimmed.
                    this.RFCtextEdit.Text = this.CompanyInfo.Rfc.Trim();
                    this.PasstextEdit.Focus();
                    this.SATBrowser = new WebBrowser();
                    // Every later step of the run is driven from this handler.
                    this.SATBrowser.DocumentCompleted += this.SATBrowser_DocumentCompleted;
                    SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }
                catch (Exception ex) {
                    MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally {
                    this.bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Starts a run. It writes the FIEL files, saves the check-box choices, clears the results,
        /// checks the internet connection and empties the target folder. It then requires an RFC, a
        /// password and at least one checked day, resets the day counters and calls authenticate.
        /// The rest happens in page-load events after this handler returns.
        /// </summary>
        private void SavebarButtonItem_ItemClick(object sender, ItemClickEventArgs e) {
            if (this.bEnableEvents) {
                this.bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try {
                    // Without the certificate and key files the login cannot be completed, so the
                    // form closes.
                    if (this.DowloadCerAndKey(FielInfo) == false){
                        MessageBox.Show("No se pudieron descargar los archivos de FIEL (.cer y .key)");
                        this.Close();
                        return;
                    }

                    this.generalConfig.AutoImmportClient = this.ClientsCheckEdit.Checked;
                    this.generalConfig.AutoImmportProduct = this.ProducCheckEdit.Checked;
                    this.generalConfig.AutoImmportSupplier = this.SupplierCheckEdit.Checked;
                    this.generalConfig.AutoImmportTrabajador = this.WorkerCheckEdit.Checked;
                    this.generalConfig.AutoImportSupplierProduct = this.SupplierProcutCheckEdit.Checked;
                    this.generalConfig.AutoImportTrabajadorProduct = this.WorkerProductCheckEdit.Checked;
                    this.generalConfigBAL.Save(this.generalConfig);
                    this.NoDescargados = null;
                    // A fresh summary table, so that results from an earlier run are not mixed in.
                    this.TablaResultados = CLS_SATBot.FormatTable();

                    if (!CLS_Internet.isConnectedtoInternet()) {
                        throw new Exception("No ha sido posible acceder a internet");
                    }

                    // Creates the folder for the selected type if needed and deletes any files
                    // left in it.
                    if (this.SendedradioButton.Checked) {
                        Directory.CreateDirectory(generalConfig.FolderFacturasEmitidas);
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), File.Delete);
                    }
                    else {
                        Directory.CreateDirectory(generalConfig.FolderFacturasRecibidas);
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), File.Delete);
                    }

                    if (!string.IsNullOrEmpty(this.RFCtextEdit.Text) && !string.IsNullOrEmpty(this.PasstextEdit.Text)) {
                        if (this.TempGridCheckMarkSelection.SelectedCount > 0) {
                            this.registrosSeleciconados = new List<CLS_RegistroComprobantesDescargados>();

                            // Days are processed in the order the selection returns them.
                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++) {
                                this.registrosSeleciconados.Add((this.TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_RegistroComprobantesDescargados));
                            }

                            this.selectedDays = this.registrosSeleciconados.Count;
                            this.currentDay = 0;
                            this.update = false;
                            this.FechaDeDescarga = "";
                            // Only the first login step runs here; each later step follows from a
                            // page load.
                            this.authenticate();
                        }
                        else {
                            throw new Exception("Debe seleccionar al menos un día.");
                        }
                    }
                    else {
                        throw new Exception("Los datos de inicio de sesión no son correctos.");
                    }
                }
                catch (Exception ex) {
                    MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally {
                    // Restores the cursor and events and closes any wait form left open by the
                    // steps above.
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    if (this.splashScreenManager1.IsSplashFormVisible) {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Dispatches on each finished page. A portal root after a FIEL submission leads to the
        /// query page of the selected type. A credential-rejection URL raises a CIEC error. A new
        /// query page either searches the day or downloads what was found. The logout page logs in
        /// again or ends the run. An unmatched page after the FIEL click continues the login. It
        /// then waits until the browser is idle and records the URL.
        /// </summary>
        private void SATBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e) {
            try {
                if (SATBrowser.Document != null) {
                    // numInicioSesion above 0 means the FIEL form was submitted, so the root page
                    // means the login succeeded.
                    if (this.SATBrowser.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/") && this.numInicioSesion > 0) {
                        if (!this.downloadFlag) {
                            if (!this.splashScreenManager1.IsSplashFormVisible) {
                                this.splashScreenManager1.ShowWaitForm();
                            }

                            this.splashScreenManager1.SetWaitFormCaption("Autentificado correctamente.");
                            this.SetProgramMessage(string.Format("Usuario {0} Autentificado correctamente.", this.RFCtextEdit.Text));
                        }

                        if (this.SendedradioButton.Checked) {
                            this.SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx");
                        }
                        else if (this.ReceivedradioButton.Checked) {
                            this.SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx");
                        }
                    }
                    else {
                        // The login page comes back with the typed RFC and password in its address
                        // when those were rejected.
                        if (SATBrowser.Url == new Uri(String.Format("https://cfdiau.sat.gob.mx/nidp/app/login?id=SATUPCFDiCon&sid=0&option=credential&sid=0&Ecom_User_ID={0}&Ecom_Password={1}", RFCtextEdit.Text, PasstextEdit.Text))) {
                            PasstextEdit.Focus();
                            this.PasstextEdit.SelectionStart = 0;
                            this.PasstextEdit.SelectionLength = PasstextEdit.Text.Length;
                            throw new Exception("Clave CIEC incorrecta, favor de verificar RFC y Clave");
                        }
                        else if (SATBrowser.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx") && this.SATBrowser.Url != new Uri(this.currentURL)) {
                            if (!downloadFlag) {
                                this.SetProgramMessage("Comprobantes Recibidos.");
                                if (!this.splashScreenManager1.IsSplashFormVisible) {
                                    this.splashScreenManager1.ShowWaitForm();
                                }

                                this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                this.splashScreenManager1.SetWaitFormDescription("Comprobantes Recibidos");

                                // Years before 2011 are refused before any search.
                                if (this.YearspinEdit.Value < 2011) {
                                    throw new Exception("No se pueden recuperar registros anteriores al año 2011");
                                }

                                // Searches the day, sets downloadFlag, sets up batches when needed
                                // and logs out. The logout page then logs in again and returns
                                // here with downloadFlag set, which leads to the download
                                // branches.
                                this.Comprobantes = this.getComprobantesRecibidos();
                                this.downloadFlag = true;
                                //cerrar sesion SAT
                                //si concluyo con el proceso recargar completo descargar facturas
                                if (this.Comprobantes != null && this.Comprobantes.Rows.Count > 0) {
                                    this.rowIndex = 0;
                                    // For example, 4500 rows turn batching on with batches = 2 and
                                    // currentBatch = 0.
                                    if (Comprobantes.Rows.Count > batchLengh) {
                                        this.isBatched = true;
                                        this.batches = Comprobantes.Rows.Count/batchLengh;
                                        this.currentBatch = 0;
                                    }
                                }

                                this.terminateSesion();
                            }
                            else if (!this.isBatched) {
                                this.downloadComprobantes(this.Comprobantes);
                            }
                            else if (this.currentBatch < this.batches) {
                                DataTable current = this.Comprobantes.AsEnumerable().Skip(this.batchLengh*this.currentBatch).Take(this.batchLengh).CopyToDataTable();
                                this.downloadComprobantes(current);
                                currentBatch++;

                                if (!this.splashScreenManager1.IsSplashFormVisible) {
                                    this.splashScreenManager1.ShowWaitForm();
                                }

                                this.splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            }
                            else if (this.Comprobantes.Rows.Count%this.batchLengh != 0) {
                                this.isBatched = false;
                                DataTable last = this.Comprobantes.AsEnumerable().Skip(Comprobantes.Rows.Count - (this.Comprobantes.Rows.Count%this.batchLengh)).Take(this.Comprobantes.Rows.Count%this.batchLengh).CopyToDataTable();
                                this.downloadComprobantes(last);
                                this.downloadFlag = false;
                                this.terminateSesion();
                            }
                        }
                        else if (this.SATBrowser.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx") && this.SATBrowser.Url != new Uri(this.currentURL)) {
                            if (!downloadFlag) {
                                this.SetProgramMessage("Comprobantes Emitidos.");
                                if (!this.splashScreenManager1.IsSplashFormVisible) {
                                    this.splashScreenManager1.ShowWaitForm();
                                }

                                this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                this.splashScreenManager1.SetWaitFormDescription("Comprobantes Emitidos");

                                // Same 2011 limit as on the received page.
                                if (this.YearspinEdit.Value < 2011) {
                                    throw new Exception("No se pueden recuperar registros anteriores al año 2011");
                                }

                                // Search, then log out. The page loads that follow come back here
                                // with downloadFlag set.
                                Comprobantes = getComprobantesEmitidos();
                                this.downloadFlag = true;
                     
                                //cerrar sesion SAT
                                //si concluyo con el proceso recargar completo descargar facturas
                                if (this.Comprobantes != null && this.Comprobantes.Rows.Count > 0) {
                                    this.rowIndex = 0;
                                    // Turns on batching when the results exceed batchLengh.
                                    if (Comprobantes.Rows.Count > batchLengh) {
                                        this.isBatched = true;
                                        this.batches = Comprobantes.Rows.Count/batchLengh;
                                        this.currentBatch = 0;
                                    }
                                }
                                this.terminateSesion();
                            }
                            else if (!this.isBatched) {
                                // Unbatched results are downloaded and imported in one call.
                                this.downloadComprobantes(this.Comprobantes);
                            }
                            else if (this.currentBatch < this.batches) {
                                // Next full batch of batchLengh rows.
                                DataTable current = this.Comprobantes.AsEnumerable().Skip(this.batchLengh*this.currentBatch).Take(this.batchLengh).CopyToDataTable();
                                this.downloadComprobantes(current);
                                currentBatch++;

                                if (!this.splashScreenManager1.IsSplashFormVisible) {
                                    this.splashScreenManager1.ShowWaitForm();
                                }

                                this.splashScreenManager1.SetWaitFormCaption("Por favor espere...");
                            }
                            else if (this.Comprobantes.Rows.Count%this.batchLengh != 0) {
                                this.isBatched = false;
                                // Remainder after the full batches; clearing isBatched lets this
                                // call import.
                                DataTable last = this.Comprobantes.AsEnumerable().Skip(Comprobantes.Rows.Count - (this.Comprobantes.Rows.Count%this.batchLengh)).Take(this.Comprobantes.Rows.Count%this.batchLengh).CopyToDataTable();
                                this.downloadComprobantes(last);
                                this.downloadFlag = false;
                                this.terminateSesion();
                            }
                        }
                        else if (SATBrowser.Url == new Uri("https://cfdiau.sat.gob.mx/nidp/lofc.jsp")) {
                            if (this.downloadFlag || currentDay < selectedDays) {
                                this.authenticate();
                            }
                            else {
                                if (this.splashScreenManager1.IsSplashFormVisible) {
                                    this.splashScreenManager1.CloseWaitForm();
                                }

                                this.loadRegistros();
                                this.ShowResults();
                                throw new Exception("Sesión finalizada");
                            }
                        }
                        else if (this.clicAFiel) {
                            this.estaEnPaginaFIEL = true;
                            this.clicAFiel = false;
                            this.authenticate();
                        }
                    }
                }
                else {
                    // A completed load with no document is reported as a network or portal
                    // problem.
                    throw new Exception("No se ha cargado la página, por favor verifique el estado de la red y la página del SAT");
                }

                // Spins with DoEvents until the browser is idle, then stores the URL that the
                // query-page checks compare against.
                while (true) {
                    Application.DoEvents();

                    if (!this.SATBrowser.IsBusy) {
                        this.currentURL = this.SATBrowser.Url.ToString();
                        return;
                    }
                }
            }
            catch (Exception ex) {
                // Any error ends the run: it shows the message, closes the wait form, resets
                // numInicioSesion so that the next authenticate fills the form again, and deletes
                // the FIEL files, ignoring any errors from the deletes.
                MessageBox.Show(ex.Message, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                if (this.splashScreenManager1.IsSplashFormVisible) {
                    this.splashScreenManager1.CloseWaitForm();
                }

                this.numInicioSesion = 0;

                try {
                    File.Delete(this.rutaCer);
                    File.Delete(this.rutaKey);
                }
                catch {
                }
            }
        }

        /// <summary>
        /// Reloads the day records when the year changes. A year below 2011 is refused and set to
        /// 2011; because events are off at that moment, the new value does not trigger a reload,
        /// and the grid keeps its previous records.
        /// </summary>
        private void YearspinEdit_EditValueChanged(object sender, EventArgs e) {
            if (this.bEnableEvents) {
                this.bEnableEvents = false;
                try {
                    this.Cursor = Cursors.WaitCursor;
                    this.SetProgramMessage("Cargando comprobantes descargados...");

                    if (Convert.ToInt32(YearspinEdit.EditValue) < 2011) {
                        MessageBox.Show("No se pueden recuperar comprobantes anteriores al año 2011", @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        this.YearspinEdit.EditValue = 2011;
                    }
                    else if (this.MonthcomboBoxEdit.SelectedIndex != -1) {
                        this.loadRegistros();
                    }
                }
                catch (Exception ex) {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Reloads the day records when a month is selected and the year is 2011 or later.
        /// </summary>
        private void MonthcomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e) {
            if (this.bEnableEvents) {
                this.bEnableEvents = false;
                try {
                    this.Cursor = Cursors.WaitCursor;
                    this.SetProgramMessage("Cargando comprobantes descargados en el mes...");
                    if (this.MonthcomboBoxEdit.SelectedIndex != -1 && Convert.ToInt32(YearspinEdit.EditValue) >= 2011) {
                        this.loadRegistros();
                    }
                }
                catch (Exception ex) {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Runs once for each new XML file in the download folder, on the form's thread. It
        /// advances the progress text and marks the row whose UUID is the file name up to the first
        /// dot; the third file of 120 shows "3 de 120 Comprobantes."
        /// </summary>
        private void onCreated(object sender, FileSystemEventArgs e) {
            rowIndex++;

            if (!this.splashScreenManager1.IsSplashFormVisible) {
                this.splashScreenManager1.ShowWaitForm();
                this.splashScreenManager1.SetWaitFormCaption("Descargando");
            }

            this.splashScreenManager1.SetWaitFormDescription(String.Format(@"{0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));
            CLS_SATBot.ReportRowAsDownloaded(e.Name.Substring(0, e.Name.IndexOf('.')), this.TablaResultados);
        }

        /// <summary>
        /// Only Emitidos has this handler. CheckedChanged fires when it is checked and when it is
        /// cleared, so switching either way reloads the records for the other voucher type.
        /// </summary>
        private void SendedradioButton_CheckedChanged(object sender, EventArgs e) {
            if (this.bEnableEvents) {
                this.bEnableEvents = false;
                try {
                    this.Cursor = Cursors.WaitCursor;
                    this.SetProgramMessage("Cargando los comprobantes descargados en el mes...");
                    this.loadRegistros();
                }
                catch (Exception ex) {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, @"Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    this.SetProgramMessage("");
                }
            }
        }

        private void RibbonControl_Click(object sender, EventArgs e) {
        }
    }
}
