/*
 * Downloads issued and received XML invoices from the SAT portal through an embedded WebBrowser,
 * one day at a time over a chosen date range, and imports them into the invoice store. The
 * download button picks the day records of one invoice type and navigates to that type's consult
 * page. From then on SATBrowser_DocumentCompleted runs a small state machine kept in PASO, and
 * each step ends by navigating again, so the next page load performs the next step. A search
 * covers the day in windows that shrink whenever the portal reports its record limit. The found
 * rows are downloaded in parallel while a FileSystemWatcher tracks the files, and import writes
 * them in one batch before the day is marked downloaded. Progress lives in fields shared by these
 * methods, such as currentDay, Comprobantes, TablaResultados and the failure flags, and three
 * timers watch for lost connections, stuck searches and long imports.
 */
using AuditaNET.Classes;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraSplashScreen;
using Ionic.Zip;
using Microsoft.Win32;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;        
using SATDownloaderCore.Classes;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET.Forms
{
    public partial class xANC210013 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Step of the per-day state machine run by SATBrowser_DocumentCompleted. BUSCAR searches
        /// the current day, DESCARGAR downloads and imports what was found, and TERMINAR closes the
        /// pass for one invoice type. It is set back to BUSCAR when a session ends, so the next
        /// click starts with a search.
        /// </summary>
        private string PASO = "BUSCAR";
        /// <summary>
        /// Overwritten with the browser's address at the end of each handled page load.
        /// </summary>
        private string currentURL = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        /// <summary>
        /// Searches that return more than this many rows are downloaded in slices of this size, one
        /// slice per page load. A search with exactly 100 rows is not sliced.
        /// </summary>
        private int batchLengh = 100;
        /// <summary>
        /// Number of full slices, computed by integer division of the row count by batchLengh; the
        /// remainder is downloaded as one more slice after them. For 250 rows this is 2, followed
        /// by a slice of 50.
        /// </summary>
        private int batches = 1;
        /// <summary>
        /// Short date of the day being searched, shown in the download and import progress
        /// messages.
        /// </summary>
        private string FechaDeDescarga = "";      
        private List<CLS_gMaestraInfo> FacturasInfoXDia = new List<CLS_gMaestraInfo>();
        private CLS_gMaestraSATFieldNames campos = new CLS_gMaestraSATFieldNames();
        /// <summary>
        /// While true, DocumentCompleted ignores loads of the consult pages and IrMenuPortal shows
        /// no connecting message. RefrescarTimer sets it during an import, and downloadComprobantes
        /// clears it when the day is done.
        /// </summary>
        private bool SoloRefrescar = false;
        /// <summary>
        /// Status bar text saved before a connection retry overwrites it, so it can be put back
        /// once the connection returns.
        /// </summary>
        private string msjDeTrabajo = "";

        /// <summary>
        /// Browser that runs every portal page; the Load handler replaces it with a new instance
        /// wired to DocumentCompleted and Navigating.
        /// </summary>
        private WebBrowser SATBrowser;
        /// <summary>
        /// Settings with the download folders, SAT password, catalog preferences and date type;
        /// loaded in the Load handler and saved again on each button click.
        /// </summary>
        private CLS_GeneralConfig_BAL generalConfigBAL;
        private CLS_GeneralConfig_Info generalConfig;
        /// <summary>
        /// Company record passed to the import routines; its trimmed RFC fills RFCtextEdit.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// True from a completed search until the day's import starts, which keeps IrMenuPortal
        /// from showing the connecting message. It is false after a timed-out search.
        /// </summary>
        private bool downloadFlag;
        /// <summary>
        /// Count of XML files created in the download folder so far, used for the N of M progress
        /// text; reset to 0 for each day and on each download retry.
        /// </summary>
        private int rowIndex;
        /// <summary>
        /// Index of the next slice to download; set to 0 in BUSCAR and advanced in DESCARGAR.
        /// </summary>
        private int currentBatch;
        /// <summary>
        /// Whether the current day's rows are being downloaded in slices; DESCARGAR sets it back to
        /// false before the remainder slice, which is the call that imports.
        /// </summary>
        private bool isBatched;
        private bool update;
        /// <summary>
        /// Rows found by the latest search, for the current day only.
        /// </summary>
        private DataTable Comprobantes;
        /// <summary>
        /// Collects every found row across all days and both invoice types. import adds the
        /// Importado and Resultado columns to it, and ShowResults displays it as the session
        /// summary.
        /// </summary>
        private DataTable TablaResultados;
        /// <summary>
        /// Start of the current search window; the search methods move it forward through the day.
        /// </summary>
        private DateTime initialDate;
        private DataTable dtComplementos;
        /// <summary>
        /// Start times of search windows that found nothing or whose wait timed out; created on
        /// first use and set to null at each button click.
        /// </summary>
        private List<DateTime> NoDescargados;

        /// <summary>
        /// Catalogs gathered from the imported XML files (clients, suppliers, workers, products,
        /// supplier and worker products). They are recreated for each import call and offered
        /// afterwards in the catalog dialogs.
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
        /// Download records for the chosen date range and checked types as returned by the records
        /// store; loadRegistros refreshes it.
        /// </summary>
        private List<CLS_RegistroComprobantesDescargados> registros;
        private CLS_RegistroComprobantesDescargados_BAL registrosBAL;
        /// <summary>
        /// Records of one invoice type taken from registros when a pass starts; currentDay indexes
        /// into it and selectedDays is its length.
        /// </summary>
        private List<CLS_RegistroComprobantesDescargados> registrosSeleciconados;

        private CLS_FielTemporalInfo FielInfo = new CLS_FielTemporal_BAL().GetFIELInfo();

        /// <summary>
        /// Number of days in the current pass; the pass moves to TERMINAR once currentDay reaches
        /// it.
        /// </summary>
        private int selectedDays;
        private int currentDay;
        /// <summary>
        /// Invoice type of the running pass: ingreso for issued invoices, which uses the emitter
        /// consult page and the issued-invoices folder, or egreso for received ones.
        /// </summary>
        private string tipoComprobante;
        /// <summary>
        /// Marks that the issued or received pass has finished in the current session; the button
        /// handler uses them to choose which pass to start next, and a stopped run clears both.
        /// </summary>
        private bool seImportoEmitido;
        private bool seImportoRecibido;
        /// <summary>
        /// Navigations cancelled for lack of connection, counted up by SATBrowser_Navigating and
        /// timer1_Tick; once it passes 10, timer1 stops the run.
        /// </summary>
        private int contIntentoConexion;

        /// <summary>
        /// Set by timer2 when a search waits longer than its interval; the wait loops poll it and
        /// clear it when they handle the timeout.
        /// </summary>
        private bool falloBusqueda;
        /// <summary>
        /// Copy of falloBusqueda that stays set for the rest of the day, so downloadComprobantes
        /// does not mark a day whose search timed out; cleared at each BUSCAR step.
        /// </summary>
        private bool falloBusquedaBandera;
        /// <summary>
        /// Set by import() when writing the day's invoices failed, so the day is not marked
        /// downloaded.
        /// </summary>
        private bool falloImportacion;
        /// <summary>
        /// Target of the latest navigation, loaded again by timer1_Tick once the connection
        /// returns.
        /// </summary>
        private Uri urlActual;

        /// <summary>
        /// Consecutive failed download attempts in DescargaParalela; reset to 0 after a successful
        /// download.
        /// </summary>
        private int contIntentosDescarga;
        /// <summary>
        /// Set before a step whose failure is taken as a lost connection; the search methods then
        /// rethrow as Sesión Finalizada.
        /// </summary>
        private bool seTerminoPorFallaDeInternet;
        /// <summary>
        /// Set once timer1 has given up, so later ticks do nothing until the next button click
        /// clears it.
        /// </summary>
        private bool seDebioDetener;

        /// <summary>
        /// Paths of the certificate and key files; DocumentCompleted deletes them whenever the run
        /// ends through an exception.
        /// </summary>
        string rutaCer;
        string rutaKey;

        /// <summary>
        /// Read only by the button handler's error display: in direct mode, errors are shown only
        /// when it is not 0.
        /// </summary>
        private int contDirecto;

        public xANC210013()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Parameters set by the caller before the form loads. loadDate copies them into the
        /// controls; a DateTime.MinValue date or a null password leaves that control unchanged.
        /// </summary>
        public DateTime FechaInicialParam { get; set; }
        public DateTime FechaFinalParam { get; set; }
        public bool EmitidosParam { get; set; }
        public bool RecibidosParam { get; set; }
        public string PassParam { get; set; }
        /// <summary>
        /// When true, loadDate replaces both dates with the last DiasAntesParam days up to today.
        /// </summary>
        public bool EsAutoParam { get; set; }
        public int DiasAntesParam { get; set; }
        /// <summary>
        /// When true, the form starts the download by itself after loading, shows no error boxes
        /// from the page-load handler, offers only the catalogs whose boxes are checked, and closes
        /// when the session ends or fails.
        /// </summary>
        public bool EsDirectoParam { get; set; }

        /// <summary>
        /// Builds the complement filter list: Valor is the value written into the portal's
        /// complement drop-down and Texto is the caption shown. The value 0, shown as Sin
        /// Complemento, makes the search methods leave the portal's drop-down as it is. The values
        /// paired here with Recibo de Pago de Salarios and Recibo de Pago de Salarios 1.2 switch
        /// the issued-invoice search to three-minute windows.
        /// </summary>
        private void LoadComplementos()
        {
            dtComplementos = new DataTable();
            dtComplementos.Columns.Add("Valor");
            dtComplementos.Columns.Add("Texto");

            dtComplementos.Rows.Add(new object[] { "0", "Sin Complemento"});
            dtComplementos.Rows.Add(new object[] { "8", "Estándar" });
            dtComplementos.Rows.Add(new object[] { "4294967296", "Acreditamiento de IEPS" });
            dtComplementos.Rows.Add(new object[] { "8388608", "Aerolíneas" });
            dtComplementos.Rows.Add(new object[] { "1073741824", "Certificado de Destrucción" });
            dtComplementos.Rows.Add(new object[] { "17179869184", "Comercio Exterior" });
            dtComplementos.Rows.Add(new object[] { "274877906944", "Comercio Exterior 1.1" });
            dtComplementos.Rows.Add(new object[] { "4", "Compra Venta de Divisas" });
            dtComplementos.Rows.Add(new object[] { "16777216", "Consumo de Combustibles" });
            dtComplementos.Rows.Add(new object[] { "64", "Donatarias" });
            dtComplementos.Rows.Add(new object[] { "256", "Estado De Cuenta Bancario" });
            dtComplementos.Rows.Add(new object[] { "8589934592", "Estado de cuenta de combustibles de monederos electrónicos." });
            dtComplementos.Rows.Add(new object[] { "68719476736", "INE 1.1" });
            dtComplementos.Rows.Add(new object[] { "1024", "Instituciones Educativas Privadas (Pago de colegiatura)" });
            dtComplementos.Rows.Add(new object[] { "4096", "Leyendas Fiscales" });
            dtComplementos.Rows.Add(new object[] { "524288", "Mis Cuentas" });
            dtComplementos.Rows.Add(new object[] { "67108864", "Notarios Públicos" });
            dtComplementos.Rows.Add(new object[] { "536870912", "Obras de artes y antigÜedades" });
            dtComplementos.Rows.Add(new object[] { "2048", "Otros Derechos e Impuestos" });
            dtComplementos.Rows.Add(new object[] { "4194304", "Pago en Especie" });
            dtComplementos.Rows.Add(new object[] { "8192", "Persona Física Integrante de Coordinado" });
            dtComplementos.Rows.Add(new object[] { "549755813888", "Recepción de Pagos" });
            dtComplementos.Rows.Add(new object[] { "128", "Recibo de donativo" });
            dtComplementos.Rows.Add(new object[] { "1048576", "Recibo de Pago de Salarios" });
            dtComplementos.Rows.Add(new object[] { "137438953472", "Recibo de Pago de Salarios 1.2" });
            dtComplementos.Rows.Add(new object[] { "32", "Sector de Ventas al Detalle (Detallista)" });
            dtComplementos.Rows.Add(new object[] { "268435456", "Servicios de construcción" });
            dtComplementos.Rows.Add(new object[] { "16384", "SPEI de Tercero a Tercero" });
            dtComplementos.Rows.Add(new object[] { "2147483648", "Sustitución y renovación vehicular" });
            dtComplementos.Rows.Add(new object[] { "32768", "Terceros" });
            dtComplementos.Rows.Add(new object[] { "65536", "Terceros" });
            dtComplementos.Rows.Add(new object[] { "16", "Turista o Pasajero Extranjero" });
            dtComplementos.Rows.Add(new object[] { "33554432", "Vales de Despensa" });
            dtComplementos.Rows.Add(new object[] { "134217728", "Vehículo Usado" });
            dtComplementos.Rows.Add(new object[] { "2097152", "Venta de Vehiculos" });

            // SelectedValue then yields the Valor string of the chosen row, which the search
            // methods compare as text.
            ComplementoComboBox.DataSource = dtComplementos;
            ComplementoComboBox.ValueMember = "Valor";
            ComplementoComboBox.DisplayMember = "Texto";
        }

        private void loadGrid()
        {
            try
            {
                List<CLS_RegistroComprobantesDescargados> registros = new List<CLS_RegistroComprobantesDescargados>();

                for (int i = 0; i < 31; i++)
                {
                    registros.Add(new CLS_RegistroComprobantesDescargados()
                    {
                        Dia = i+1,
                        Mes = 1,
                        Año = 2015,
                        Descargado = (i % 2 == 0)
                    });
                }

                registros = registros.OrderByDescending(x => x.Dia).ToList();

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Copies the caller's parameters into the controls. The two type boxes are always
        /// overwritten, so an unset EmitidosParam or RecibidosParam unchecks them. With EsAutoParam
        /// and DiasAntesParam 3 on the 10th, the range runs from the 7th at midnight to the 10th at
        /// midnight, since DateTime.Today has no time part.
        /// </summary>
        private void loadDate()
        {
            if (FechaInicialParam != DateTime.MinValue)
            {
                InicioDateEdit.DateTime = FechaInicialParam;
            }

            if (FechaFinalParam != DateTime.MinValue)
            {
                FinDateEdit.DateTime = FechaFinalParam;
            }

            SendedCheckEdit.Checked = EmitidosParam;

            ReceivedCheckEdit2.Checked = RecibidosParam;

            if (PassParam != null)
            {
                PasstextEdit.Text = PassParam;
            }

            if (EsAutoParam == true)
            {
                InicioDateEdit.DateTime = DateTime.Today.AddDays(DiasAntesParam * -1);
                FinDateEdit.DateTime = DateTime.Today;
            }
        }

        /// <summary>
        /// Navigates to the consult page of the running type, and its DocumentCompleted event then
        /// performs the next step of the state machine; any other value of tipoComprobante
        /// navigates nowhere. The connecting message is shown only outside a download and outside a
        /// timer refresh.
        /// </summary>
        private void IrMenuPortal()
        {
            if (!downloadFlag && !SoloRefrescar)
                satDownloadXtraUserControl1.SetGeneralMessage("Conectando con el portal SAT...");

            if (tipoComprobante == "ingreso")
            {
                SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx");
            }
            else
            {
                if (tipoComprobante == "egreso")
                {
                    SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx");
                }
            }
        }

        /// <summary>
        /// Makes sure every day of the chosen range has download records and loads them into
        /// registros. A day counts as missing only when no loaded record has its date, and a
        /// missing day gets two records, one per type, both not downloaded. Example: with records
        /// for the 1st and 2nd and a range from the 1st to the 3rd, the 3rd gets new ingreso and
        /// egreso records. After any insert the method calls itself, so the query runs again over
        /// the new rows. Nothing happens when both type boxes are unchecked or a date is empty.
        /// </summary>
        private void loadRegistros()
        {
            try
            {
                if (InicioDateEdit.EditValue != null && FinDateEdit.EditValue != null)
                {
                    if (SendedCheckEdit.Checked == true || ReceivedCheckEdit2.Checked == true)
                    {
                        satDownloadXtraUserControl1.SetGeneralMessage("Cargando los datos importados del mes...");
                        registrosBAL = new CLS_RegistroComprobantesDescargados_BAL();
                        // An empty string stands for an unchecked type in the query below.
                        string emitido = "";
                        string recibido = "";

                        if (SendedCheckEdit.Checked == true)
                        {
                            emitido = "ingreso";
                        }

                        if (ReceivedCheckEdit2.Checked == true)
                        {
                            recibido = "egreso";
                        }

                        registros = registrosBAL.GetEntityObjectsByFechaInicioFin(InicioDateEdit.DateTime, FinDateEdit.DateTime, emitido, recibido);
                        bool seInserto = false;
                        // A start after the end raises the error below before any record is
                        // created.
                        if((DateTime)InicioDateEdit.EditValue <= (DateTime)FinDateEdit.EditValue)
                        { 
                        for (DateTime date = InicioDateEdit.DateTime; date <= FinDateEdit.DateTime; date = date.AddDays(1))
                        {
                            // Dates are compared as year-month-day text without zero padding,
                            // built the same way on both sides; month 5 and day 9 give ...-5-9.
                            string fecha = date.Year.ToString() + '-' + date.Month.ToString() + '-' + date.Day.ToString();
                            int total = 0;
                            int noExiste = 0;

                            if (registros != null)
                            {
                                total = registros.Count;

                                foreach (var reg in registros)
                                {
                                    string regFecha = reg.Año.ToString() + '-' + reg.Mes.ToString() + '-' + reg.Dia.ToString();
                                    if (fecha != regFecha)
                                    {
                                        noExiste++;
                                    }
                                }
                            }
                            // Also true when registros is null or empty, since total and noExiste
                            // are then both 0, so every day of the range gets its records.
                            if (noExiste == total)
                            {
                                seInserto = true;
                                CLS_RegistroComprobantesDescargados reg = new CLS_RegistroComprobantesDescargados();
                                reg.Año = date.Year;
                                reg.Mes = date.Month;
                                reg.Dia = date.Day;
                                reg.Descargado = false;
                                reg.TipoComprobante = "ingreso";
                                registrosBAL.save(reg);

                                reg = new CLS_RegistroComprobantesDescargados();
                                reg.Año = date.Year;
                                reg.Mes = date.Month;
                                reg.Dia = date.Day;
                                reg.Descargado = false;
                                reg.TipoComprobante = "egreso";
                                registrosBAL.save(reg);
                            }
                        }
                        }
                        else
                        {throw new Exception("La fecha final debe ser mayor o igua a la fecha inicial"); }

                        if (seInserto == true)
                        {
                            loadRegistros();
                        }

                        registros = registrosBAL.GetEntityObjectsByFechaInicioFin(InicioDateEdit.DateTime, FinDateEdit.DateTime, emitido, recibido);
                    }
                }
            }
            catch (Exception e)
            {
                // Rethrown with only the message, which the callers show in a message box.
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Ends a run that lost the connection: stops the connection and search timers, clears both
        /// pass marks, reloads the records, and shows the results summary only if import has
        /// already added its Importado and Resultado columns. It always ends by throwing, so the
        /// calling step is abandoned and the exception travels up to the page-load handler.
        /// </summary>
        private void TerminarPorFaltaDeInternet()
        {
            timer1.Stop();
            timer1.Enabled = false;

            timer2.Stop();
            timer2.Enabled = false;
            SetProgramMessage("La conexión a Internet no pudo recuperarse, el proceso se detuvo.");

            seImportoEmitido = false;
            seImportoRecibido = false;
            loadRegistros();

            if (TablaResultados.Columns.Contains("Importado") && TablaResultados.Columns.Contains("Resultado"))
            {
                MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. A continuación se mostrará el resumen de la operación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                ShowResults();
            }
            else
            {
                MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. No se realizaron operaciones", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }          

            throw new Exception("Sesión Terminada Por Falla de Conexión a Internet.");
        }

        /// <summary>
        /// Searches the issued invoices of the current day on the emitter consult page and returns
        /// the found rows, also copying them into TablaResultados. The day, from 00:00:00 to
        /// 23:59:59, is covered by consecutive windows of one hour, or of three minutes for the two
        /// payroll complement values. When the portal shows its record-limit panel, the window is
        /// halved and searched again, and the halved widths are kept in difSegundos so the
        /// following windows reuse them. On a timeout, signalled by timer2 through falloBusqueda,
        /// the page is reloaded and an empty table is returned.
        /// </summary>
        private DataTable getComprobantesEmitidos()
        {
            // Element ids of the portal form fields filled in below; every lookup depends on the
            // page keeping these ids.
            string radioFecha = "ctl00_MainContent_RdoFechas";
            string rfcReceptor = "ctl00_MainContent_TxtRfcReceptor";
            string fechaInicial = "ctl00_MainContent_CldFechaInicial2_Calendario_text";
            string fechaFinal = "ctl00_MainContent_CldFechaFinal2_Calendario_text";
            string btnBusqueda = "ctl00_MainContent_BtnBusqueda";
            string UpdateProgress1 = "ctl00_MainContent_UpdateProgress1";
            string hora1 = "ctl00_MainContent_CldFechaInicial2_DdlHora";
            string minuto1 = "ctl00_MainContent_CldFechaInicial2_DdlMinuto";
            string segundo1 = "ctl00_MainContent_CldFechaInicial2_DdlSegundo";
            string hora2 = "ctl00_MainContent_CldFechaFinal2_DdlHora";
            string minuto2 = "ctl00_MainContent_CldFechaFinal2_DdlMinuto";
            string segundo2 = "ctl00_MainContent_CldFechaFinal2_DdlSegundo";
            string noResultados = "ctl00_MainContent_PnlNoResultados";
            string Complemento = "ddlComplementos";

            DataTable resultados;
            DateTime lastDate;
            DateTime finalDate;
            List<double> difSegundos;
            CLS_SATBot bot;

            try
            {
                resultados = CLS_SATBot.FormatTable();
                // timer2 bounds the wait for the date radio button to enable the form fields.
                timer2.Enabled = true;
                timer2.Start();
                try
                {
                    seTerminoPorFallaDeInternet = false;
                    // Selecting search by dates enables the date fields, and the loop below waits
                    // until the RFC field exists and is no longer disabled. A failure of this
                    // click is taken as a lost connection, and TerminarPorFaltaDeInternet throws.
                    SATBrowser.Document.GetElementById(radioFecha).InvokeMember("Click");
                }
                catch
                {
                    seTerminoPorFallaDeInternet = true;
                    TerminarPorFaltaDeInternet();
                }
                

                while (SATBrowser.Document.GetElementById(rfcReceptor) == null || string.Equals(SATBrowser.Document.GetElementById(rfcReceptor).GetAttribute("disabled"), "disabled"))
                {
                    // DoEvents lets the browser process the page and lets timer2 tick while this
                    // loop runs on the UI thread.
                    Application.DoEvents();
                    // Timeout while waiting for the form: the page is reloaded, the empty table is
                    // returned, and falloBusquedaBandera keeps the day from being marked
                    // downloaded.
                    if (falloBusqueda)
                    {
                        timer2.Stop();
                        timer2.Enabled = false;
                        falloBusqueda = false;
                        falloBusquedaBandera = true;
                        SATBrowser.Navigate(SATBrowser.Url);
                        return resultados;
                    }
                }  

                timer2.Stop();
                timer2.Enabled = false;
                // The day comes from the selected record, not from the date controls.
                initialDate = new DateTime(registrosSeleciconados[currentDay].Año, registrosSeleciconados[currentDay].Mes, registrosSeleciconados[currentDay].Dia);                
                // For an ordinary complement the first window is 00:00:00 to 01:00:00; for the two
                // payroll values it is 00:00:00 to 00:03:00.
                lastDate = (ComplementoComboBox.SelectedValue.ToString() == "137438953472" || ComplementoComboBox.SelectedValue.ToString() == "1048576") ? initialDate.AddMinutes(3) : initialDate.AddHours(1) ;
                DateTime nextDay = initialDate.AddDays(1);
                // 23:59:59 of the same day, the upper bound every window is clamped to.
                finalDate = nextDay.AddSeconds(-1);
                difSegundos = new List<double>();
                bot = new CLS_SATBot();
                bool presentarNoDescargados = false;

                do
                {                    
                    // Window start kept for NoDescargados, since initialDate has already moved on
                    // when the no-results case is recorded.
                    DateTime inicioVentana = initialDate;
                    // timer2 is restarted for each window, so every search gets its own full
                    // interval before it counts as timed out.
                    timer2.Stop();
                    timer2.Enabled = false;
                    timer2.Enabled = true;
                    timer2.Start();

                    FechaDeDescarga = initialDate.ToShortDateString();
                    satDownloadXtraUserControl1.SetDia("Fecha en proceso Emitidos: " + FechaDeDescarga);
                    satDownloadXtraUserControl1.SetRango("Busqueda: "+initialDate.ToString("HH:mm:ss") + " - " + lastDate.ToString("HH:mm:ss"));                                       
                    // The portal receives the date as dd/MM/yyyy text and the time as separate
                    // hour, minute and second values without zero padding.
                    SATBrowser.Document.GetElementById(fechaInicial).InnerText = initialDate.ToString("dd/MM/yyyy");
                    SATBrowser.Document.GetElementById(hora1).SetAttribute("value", initialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(minuto1).SetAttribute("value", initialDate.Minute.ToString());
                    SATBrowser.Document.GetElementById(segundo1).SetAttribute("value", initialDate.Second.ToString());
                    SATBrowser.Document.GetElementById(fechaFinal).InnerText = lastDate.ToString("dd/MM/yyyy");
                    SATBrowser.Document.GetElementById(hora2).SetAttribute("value", lastDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(minuto2).SetAttribute("value", lastDate.Minute.ToString());
                    SATBrowser.Document.GetElementById(segundo2).SetAttribute("value", lastDate.Second.ToString());

                    // The complement is set only for a real choice; 0 or an empty selection leaves
                    // the portal's own value.
                    if (ComplementoComboBox.Text != "" && ComplementoComboBox.SelectedValue != null && ComplementoComboBox.SelectedValue.ToString() != "0")
                    {
                        SATBrowser.Document.GetElementById(Complemento).SetAttribute("value", ComplementoComboBox.SelectedValue.ToString());
                    }
                    
                    SATBrowser.Document.GetElementById(btnBusqueda).InvokeMember("Click");

                    // Poll counter for the wait below: a hidden progress indicator ends the wait
                    // only after more than 100000 polls in which both elements were present.
                    int i = 0;

                    //espera a que termine de cargar la página o de fallar la conexión con el SAT
                    while (true)
                    {
                        Application.DoEvents();
                        HtmlElement progreso = SATBrowser.Document.GetElementById(UpdateProgress1);
                        HtmlElement sinResultados = SATBrowser.Document.GetElementById(noResultados);

                        // Polls are counted only while both the progress and the no-results
                        // elements exist in the page.
                        if (progreso != null && sinResultados != null)
                        {
                            if (string.Equals(progreso.Style, "display: none;") && i > 100000)
                            {
                                break;
                            }

                            // Visible no-results panel: the window is empty, and its start is
                            // recorded in NoDescargados once the results are read.
                            if (string.Equals(sinResultados.Style, "text-align: center; display: inline;"))
                            {
                                presentarNoDescargados = true;
                                break;
                            }
                            i++;
                        }

                        // Timeout during a search: the rows gathered for the day are discarded,
                        // the page is reloaded, the window start is recorded in NoDescargados, and
                        // falloBusquedaBandera keeps the day unmarked.
                        if (falloBusqueda)
                        {
                            timer2.Stop();
                            timer2.Enabled = false;
                            falloBusqueda = false;
                            falloBusquedaBandera = true;
                            resultados.Rows.Clear();
                            SATBrowser.Navigate(SATBrowser.Url);
                            if (NoDescargados == null)
                            {
                                NoDescargados = new List<DateTime>();
                            }
                            NoDescargados.Add(initialDate);
                            return resultados;
                        }
                    }

                    // The record-limit panel means the portal did not list every invoice of this
                    // window.
                    if (SATBrowser.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros") != null)
                    {
                        TimeSpan diferencia = lastDate - initialDate;

                        // At under two seconds the window is not halved again, and whatever the
                        // portal lists is kept.
                        if (diferencia.TotalSeconds < 2 && (ComplementoComboBox.SelectedValue.ToString() != "137438953472" || ComplementoComboBox.SelectedValue.ToString() != "1048576") || diferencia.TotalSeconds < 2 && (ComplementoComboBox.SelectedValue.ToString() == "137438953472" || ComplementoComboBox.SelectedValue.ToString() == "1048576"))
                        {
                            try
                            {
                                bot.getResultsDataTable(SATBrowser, resultados);
                                satDownloadXtraUserControl1.SetGeneralMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));
                                SetProgramMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));

                                CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                                CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();

                                bitacora.FileName = "";
                                bitacora.FechaImportacion = DateTime.Now;
                                bitacora.XML = "";
                                bitacora.FullFileName = "";
                                bitacora.Origen = "Mas500";
                                bitacora.FechaDeEvento = DateTime.Now;
                                bitacora.Usuario = gUsuario.Login;
                                bitacora.Evento = "Busqueda";
                                // The log message is the window's start and end joined as text.
                                bitacora.Message = initialDate.ToString() + lastDate.ToString();

                                if (bitacora != null)
                                {   
                                    bitacoraBAL.Save(bitacora);
                                }

                                //Garantiza que el registro se guarde de primero de la busqueda
                                DataRow resultado = resultados.NewRow();
                                // The marker row carries the window text in UUID and Mas500 in RFC
                                // Emisor instead of invoice data.
                                resultado["UUID"] = initialDate.ToString() + lastDate.ToString();
                                resultado["RFC Emisor"] = "Mas500";
                                resultados.Rows.Add(resultado);
                            }
                            catch (Exception)
                            {
                                //no se pudo importar
                            }

                            if (ComplementoComboBox.SelectedValue.ToString() == "137438953472" || ComplementoComboBox.SelectedValue.ToString() == "1048576")
                            {
                                // The next window starts two seconds later at full width, clamped
                                // to finalDate, and difSegundos is emptied below.
                                initialDate = initialDate.AddSeconds(2);
                                lastDate = ((initialDate.AddMinutes(3)) > finalDate) ? finalDate : (initialDate.AddMinutes(3));
                            }
                            else
                            {
                                initialDate = initialDate.AddSeconds(2);
                                lastDate = ((initialDate.AddHours(1)) > finalDate) ? finalDate : (initialDate.AddHours(1));
                            }
                            difSegundos = new List<double>();
                        }
                        else
                        {
                            // Halving: a 3600-second window becomes 1800 seconds with 1800 pushed
                            // on difSegundos; a second cap gives 900 seconds and pushes 900.
                            lastDate = initialDate.AddSeconds(Math.Truncate(diferencia.TotalSeconds / 2));
                            difSegundos.Add(Math.Truncate(diferencia.TotalSeconds / 2));
                        }
                    }
                    else
                    {
                        // No cap: the window's rows are read, and the next window starts one
                        // second after this one ends.
                        initialDate = (lastDate).AddSeconds(1);

                        // Reuses the last halved width. Continuing the example, after 00:00:00 to
                        // 00:15:00 succeeds, the next window is 00:15:01 to 00:30:01 and 900 is
                        // dropped, then 00:30:02 to 01:00:02 and 1800 is dropped, and then full
                        // hours follow again.
                        if (difSegundos.Count > 0)
                        {                                                        
                            lastDate = ((initialDate.AddSeconds(difSegundos.Last())) > finalDate) ? finalDate : (initialDate.AddSeconds(difSegundos.Last()));
                            difSegundos.Remove(difSegundos.Last());
                        }
                        else
                        {
                            if (ComplementoComboBox.SelectedValue.ToString() == "137438953472" || ComplementoComboBox.SelectedValue.ToString() == "1048576")
                            {
                                lastDate = ((initialDate.AddMinutes(3)) > finalDate) ? finalDate : (initialDate.AddMinutes(3));
                            }
                            else
                            {
                                lastDate = ((initialDate.AddHours(1)) > finalDate) ? finalDate : (initialDate.AddHours(1));
                            }
                        }

                        // Adds the rows the portal lists for the window just searched.
                        bot.getResultsDataTable(SATBrowser, resultados);

                        if (presentarNoDescargados)
                        {
                            if (NoDescargados == null)
                            {
                                NoDescargados = new List<DateTime>();
                            }

                            NoDescargados.Add(inicioVentana);
                            presentarNoDescargados = false;
                        }

                        if(resultados.Rows.Count > 0)
                        { 
                        satDownloadXtraUserControl1.SetGeneralMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));
                        SetProgramMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));
                        }
                    }

                    TimeSpan final = finalDate - initialDate ;

                } while ((finalDate - initialDate).TotalSeconds > 1);

                // Logs the day's total found under origin EncontradosE; a failure to log is
                // ignored.
                try
                {
                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();

                    bitacora.FileName = "";
                    bitacora.FechaImportacion = finalDate;
                    bitacora.XML = "";
                    bitacora.FullFileName = "";
                    bitacora.Origen = "EncontradosE";
                    bitacora.FechaDeEvento = DateTime.Now;
                    bitacora.Usuario = gUsuario.Login;
                    bitacora.Evento = finalDate.ToString();
                    bitacora.Message = resultados.Rows.Count.ToString();

                    if (bitacora != null)
                    {
                        bitacoraBAL.Save(bitacora);
                    }
                }
                catch (Exception)
                {
                }
                

                // Rows that fail to import into TablaResultados are skipped there but stay in the
                // returned table.
                foreach (DataRow item in resultados.Rows)
                {
                    try
                    {
                        TablaResultados.ImportRow(item);
                    }
                    catch (Exception)
                    {

                        //no se pudo importar
                    }
                    
                }
                satDownloadXtraUserControl1.SetRango("");
                timer2.Stop();
                timer2.Enabled = false;
                return resultados;
            }
            catch (Exception ex)
            {
                // A lost connection is reported as Sesión Finalizada; other failures carry the
                // method name in the message.
                string msj = string.Format("GetComprobantesEmitidos: {0}", ex.Message);
                if(seTerminoPorFallaDeInternet)
                {
                    throw new Exception("Sesión Finalizada");
                }
                throw new Exception(msj);
            }
        }

        /// <summary>
        /// Same window search as getComprobantesEmitidos, for received invoices on the receptor
        /// consult page. Differences: the date is chosen through year, month and day drop-downs
        /// with a start and an end time on that day, the windows are always one hour whatever
        /// complement is chosen, and the final log entry uses origin EncontradosR. Returns the
        /// found rows and copies them into TablaResultados; a timeout returns an empty table.
        /// </summary>
        private DataTable getComprobantesRecibidos()
        {
            string radioFecha = "ctl00_MainContent_RdoFechas";
            string rfcReceptor = "ctl00_MainContent_TxtRfcReceptor";
            // The year drop-down is looked up by this short id, unlike the other fields.
            string ano = "DdlAnio"; //value
            string mes = "ctl00_MainContent_CldFecha_DdlMes";
            string dia = "ctl00_MainContent_CldFecha_DdlDia";
            string hora1 = "ctl00_MainContent_CldFecha_DdlHora";
            string minuto1 = "ctl00_MainContent_CldFecha_DdlMinuto";
            string segundo1 = "ctl00_MainContent_CldFecha_DdlSegundo";
            string hora2 = "ctl00_MainContent_CldFecha_DdlHoraFin";
            string minuto2 = "ctl00_MainContent_CldFecha_DdlMinutoFin";
            string segundo2 = "ctl00_MainContent_CldFecha_DdlSegundofin";
            string btnBusqueda = "ctl00_MainContent_BtnBusqueda";
            string UpdateProgress1 = "ctl00_MainContent_UpdateProgress1";
            string noResultados = "ctl00_MainContent_PnlNoResultados";
            string Complemento = "ddlComplementos";

            DataTable resultados;
            DateTime lastDate;
            DateTime finalDate;
            List<double> difSegundos;
            CLS_SATBot bot;
            bool presentarNoDescargados = false;

            try
            {
                resultados = CLS_SATBot.FormatTable();
                timer2.Enabled = true;
                timer2.Start();
                try
                {
                    seTerminoPorFallaDeInternet = false;
                    SATBrowser.Document.GetElementById(radioFecha).InvokeMember("Click");
                }
                catch
                {
                    seTerminoPorFallaDeInternet = true;
                    TerminarPorFaltaDeInternet();
                }

                while (SATBrowser.Document.GetElementById(rfcReceptor) == null || string.Equals(SATBrowser.Document.GetElementById(rfcReceptor).GetAttribute("disabled"), "disabled"))
                {
                    Application.DoEvents();
                    if (falloBusqueda)
                    {
                        timer2.Stop();
                        timer2.Enabled = false;
                        falloBusqueda = false;
                        falloBusquedaBandera = true;
                        SATBrowser.Navigate(SATBrowser.Url);
                        return resultados;
                    }
                }   

                timer2.Stop();
                timer2.Enabled = false;
                // Every window lies inside this day, since the page takes a single date; finalDate
                // is its 23:59:59.
                initialDate = new DateTime(registrosSeleciconados[currentDay].Año, registrosSeleciconados[currentDay].Mes, registrosSeleciconados[currentDay].Dia, 0, 0, 0);
                lastDate = initialDate.AddHours(1);
                DateTime nextDay = initialDate.AddDays(1);
                finalDate = nextDay.AddSeconds(-1);
                difSegundos = new List<double>();
                bot = new CLS_SATBot();

                do
                {                    
                    timer2.Stop();
                    timer2.Enabled = false;
                    timer2.Enabled = true;
                    timer2.Start();

                    DateTime inicioVentana = initialDate;
                    satDownloadXtraUserControl1.SetDia("Fecha en proceso Recibidos: " + initialDate.ToShortDateString());
                    satDownloadXtraUserControl1.SetRango("Busqueda: " + initialDate.ToString("HH:mm:ss") + " - " + lastDate.ToString("HH:mm:ss"));

                    SATBrowser.Document.GetElementById(ano).SetAttribute("value", initialDate.Year.ToString());
                    SATBrowser.Document.GetElementById(mes).SetAttribute("value", initialDate.Month.ToString());
                    // The day is sent with two digits, for example 05, while the month and the
                    // times are sent unpadded.
                    SATBrowser.Document.GetElementById(dia).SetAttribute("value", initialDate.Day.ToString("D2"));
                    SATBrowser.Document.GetElementById(hora1).SetAttribute("value", initialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(minuto1).SetAttribute("value", initialDate.Minute.ToString());
                    SATBrowser.Document.GetElementById(segundo1).SetAttribute("value", initialDate.Second.ToString());
                    SATBrowser.Document.GetElementById(hora2).SetAttribute("value", lastDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(minuto2).SetAttribute("value", lastDate.Minute.ToString());
                    SATBrowser.Document.GetElementById(segundo2).SetAttribute("value", lastDate.Second.ToString());

                    if (ComplementoComboBox.Text != "" && ComplementoComboBox.SelectedValue != null && ComplementoComboBox.SelectedValue.ToString() != "0")
                    {
                        SATBrowser.Document.GetElementById(Complemento).SetAttribute("value", ComplementoComboBox.SelectedValue.ToString());
                    }

                    SATBrowser.Document.GetElementById(btnBusqueda).InvokeMember("Click");

                    int i = 0;

                    //espera a que termine de cargar la página o de fallar la conexión con el SAT
                    while (true)
                    {
                        Application.DoEvents();
                        HtmlElement progreso = SATBrowser.Document.GetElementById(UpdateProgress1);
                        HtmlElement sinResultados = SATBrowser.Document.GetElementById(noResultados);

                        if (progreso != null && sinResultados != null)
                        {
                            if (string.Equals(progreso.Style, "display: none;") && i > 100000)
                            {
                                break;
                            }

                            if (string.Equals(sinResultados.Style, "text-align: center; display: inline;"))
                            {
                                presentarNoDescargados = true;
                                break;
                            }
                            i++;
                        }

                        if (falloBusqueda)
                        {
                            timer2.Stop();
                            timer2.Enabled = false;
                            falloBusqueda = false;
                            falloBusquedaBandera = true;

                            resultados.Rows.Clear();
                            SATBrowser.Navigate(SATBrowser.Url);
                            if (NoDescargados == null)
                            {
                                NoDescargados = new List<DateTime>();
                            }
                            NoDescargados.Add(initialDate);
                            return resultados;
                        }
                    }

                    if (SATBrowser.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros") != null)
                    {
                        TimeSpan diferencia = lastDate - initialDate;

                        // At under two seconds the capped window is kept as listed and a Mas500
                        // marker row is added, as in the issued-invoice search.
                        if (diferencia.TotalSeconds < 2)
                        {
                            try
                            {
                                bot.getResultsDataTable(SATBrowser, resultados);
                                satDownloadXtraUserControl1.SetGeneralMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));
                                SetProgramMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));

                                CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                                CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();

                                bitacora.FileName = "";
                                bitacora.FechaImportacion = DateTime.Now;
                                bitacora.XML = "";
                                bitacora.FullFileName = "";
                                bitacora.Origen = "Mas500";
                                bitacora.FechaDeEvento = DateTime.Now;
                                bitacora.Usuario = gUsuario.Login;
                                bitacora.Evento = "Busqueda";
                                bitacora.Message = initialDate.ToString() + lastDate.ToString();

                                if (bitacora != null)
                                {
                                    bitacoraBAL.Save(bitacora);
                                }

                                //Garantiza que el registro se guarde de primero de la busqueda
                                DataRow resultado = resultados.NewRow();
                                resultado["UUID"] = initialDate.ToString() + lastDate.ToString();
                                resultado["RFC Emisor"] = "Mas500";
                                resultados.Rows.Add(resultado);
                            }
                            catch (Exception)
                            {
                                //no se pudo importar
                            }

                            // Next window two seconds later at full hour width, clamped to the end
                            // of the day, with the halved widths forgotten.
                            initialDate = initialDate.AddSeconds(2);
                            lastDate = (initialDate.AddHours(1)) > finalDate ? finalDate : initialDate.AddHours(1);
                            difSegundos = new List<double>();
                        }
                        else
                        {
                            // Halves the capped window; 01:00:00 to 02:00:00 becomes 01:00:00 to
                            // 01:30:00, with 1800 pushed.
                            lastDate = initialDate.AddSeconds(Math.Truncate(diferencia.TotalSeconds / 2));
                            difSegundos.Add(Math.Truncate(diferencia.TotalSeconds / 2));
                        }
                    }
                    else
                    {
                        // Uncapped window: its rows are read, and the next one starts a second
                        // after its end, reusing the last halved width if any.
                        initialDate = (lastDate).AddSeconds(1);

                        if (difSegundos.Count > 0)
                        {
                            lastDate = ((initialDate.AddSeconds(difSegundos.Last())) > finalDate) ? finalDate : initialDate.AddSeconds(difSegundos.Last());
                            difSegundos.Remove(difSegundos.Last());
                        }
                        else
                        {
                            lastDate = (initialDate.AddHours(1)) > finalDate ? finalDate : initialDate.AddHours(1);
                        }

                        bot.getResultsDataTable(SATBrowser, resultados);

                        if (presentarNoDescargados)
                        {
                            if (NoDescargados == null)
                            {
                                NoDescargados = new List<DateTime>();
                            }

                            NoDescargados.Add(inicioVentana);
                            presentarNoDescargados = false;
                        }

                        if (resultados.Rows.Count > 0)
                        {
                            satDownloadXtraUserControl1.SetGeneralMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));
                            SetProgramMessage(String.Format("{0} Comprobantes encontrados...", resultados.Rows.Count));
                        }
                    }

                    TimeSpan final = finalDate - initialDate;
                } while ((finalDate - initialDate).TotalSeconds > 1);

                // Logs the day's count with origin EncontradosR; log failures are ignored.
                try
                {
                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();

                    bitacora.FileName = "";
                    bitacora.FechaImportacion = finalDate;
                    bitacora.XML = "";
                    bitacora.FullFileName = "";
                    bitacora.Origen = "EncontradosR";
                    bitacora.FechaDeEvento = finalDate;
                    bitacora.Usuario = gUsuario.Login;
                    bitacora.Evento = finalDate.ToString();
                    bitacora.Message = resultados.Rows.Count.ToString();

                    if (bitacora != null)
                    {
                        bitacoraBAL.Save(bitacora);
                    }
                }
                catch (Exception)
                {
                }


                foreach (DataRow item in resultados.Rows)
                {
                    try
                    {
                        TablaResultados.ImportRow(item);
                    }
                    catch (Exception)
                    {

                        //no se pudo importar
                    }
                    
                }
                satDownloadXtraUserControl1.SetRango("");
                timer2.Stop();
                timer2.Enabled = false;
                return resultados;
            }
            catch (Exception ex)
            {
                string msj = string.Format("GetComprobantesRecibidos: {0}", ex.Message);
                if (seTerminoPorFallaDeInternet)
                {
                    throw new Exception("Sesión Finalizada");
                }
                throw new Exception(msj);
            }
        }

        /// <summary>
        /// Downloads the XML files of the given rows into the folder of the running type and,
        /// unless the day is being sliced, imports them and closes the day. A FileSystemWatcher on
        /// the folder reports each new XML through onCreated while DescargaParalela runs, and is
        /// always detached afterwards. A TimeoutException is swallowed, which leaves the day
        /// unmarked and currentDay unchanged; any other exception is rethrown with its message.
        /// </summary>
        private void downloadComprobantes(DataTable dt)
        {
            try
            {                
                // The cookie of the browser's current page is passed to the parallel download.
                string cookie = XMLSATHandler.getCookie(SATBrowser.Document.Url.ToString());
                List<string> folders = new List<string>();
                string folder = "";

                if (SendedCheckEdit.Checked)
                {
                    folders.Add(generalConfig.FolderFacturasEmitidas);
                }
                if (ReceivedCheckEdit2.Checked)
                {
                    folders.Add(generalConfig.FolderFacturasRecibidas);
                }

                // Only the folder of the running type is used; any value other than ingreso means
                // the received-invoices folder.
                if (tipoComprobante == "ingreso")
                {
                    folder = generalConfig.FolderFacturasEmitidas;
                }
                else
                {
                    folder = generalConfig.FolderFacturasRecibidas;
                }

                if (!string.IsNullOrEmpty(folder))
                {
                    if (!Directory.Exists(folder))
                    {
                        Directory.CreateDirectory(folder);
                    }

                    satDownloadXtraUserControl1.SetGeneralMessage("Descargando " + FechaDeDescarga + "...");
                    satDownloadXtraUserControl1.SetDescargaMessage("Descargando " + FechaDeDescarga + "...");                    

                    // Each .xml created in the folder raises onCreated, which advances the
                    // progress and marks the row downloaded in TablaResultados.
                    FileSystemWatcher watcher = new FileSystemWatcher();
                    watcher.Path = folder;
                    watcher.Filter = "*.xml";
                    watcher.Created += onCreated;
                    watcher.EnableRaisingEvents = true;
                    // Current status text, restored by DescargaParalela before downloading and
                    // reused by its retries.
                    msjDeTrabajo = ProgramMessageBarStaticItem.Caption;

                    try
                    {
                        DescargaParalela(dt, folder, cookie);
                    }
                    finally
                    {
                        watcher.EnableRaisingEvents = false;
                        watcher.Created -= onCreated;
                        watcher.Dispose();
                    }

                    // Canceled rows are taken from everything gathered in the session, not only
                    // from dt, and importFaltantes writes them after the import.
                    DataRow[] errores = TablaResultados.Select("[Estado] = 'Cancelado'");

                    int TotalComprobantes = 0;

                    // With slicing active only the download runs. The files of earlier slices stay
                    // in the folder and are imported together on the final call, which
                    // DocumentCompleted makes after setting isBatched back to false.
                    if (!isBatched)
                    {                        
                        // RefrescarTimer reloads the consult page every five minutes while the
                        // import and its dialogs run, and SoloRefrescar makes DocumentCompleted
                        // skip those loads.
                        RefrescarTimer.Enabled = true;
                        RefrescarTimer.Start();
                        downloadFlag = false;
                        import(folder, out TotalComprobantes);
                        if (errores != null && errores.Length > 0)
                        {
                            importFaltantes(errores);
                        }
                        // Outside direct mode each catalog dialog is offered whenever it has rows;
                        // in direct mode only those whose box is checked.
                        if (!EsDirectoParam || ClientsCheckEdit.Checked)
                        {
                            importClients();
                        }
                        if (!EsDirectoParam || SupplierCheckEdit.Checked)
                        {
                            importSuppliers();
                        }
                        if (!EsDirectoParam || WorkerCheckEdit.Checked)
                        {
                            importWorkers();
                        }
                        if (!EsDirectoParam || ProducCheckEdit.Checked)
                        {
                            importProducts();
                        }
                        if (!EsDirectoParam || SupplierProcutCheckEdit.Checked)
                        {
                            importSupplierProducts();
                        }
                        if (!EsDirectoParam || WorkerProductCheckEdit.Checked)
                        {
                            importWorkerProducts();
                        }
                        if (!EsDirectoParam)
                        {
                            showErrors();
                        }
                        
                        // Marks the day downloaded, unless its search timed out or its import
                        // failed, with the count from import() and the issue date
                        // of the last row. currentDay then moves to the next day.
                        // DocumentCompleted compares it with selectedDays to choose between BUSCAR
                        // and TERMINAR.
                        if (currentDay < selectedDays)
                        {
                            string ultimoComprobante = "";

                            if (dt.Rows.Count > 0)
                            {
                                ultimoComprobante = dt.Rows[dt.Rows.Count - 1]["UUID"].ToString();
                            }
                            
                            if (!falloBusquedaBandera && !falloImportacion)
                            {
                                registrosSeleciconados[currentDay].Descargado = true;

                                if (dt.Rows.Count > 0)
                                {
                                    registrosSeleciconados[currentDay].FechaUltimoComprobante = Convert.ToDateTime(dt.Rows[dt.Rows.Count - 1]["Fecha de Emisión"]);
                                }

                                registrosSeleciconados[currentDay].TotalComprobantes = TotalComprobantes;
                                registrosBAL.save(registrosSeleciconados[currentDay]);
                            }
                            Application.DoEvents();
                            // currentDay advances even when the day was not marked, so a failed
                            // day is passed over rather than retried in this pass.
                            currentDay++;
                            downloadFlag = false;                            
                        }

                        // The refresh timer and its flag are cleared once the day is done, so the
                        // next consult page load runs the state machine again.
                        RefrescarTimer.Stop();
                        RefrescarTimer.Enabled = false;
                        SoloRefrescar = false;
                    }
                }

            }
            catch (TimeoutException)
            {

            }
            catch (Exception ex)
            {
                // Rethrown with only the message; DocumentCompleted shows it or, in direct mode,
                // closes the form.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Downloads with up to 10 retries, 6 seconds apart. Each retry deletes the files of the
        /// rows being downloaded and resets the progress, so a retry starts over for them. After the 10th
        /// failure TerminarPorFaltaDeInternet throws, ending the run.
        /// </summary>
        private void DescargaParalela(DataTable dt, string folder, string cookie)
        {
            try
            {
                // Being offline goes straight into the retry path below, the same as a failed
                // download.
                if (!CLS_Internet.isConnectedtoInternet())
                {
                    throw new Exception("Error en la conexión a Internet");
                }
                else
                {                    
                    SetProgramMessage(msjDeTrabajo);
                    new XMLSATHandler().ParallelDownload(dt, folder, cookie);

                    contIntentosDescarga = 0;
                }
            }
            catch (Exception)
            {                
                // rowIndex restarts because the batch's files are deleted before the retry.
                rowIndex = 0;
                contIntentosDescarga++;
                if (contIntentosDescarga == 1)
                {
                    // On the first failure the working status text is saved before the retry
                    // messages replace it.
                    msjDeTrabajo = ProgramMessageBarStaticItem.Caption;
                }

                if (contIntentosDescarga <= 10)
                {
                    SetProgramMessage("Falló la Conexión a Internet. Intentando Recuperar Conexión: " + contIntentosDescarga.ToString() + " de 10");
                    System.Threading.Thread.Sleep(6000);
                    if (SendedCheckEdit.Checked)
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), f => BorrarSiEsDelLote(f, dt));
                    }
                    if (ReceivedCheckEdit2.Checked)
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), f => BorrarSiEsDelLote(f, dt));
                    }
                    satDownloadXtraUserControl1.InicializarProgressDescarga();
                    satDownloadXtraUserControl1.SetMaximoDescarga(dt.Rows.Count);

                    // The retry is a recursive call; when a later attempt succeeds it resets
                    // contIntentosDescarga, so the check below stays false in this frame.
                    DescargaParalela(dt, folder, cookie);
                }
                // Reached on the eleventh failure, when no further retry is made.
                if(contIntentosDescarga > 10)
                {
                    seTerminoPorFallaDeInternet = true;
                    TerminarPorFaltaDeInternet();
                }
            }
        }

        /// <summary>
        /// Deletes the file when its name, up to the first dot, is the UUID of a row in dt.
        /// </summary>
        private void BorrarSiEsDelLote(string ruta, DataTable dt)
        {
            string nombre = Path.GetFileName(ruta);
            int punto = nombre.IndexOf('.');
            // A1B2.xml gives A1B2; a name with no dot, or one starting with a dot, is compared
            // whole. The comparison ignores case.
            string uuid = punto > 0 ? nombre.Substring(0, punto) : nombre;
            if (dt.AsEnumerable().Any(r => string.Equals(r["UUID"].ToString(), uuid, StringComparison.OrdinalIgnoreCase)))
            {
                File.Delete(ruta);
            }
        }

        /// <summary>
        /// Imports every XML file in folder into the invoice store for the current day and records
        /// each file's outcome in the Importado and Resultado columns of TablaResultados. Files
        /// whose UUID is already stored for that day are only counted. Each file goes through
        /// ImportComprobante2 into in-memory tables built from the store's schemas, and Processdts
        /// writes them all at the end with the counters gathered on the way. A failure outside a
        /// single file sets falloImportacion and shows the message; either way every file of the
        /// running type's folder is deleted afterwards.
        /// </summary>
        private void import(string folder, out int totalComprobantes)
        {
            // Both timers are stopped so no connection retry or search timeout fires while the
            // import runs.
            timer1.Stop();
            timer1.Enabled = false;
            
            timer2.Stop();
            timer2.Enabled = false;
            totalComprobantes = 0;
            falloImportacion = false;

            if (!string.IsNullOrEmpty(folder))
            {
                try
                {
                    satDownloadXtraUserControl1.SetGeneralMessage("Importando " + FechaDeDescarga + "...");
                    satDownloadXtraUserControl1.SetImportacionMessage("Importando " + FechaDeDescarga + "...");
                    int i = 1;

                    CLS_Bitacora_BAL bitacoraBAL = new CLS_Bitacora_BAL();
                    CLS_BitacoraInfo bitacora = new CLS_BitacoraInfo();

                    DirectoryInfo dirInfo = new DirectoryInfo(folder);
                    FacturasInfoXDia = new List<CLS_gMaestraInfo>();
                    CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();
                    CLS_gComproanteSAT_BAL gComproanteSATBAL = new CLS_gComproanteSAT_BAL();
                    // The six catalog datasets are recreated for each call with the condition 1 >
                    // 2, which is never true, and FillAdditionalBooks adds to them from this
                    // import's files.
                    ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    TrabajadorDataset = new CLS_BookDataset("eEmployee", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, gMaestraSATBAL.ConnectionString);
                    FileInfo[] files = dirInfo.GetFiles("*.xml");

                    // The result columns are added on the first import of the session and reused
                    // on later days; their presence tells TerminarPorFaltaDeInternet and
                    // timer1_Tick that an import has run.
                    if (!TablaResultados.Columns.Contains("Importado"))
                    {
                        TablaResultados.Columns.Add("Importado", typeof(bool));
                    }

                    if (!TablaResultados.Columns.Contains("Resultado"))
                    {
                        TablaResultados.Columns.Add("Resultado", typeof(string));
                    }

                    satDownloadXtraUserControl1.InicializarProgressImportacion();
                    satDownloadXtraUserControl1.SetMaximoImportacion(files.Length);
                    Application.DoEvents();

                    CLS_MAESTRA pubMaster = new CLS_MAESTRA();
                    // Tables taken from the store's schemas; ImportComprobante2 adds rows to them
                    // by reference and Processdts writes them all after the loop.
                    DataTable gMaestraPubTable = gMaestraSATBAL.GetTableSchema("gMaestraSat", "1");

                    DataTable gCompraEncPubTable = gMaestraSATBAL.GetTableSchema("gComprobanteSATENC", "1");
                    DataTable gCompraEncPartidasPubTable = gMaestraSATBAL.GetTableSchema("gComprobanteSATENC", "2");
                    DataTable gImpuestosTrasladosPubTable = gMaestraSATBAL.GetTableSchema("Aud_ImpuestosTraslados", "1");
                    DataTable gImpuestosRetencionesPubTable = gMaestraSATBAL.GetTableSchema("Aud_ImpuestosRetenciones", "1");
                    DataTable gCompraPagosPagoPubTable = gMaestraSATBAL.GetTableSchema("ComplementosPagosPagoSAT", "1");
                    DataTable gCompraPagosDoctoPubTable = gMaestraSATBAL.GetTableSchema("ComplementosPagosDoctoRelacionadoSAT", "1");
                    DataTable gCompraPagosImpuestosPubTable = gMaestraSATBAL.GetTableSchema("ComplementosPagosImpuestosSAT", "1");
                    DataTable gCompraPagosTrasladoPubTable = gMaestraSATBAL.GetTableSchema("ComplementosPagosTrasladoSAT", "1");
                    DataTable gCompraPagosRetencionPubTable = gMaestraSATBAL.GetTableSchema("ComplementosPagosRetencionSAT", "1");
                    DataTable gBitacoraPubTable = gMaestraSATBAL.GetTableSchema("gBitacoraSAT", "1");
                    DataTable gRecibosPubTable = gMaestraSATBAL.GetTableSchema("gRecibosSAT", "1");
                    // UUIDs already stored for the current day, passed as yyyy-MM-dd; a file whose
                    // name before the first dot, uppercased, is in this list is not imported
                    // again.
                    List<string> cargados = gMaestraSATBAL.getuuids(new DateTime(registrosSeleciconados[currentDay].Año, registrosSeleciconados[currentDay].Mes, registrosSeleciconados[currentDay].Dia).ToString("yyyy-MM-dd"));
                    // Counters passed to ImportComprobante2 and Processdts. CP_PEND_MOV_PART and
                    // CP_BLOQ go by value and are raised by one here after each imported file; the
                    // others go by reference and are advanced inside ImportComprobante2.
                    // CT_BITACORA numbers the log rows.
                    int CP_PEND_MOV_PART = 0;
                    int CP_BLOQ = 0;
                    int CNT_FIRMA = 0;
                    int CNT_LOTE = 0;
                    int CP_BLOQ_LOTE = 0;
                    int CP_BLQTRANS = 0;
                    int CP_BLQREL = 0;
                    int CP_BLQIMP = 0;
                    int CP_BLQTRAS = 0;
                    int CT_BITACORA = 0;
                    int CP_BLQ_RECIBOS = 0;

                    foreach (FileInfo file in files)
                    {
                        if (cargados.Contains(file.Name.Substring(0, file.Name.IndexOf('.')).ToUpper()))
                        {
                            satDownloadXtraUserControl1.SetImportacionMessage(" " + i.ToString() + " de " + files.Length.ToString() + " comprobantes");
                            satDownloadXtraUserControl1.ImportacionStep();
                            Application.DoEvents();
                            i++;
                        }
                        else
                        { 
                        // The result row is found by the file name up to the first dot, used as
                        // the UUID; a file without a matching row throws at registro[0], and only
                        // the log entry in the catch records it.
                        DataRow[] registro = TablaResultados.Select(string.Format("UUID = '{0}'",file.Name.Substring(0,file.Name.IndexOf('.'))), "", DataViewRowState.CurrentRows);
                            try
                            {
                                satDownloadXtraUserControl1.SetImportacionMessage(" " + i.ToString() + " de " + files.Length.ToString() + " comprobantes");
                                satDownloadXtraUserControl1.ImportacionStep();
                                Application.DoEvents();

                                CLS_gMaestraInfo fInfo = new CLS_gMaestraInfo();
                                fInfo = CLS_SATBot.GetgMaestraInfoFromData(fInfo, registro[0], generalConfig, CompanyInfo);

                                gMaestraSATBAL.ImportComprobante2(ref fInfo, ref bitacora, CompanyInfo, file, registro[0], ref gMaestraPubTable, ref gCompraEncPubTable, ref gCompraEncPartidasPubTable,
                                    ref gImpuestosTrasladosPubTable, ref gImpuestosRetencionesPubTable, ref gCompraPagosPagoPubTable, ref gCompraPagosDoctoPubTable, ref gCompraPagosImpuestosPubTable, ref gCompraPagosTrasladoPubTable, ref gCompraPagosRetencionPubTable
                                    , ref gRecibosPubTable
                                    , CP_PEND_MOV_PART, CP_BLOQ, ref CNT_FIRMA, ref CNT_LOTE, ref CP_BLOQ_LOTE, 
                                    ref CP_BLQTRANS, ref CP_BLQREL, ref CP_BLQIMP, ref CP_BLQTRAS,
                                    ref CP_BLQ_RECIBOS);
                                CP_PEND_MOV_PART += 1; CP_BLOQ += 1;

                                    CLS_AdditionalComponentsBAL complementsBAL = new CLS_AdditionalComponentsBAL();

                                    try
                                    {
                                        // A failure while reading the catalogs is appended to
                                        // Resultado, but the invoice still counts as imported.
                                        complementsBAL.FillAdditionalBooks(fInfo.Origen, file.FullName, ref ClientsDataset, ref SuppliersDataset, ref TrabajadorDataset, ref ProductDataset,
                                            ref SupplierProductDataset, ref TrabajadorProductDataset);
                                    }
                                    catch (Exception ex)
                                    {
                                        if (registro != null && registro.Length > 0)
                                        {
                                            registro[0]["Resultado"] = string.Format("adicional: {0} - {1}", registro[0]["Resultado"], ex.Message);
                                        }
                                    }

                                if (registro != null && registro.Length > 0)
                                {
                                    registro[0]["Importado"] = true;
                                    registro[0]["Resultado"] = string.Format("{0} - {1}", registro[0]["Resultado"], "OK");
                                }

                                i++;

                                // One log row per imported file, written together with the other
                                // tables by Processdts.
                                DataRow bitacoraEnc = gBitacoraPubTable.NewRow();
                                bitacoraEnc["NUM_DOC"] = CT_BITACORA;
                                bitacoraEnc["CVE_BLOQ"] = 0;
                                bitacoraEnc["FHA_ALTA"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                bitacoraEnc["USUARIO"] = gUsuario.Iniciales;
                                bitacoraEnc["NUMDOCPADRE"] = 0;
                                bitacoraEnc["BLQPADRE"] = 0;
                                bitacoraEnc["CONT_ENC"] = 1;
                                bitacoraEnc["FileNameSAT"] = file.Name;
                                bitacoraEnc["FechaImportacionSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                bitacoraEnc["XMLSAT"] = fInfo == null || string.IsNullOrEmpty(fInfo.XML) ? "" : fInfo.XML;
                                bitacoraEnc["FullFileNameSAT"] = file.FullName;
                                bitacoraEnc["OrigenSAT"] = string.IsNullOrEmpty(fInfo.Origen) ? "Desconocido" : fInfo.Origen;
                                bitacoraEnc["FechaDeEventoSAT"] = DateTime.Now.ToString("yyyy-MM-dd H:mm:ss");
                                bitacoraEnc["gUsuarioSAT"] = gUsuario.Login;
                                bitacoraEnc["EventoSAT"] = "Importación";

                                gBitacoraPubTable.Rows.Add(bitacoraEnc);
                                CT_BITACORA += 1;
                            }
                            catch (Exception ex)
                            {
                                // A failed file is marked not imported with the error as its
                                // result and is logged through bitacoraBAL at once; the loop goes
                                // on with the next file.
                                if (registro != null && registro.Length > 0)
                                {
                                    registro[0]["Importado"] = false;
                                    registro[0]["Resultado"] = ex.Message;
                                }

                                if (bitacora != null)
                                {
                                    bitacora.Message = ex.Message;
                                    bitacora.FechaImportacion = DateTime.Now;
                                    bitacora.FechaDeEvento = DateTime.Now;
                                    bitacoraBAL.Save(bitacora);
                                }
                            }
                        }
                    }

                    // Writes all gathered tables at once; a failure here sets falloImportacion for
                    // the whole day even though every file was processed.
                    gMaestraSATBAL.Processdts(gMaestraPubTable, gCompraEncPubTable, gCompraEncPartidasPubTable, gImpuestosTrasladosPubTable, gImpuestosRetencionesPubTable,
                        gCompraPagosPagoPubTable, gCompraPagosDoctoPubTable, gCompraPagosImpuestosPubTable, gCompraPagosTrasladoPubTable, gCompraPagosRetencionPubTable
                        , gBitacoraPubTable, gRecibosPubTable,
                        CP_PEND_MOV_PART, CP_BLOQ, CNT_FIRMA, CNT_LOTE, CP_BLOQ_LOTE,
                        CP_BLQTRANS, CP_BLQREL, CP_BLQIMP, CP_BLQTRAS, CT_BITACORA,
                        CP_BLQ_RECIBOS);
                }
                catch (Exception ex)
                {
                    falloImportacion = true;
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    // Runs whether or not the import failed: the wait form is closed if it is
                    // showing, and every file in the running type's folder is deleted, so the next
                    // day starts with an empty folder.
                    if(splashScreenManager1.IsSplashFormVisible)
                    {
                        splashScreenManager1.CloseWaitForm();
                    }

                    if (tipoComprobante == "ingreso")
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), File.Delete);
                    }
                    else
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), File.Delete);
                    }
                }
            }
            else
                throw new Exception("No se pudo encontrar el directorio de origen");
        }
        
        private void importFaltantes()
        {
            try
            {
                satDownloadXtraUserControl1.SetGeneralMessage("Verificando Cancelados.");
                satDownloadXtraUserControl1.SetGeneralMessage(String.Format("{0} de {1} Comprobantes.",rowIndex, Comprobantes.Rows.Count));
                satDownloadXtraUserControl1.SetDescargaMessage(String.Format(" {0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));
                satDownloadXtraUserControl1.DescargaStep();
                satDownloadXtraUserControl1.IncrementaContador();
                Application.DoEvents();
                if (FaltantesSAT != null && FaltantesSAT.Rows.Count > 0)
                {
                    CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();

                    foreach (DataRow row in FaltantesSAT.Rows)
                    {
                        if(row["RFC Emisor"] != "Mas500")
                        { 
                        if (gMaestraSATBAL.ExistComprobante(row["UUID"].ToString()))
                        {
                            CLS_gMaestraInfo fact = gMaestraSATBAL.GetEntityObjectsByUUID(row["UUID"].ToString(), campos);                            
                            fact.Cancelado = true;
                            gMaestraSATBAL.Save(fact);
                        }
                        else
                        {
                            CLS_gMaestraInfo factura = new CLS_gMaestraInfo();
                            factura.uuid = row["UUID"].ToString();
                            factura.RFCEmisor = row["RFC Emisor"].ToString();
                            factura.RFCReceptor = row["RFC Receptor"].ToString();
                            factura.RazonSocialEmisor = row["Razón Social Emisor"].ToString();
                            factura.RazonSocialReceptor = row["Razón Social Receptor"].ToString();
                            factura.FechaFacturacion = Convert.ToDateTime(row["Fecha de Emisión"]);
                            factura.FechaTimbrado = Convert.ToDateTime(row["Fecha de Timbrado"]);
                            factura.Total = Convert.ToDouble((row["Total"].ToString()).Replace("$", "").Replace(",", ""));
                            factura.TipoComprobante = row["Tipo Comprobante"].ToString().ToUpper();
                            factura.Cancelado = (string.Equals(row["Estado"].ToString().ToUpper(), "CANCELADO")) ? true : false;
                            gMaestraSATBAL.Save(factura);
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
        /// Writes the canceled rows into the invoice store. A UUID already stored is only flagged
        /// as canceled; an unknown one is saved as a minimal record built from the portal's
        /// columns, with a blank XML and the unclassified group of its origin and type. Each
        /// handled row is marked imported in TablaResultados. The first failure shows a message box
        /// and the remaining rows are skipped.
        /// </summary>
        private void importFaltantes(DataRow[] rows)
        {
            try
            {
                DateTime fecha = new DateTime();
                satDownloadXtraUserControl1.SetGeneralMessage("Verificando cancelados...");
                // Comprobantes and rowIndex refer to the current day's search, so the counts shown
                // are those of the download just finished.
                satDownloadXtraUserControl1.SetGeneralMessage(String.Format("{0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));
                satDownloadXtraUserControl1.SetDescargaMessage(String.Format(" {0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));
                satDownloadXtraUserControl1.DescargaStep();
                satDownloadXtraUserControl1.IncrementaContador();
                Application.DoEvents();
                CLS_gMaestraSAT_BAL gMaestraSATBAL = new CLS_gMaestraSAT_BAL();

                foreach (DataRow row in rows)
                {
                    if (row["RFC Emisor"] != "Mas500")
                    {
                        // Found by UUID to record the outcome; the column checks below add
                        // Importado and Resultado only when import has not done so already.
                        DataRow[] registro = TablaResultados.Select(String.Format("UUID = '{0}'", row["UUID"]), "", DataViewRowState.CurrentRows);
                        if (gMaestraSATBAL.ExistComprobante(row["UUID"].ToString()))
                        {
                            CLS_gMaestraInfo fact = gMaestraSATBAL.GetEntityObjectsByUUID(row["UUID"].ToString(), campos);
                            fact.Cancelado = true;
                            gMaestraSATBAL.Save(fact);

                            if (!TablaResultados.Columns.Contains("Importado"))
                            {
                                TablaResultados.Columns.Add("Importado", typeof(bool));
                            }

                            registro[0]["Importado"] = true;
                        }
                        else
                        {
                            CLS_AgrupacionesBAL agrupacionesBAL = new CLS_AgrupacionesBAL();

                            CLS_gMaestraInfo factura = new CLS_gMaestraInfo();
                            factura.uuid = row["UUID"].ToString();
                            
                            factura.RFCEmisor = row["RFC Emisor"].ToString();
                            factura.RFCReceptor = row["RFC Receptor"].ToString();
                            factura.RazonSocialEmisor = row["Razón Social Emisor"].ToString();
                            factura.RazonSocialReceptor = row["Razón Social Receptor"].ToString();
                            factura.FechaFacturacion = Convert.ToDateTime(row["Fecha de Emisión"]);
                            factura.FechaTimbrado = Convert.ToDateTime(row["Fecha de Timbrado"]);
                            // Date used for the month and year: the stamp date when TipoFecha is
                            // Fecha de Timbrado or empty, the issue date otherwise.
                            fecha = string.Equals(generalConfig.TipoFecha, "Fecha de Timbrado") ? Convert.ToDateTime(factura.FechaTimbrado) : (string.IsNullOrEmpty(generalConfig.TipoFecha) ? Convert.ToDateTime(factura.FechaTimbrado) : factura.FechaFacturacion);
                            // The portal shows totals as currency text; removing $ and commas
                            // turns $1,234.50 into 1234.50 before the conversion.
                            factura.Total = Convert.ToDouble((row["Total"].ToString()).Replace("$", "").Replace(",", ""));
                            factura.TipoComprobante = row["Tipo Comprobante"].ToString().ToUpper();
                            // True only for the Estado text CANCELADO in any case; the rows passed
                            // here were selected with Estado = 'Cancelado'.
                            factura.Cancelado = (string.Equals(row["Estado"].ToString().ToUpper(), "CANCELADO")) ? true : false;
                            factura.XML = " ";
                            factura.Mes = getMonthName(fecha.Month);
                            factura.Año = fecha.Year;
                            // The comparison uses the issuer's RFC against the company
                            // RFC.
                            factura.Origen = (string.Equals(factura.RFCEmisor.ToUpper(), RFCtextEdit.EditValue.ToString().ToUpper())) ? "Clientes" : "Proveedores";
                            factura.AgrupacionId = agrupacionesBAL.GetAgrupacionSinClasificar(factura.Origen, factura.TipoComprobante).Id;
                            gMaestraSATBAL.Save(factura);

                            if (!TablaResultados.Columns.Contains("Importado"))
                            {
                                TablaResultados.Columns.Add("Importado", typeof(bool));
                            }

                            if (!TablaResultados.Columns.Contains("Resultado"))
                            {
                                TablaResultados.Columns.Add("Resultado", typeof(string));
                            }

                            registro[0]["Importado"] = true;
                            registro[0]["Resultado"] = "OK";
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
        /// Spanish month name for 1 to 12, stored as the record's month; any other number gives an
        /// empty string.
        /// </summary>
        private string getMonthName(int month)
        {
            switch (month)
            {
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
        /// Offers to list the ErroresSAT rows in the xANR120010 grid; nothing is shown when the
        /// table is null or empty, or when the user answers no.
        /// </summary>
        private void showErrors()
        {
            if (ErroresSAT != null && ErroresSAT.Rows.Count > 0)
            {   
                if (MessageBox.Show(String.Format( "No se han podido descargar {0} comprobantes. Desea visualizarlos?", ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                {
                    using (xANR120010 xANR120010 = new xANR120010())
                    {
                        xANR120010.setDatasource(ErroresSAT);
                        xANR120010.ShowDialog();
                    }
                }
            }
        }

        /// <summary>
        /// Shows TablaResultados as the session summary in a modal dialog: every row found in the
        /// session and, once an import ran, its Importado and Resultado values.
        /// </summary>
        private void ShowResults()
        {
            using (xANR120010 xANR120010 = new xANR120010() { Text = "RESUMEN DE LA DESCARGA" })
            {
                xANR120010.setDatasource(TablaResultados);
                xANR120010.ShowDialog();
            }
        }

        /// <summary>
        /// Offers the clients gathered during the last import in the xANC180010 dialog, passing
        /// whether the clients box is checked; nothing opens when no client was gathered. Errors
        /// are shown and not rethrown, so the later catalog dialogs still run.
        /// </summary>
        private void importClients()
        {
            try
            {
                if (ClientsDataset != null && ClientsDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC180010 xANC180010 = new xANC180010(ClientsDataset.HeaderTable, ClientsCheckEdit.Checked))
                    {
                        xANC180010.Text = "Clientes";
                        xANC180010.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same as importClients for suppliers, passing the suppliers box.
        /// </summary>
        private void importSuppliers()
        {
            try
            {
                if (SuppliersDataset != null && SuppliersDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC180010 xANC180010 = new xANC180010(SuppliersDataset.HeaderTable, SupplierCheckEdit.Checked))
                    {
                        xANC180010.Text = "Proveedores";
                        xANC180010.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same as importClients for workers, passing the workers box.
        /// </summary>
        private void importWorkers()
        {
            try
            {
                if (TrabajadorDataset != null && TrabajadorDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC180010 xANC180010 = new xANC180010(TrabajadorDataset.HeaderTable, WorkerCheckEdit.Checked))
                    {
                        xANC180010.Text = "Trabajadores";
                        xANC180010.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Offers the gathered products in the xANC190010 dialog with the products box state;
        /// nothing opens when there are none, and errors are only shown.
        /// </summary>
        private void importProducts()
        {
            try
            {
                if (ProductDataset != null && ProductDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC190010 xANC190010 = new xANC190010(ProductDataset.HeaderTable, ProducCheckEdit.Checked))
                    {
                        xANC190010.Text = "Productos";
                        xANC190010.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same as importProducts for supplier products, passing the supplier products box.
        /// </summary>
        private void importSupplierProducts()
        {
            try
            {
                if (SupplierProductDataset != null && SupplierProductDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC190010 xANC190010 = new xANC190010(SupplierProductDataset.HeaderTable, SupplierProcutCheckEdit.Checked))
                    {
                        xANC190010.Text = "Productos Proveedores";                        
                        xANC190010.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Same as importProducts for worker products, passing the worker products box.
        /// </summary>
        private void importWorkerProducts()
        {
            try
            {
                if (TrabajadorProductDataset != null && TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC190010 xANC190010 = new xANC190010(TrabajadorProductDataset.HeaderTable, WorkerProductCheckEdit.Checked))
                    {
                        xANC190010.Text = "Productos Trabajador";
                        xANC190010.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private bool DowloadCerAndKey(CLS_FielTemporalInfo Fiel)
        {
            try
            {
                CLS_FIEL_BAL fielBAL = new CLS_FIEL_BAL("");
                CLS_FIEL_Info fielInfo = fielBAL.GetFiel();

                if (fielInfo == null)
                {
                    return false;
                }

                fielInfo.SaveToDisk();
                rutaCer = fielInfo.CerFilePath;
                rutaKey = fielInfo.KeyFilePath;
                return true;
            }
            catch
            {
                return false;
            }
        }

        private void authenticate()
        {
            try
            {
                SATBrowser.Document.GetElementById("txtCertificate").InnerText = rutaCer;
                SATBrowser.Document.GetElementById("txtPrivateKey").InnerText = rutaKey;
                SATBrowser.Document.GetElementById("rfc").InnerText = FielInfo.RFC;
                SATBrowser.Document.GetElementById("privateKeyPassword").InnerText = FielInfo.ClavePrivada;
                try
                {
                    SATBrowser.Document.GetElementById("submit").InvokeMember("Click");
                }
                catch
                {
                    SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/");
                }                
            }
            catch (Exception)
            {
            }
        }

        #region Events
        /// <summary>
        /// Runs the xANC490010 dialog first and closes the form when it yields no WebSAT browser.
        /// Then it fills the complement list, the dates and the stored settings, loads the download
        /// records, creates the browser used for the run with its two handlers, and in direct mode
        /// clicks the download button itself. bEnableEvents is false during this work, which keeps
        /// the button handler from running, and the finally block sets it back.
        /// </summary>
        private void xANC200012_Load(object sender, EventArgs e)
        {
            xANC490010 xANC490010 = new xANC490010();
            xANC490010.ShowDialog();

            if(xANC490010.WebSAT == null)
            {
                this.Close();
            }

            // onCreated runs on the FileSystemWatcher's own thread and updates controls; this
            // turns off the WinForms check that would otherwise throw on those calls.
            CheckForIllegalCrossThreadCalls = false;
            SATBrowser = xANC490010.WebSAT;

            LoadComplementos();            

            // Both dates start at the current time; loadDate then replaces them with the caller's
            // parameters when they are given.
            FinDateEdit.DateTime = DateTime.Now;
            InicioDateEdit.DateTime = DateTime.Now;

            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    loadDate();
                    loadRegistros();
                    FormNameBarStaticItem.Caption = Name;
                    generalConfigBAL = new CLS_GeneralConfig_BAL();
                    generalConfig = generalConfigBAL.GetGeneralConfigInfo();

                    if (generalConfig != null)
                    {
                        // The stored settings override the password and catalog boxes, including
                        // what loadDate set from the parameters.
                        PasstextEdit.Text = generalConfig.ContrasenaSAT;
                        ClientsCheckEdit.Checked = generalConfig.AutoImmportClient;
                        SupplierCheckEdit.Checked = generalConfig.AutoImmportSupplier;
                        WorkerCheckEdit.Checked = generalConfig.AutoImmportTrabajador;
                        ProducCheckEdit.Checked = generalConfig.AutoImmportProduct;
                        SupplierProcutCheckEdit.Checked = generalConfig.AutoImportSupplierProduct;
                        WorkerProductCheckEdit.Checked = generalConfig.AutoImportTrabajadorProduct;
                    }

                    CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                    CompanyInfo = companiaBAL.GetCompaniaInfo();
                    // The trimmed company RFC is compared with the issuer RFC in importFaltantes
                    // to choose between clients and suppliers.
                    RFCtextEdit.Text = CompanyInfo.Rfc.Trim();
                    PasstextEdit.Focus();

                    // Every later navigation and page load of the run uses this new browser and
                    // its state-machine handlers.
                    SATBrowser = new WebBrowser();
                    SATBrowser.DocumentCompleted += SATBrowser_DocumentCompleted;
                    SATBrowser.Navigating += SATBrowser_Navigating;
                    if (EsDirectoParam)
                    {
                        bEnableEvents = true;
                        // The caller's password replaces the stored one, and bEnableEvents is set
                        // first because the button handler only runs when it is true.
                        PasstextEdit.Text = PassParam;
                        SavebarButtonItem.PerformClick();                        
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally { bEnableEvents = true; }
            }
        }

        /// <summary>
        /// Starts one pass of the download: the issued pass when issued is checked and not yet done
        /// in this session, otherwise the received pass once issued is done or unchecked. It saves
        /// the catalog boxes to the settings, clears the folders of the checked types, picks that
        /// type's records from registros and navigates to its consult page; the rest runs in
        /// SATBrowser_DocumentCompleted. TERMINAR clicks this button again to start the received
        /// pass after the issued one. Errors are shown, except in direct mode while contDirecto is
        /// 0.
        /// </summary>
        private void SavebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                seDebioDetener = false;
                bEnableEvents = false;
                Cursor = Cursors.WaitCursor;
                try
                {
                    if (!SendedCheckEdit.Checked && !ReceivedCheckEdit2.Checked)
                    {
                        throw new Exception("No ha seleccionado tipo de comprobante");
                    }

                    generalConfig.AutoImmportClient = ClientsCheckEdit.Checked;
                    generalConfig.AutoImmportProduct = ProducCheckEdit.Checked;
                    generalConfig.AutoImmportSupplier = SupplierCheckEdit.Checked;
                    generalConfig.AutoImmportTrabajador = WorkerCheckEdit.Checked;
                    generalConfig.AutoImportSupplierProduct = SupplierProcutCheckEdit.Checked;
                    generalConfig.AutoImportTrabajadorProduct = WorkerProductCheckEdit.Checked;
                    generalConfigBAL.Save(generalConfig);

                    NoDescargados = null;

                    // A new results table is made except when the received pass follows a finished
                    // issued pass, so the final summary lists both types.
                    if (!SendedCheckEdit.Checked || !seImportoEmitido)
                    {
                        TablaResultados = CLS_SATBot.FormatTable();
                    }

                    if (!CLS_Internet.isConnectedtoInternet())
                    {
                        throw new Exception("No ha sido posible acceder a internet");
                    }

                    if (SendedCheckEdit.Checked)
                    {
                        if (!Directory.Exists(generalConfig.FolderFacturasEmitidas))
                        {
                            Directory.CreateDirectory(generalConfig.FolderFacturasEmitidas);
                        }
                        // Leftover files are deleted so the watcher and the import see only this
                        // run's downloads.
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), File.Delete);
                    }
 
                    if (ReceivedCheckEdit2.Checked)
                    {
                        if (!Directory.Exists(generalConfig.FolderFacturasRecibidas))
                        {
                            Directory.CreateDirectory(generalConfig.FolderFacturasRecibidas);
                        }
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), File.Delete);
                    }
                    satDownloadXtraUserControl1.Visible = true;
                    satDownloadXtraUserControl1.IniciarProceso("Descarga del dia: " + Convert.ToDateTime(InicioDateEdit.EditValue).ToShortDateString() + " al " + Convert.ToDateTime(FinDateEdit.EditValue).ToShortDateString() + ".");

                    // Both the RFC and the password must be filled; otherwise no pass starts and
                    // no message is shown.
                    if (!string.IsNullOrEmpty(RFCtextEdit.Text) && !string.IsNullOrEmpty(PasstextEdit.Text) && SendedCheckEdit.Checked && !seImportoEmitido)
                    {
                        if (InicioDateEdit.EditValue != null && FinDateEdit.EditValue != null)
                        {
                            if ((DateTime)InicioDateEdit.EditValue <= (DateTime)FinDateEdit.EditValue)
                            {
                                registrosSeleciconados = new List<CLS_RegistroComprobantesDescargados>();
                                // Only the ingreso records are taken; selectedDays is their count,
                                // so a range of three days gives a pass of three days.
                                for (int i = 0; i < registros.Count; i++)
                                {
                                    var registro = registros[i];
                                    if (registro.TipoComprobante == "ingreso")
                                    {
                                        registrosSeleciconados.Add(registro);
                                    }
                                }

                                selectedDays = registrosSeleciconados.Count;
                                currentDay = 0;                                
                                update = false;
                                FechaDeDescarga = "";
                                tipoComprobante = "ingreso";
                                SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx");
                            }
                            else
                            { throw new Exception("La fecha final debe ser mayor o igua a la fecha inicial"); }
                        }
                        else
                        { throw new Exception("Faltan las fechas"); }
                    }

                    if (!string.IsNullOrEmpty(RFCtextEdit.Text) && !string.IsNullOrEmpty(PasstextEdit.Text) && ReceivedCheckEdit2.Checked && !seImportoRecibido)
                    {
                        // The received pass starts only if the issued pass is finished or
                        // unchecked, so at most one navigation starts per click.
                        if (seImportoEmitido || !SendedCheckEdit.Checked)
                        {
                            if (InicioDateEdit.EditValue != null && FinDateEdit.EditValue != null)
                            {
                                if ((DateTime)InicioDateEdit.EditValue <= (DateTime)FinDateEdit.EditValue)
                                {
                                    registrosSeleciconados = new List<CLS_RegistroComprobantesDescargados>();

                                    for (int i = 0; i < registros.Count; i++)
                                    {
                                        var registro = registros[i];
                                        if (registro.TipoComprobante == "egreso")
                                        {
                                            registrosSeleciconados.Add(registro);
                                        }
                                    }

                                    selectedDays = registrosSeleciconados.Count;
                                    currentDay = 0;                                    
                                    update = false;
                                    FechaDeDescarga = "";
                                    tipoComprobante = "egreso";
                                    SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx");
                                }
                                else
                                { throw new Exception("La fecha final debe ser mayor o igual a la fecha inicial"); }
                            }
                            else
                            { throw new Exception("Faltan las fechas"); }
                        }
                    }
                }
                catch (Exception ex)
                {
                    if (!EsDirectoParam || contDirecto != 0)
                    {
                        MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                }
                finally
                { 
                    bEnableEvents = true; 
                    Cursor = Cursors.Default;                    
                }
            }
        }

        /// <summary>
        /// Drives the run: each load of a consult page performs the step named by PASO, and every
        /// step except TERMINAR ends with IrMenuPortal navigating again, which brings the next
        /// load. Loads of other pages, and loads while SoloRefrescar is set, only wait for the
        /// browser. A session ends by throwing: the catch deletes the files at rutaCer and rutaKey
        /// and then shows the message or, in direct mode, closes the form.
        /// </summary>
        private void SATBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {
                if (SATBrowser.Document != null)
                {
                    if ((SATBrowser.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx") || SATBrowser.Url == new Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx")) && !SoloRefrescar)
                    {
                        switch (PASO)
                        {
                            case "BUSCAR":

                                // Both dates must be in 2011 or later; otherwise control falls out
                                // of these checks to the exception after them.
                                DateTime Inicio = InicioDateEdit.DateTime;
                                if (Inicio.Year >= 2011)
                                {
                                    Inicio = FinDateEdit.DateTime;
                                    if (Inicio.Year >= 2011)
                                    {
                                        falloBusqueda = false;
                                        falloBusquedaBandera = false;
                                        satDownloadXtraUserControl1.SetImportacionMessage("");
                                        satDownloadXtraUserControl1.SetDescargaMessage("");
                                        if (tipoComprobante == "ingreso")
                                        {
                                            SetProgramMessage("Comprobantes Emitidos.");
                                            satDownloadXtraUserControl1.SetGeneralMessage("Buscando Comprobantes Emitidos...");
                                            Comprobantes = getComprobantesEmitidos();
                                            satDownloadXtraUserControl1.InicializarProgressDescarga();
                                            satDownloadXtraUserControl1.SetMaximoDescarga(Comprobantes.Rows.Count);
                                        }
                                        else
                                        { 
                                        SetProgramMessage("Comprobantes Recibidos");
                                        satDownloadXtraUserControl1.SetGeneralMessage("Buscando Comprobantes Recibidos...");
                                        Comprobantes = getComprobantesRecibidos();
                                        satDownloadXtraUserControl1.InicializarProgressDescarga();
                                        satDownloadXtraUserControl1.SetMaximoDescarga(Comprobantes.Rows.Count);
                                        }
                                        downloadFlag = true;
                                        // downloadFlag ends up false after a timed-out search.
                                        downloadFlag = !falloBusquedaBandera;
                                        if (Comprobantes != null && Comprobantes.Rows.Count > 0)
                                        {
                                            rowIndex = 0;

                                            // 250 rows give two slices of 100 and a final one of
                                            // 50; 100 rows or fewer are downloaded in one go.
                                            if (Comprobantes.Rows.Count > batchLengh)
                                            {
                                                isBatched = true;
                                                batches = Comprobantes.Rows.Count / batchLengh;
                                                currentBatch = 0;
                                            }
                                        }

                                        // The next load of the consult page, started by
                                        // IrMenuPortal, downloads what this search found.
                                        PASO = "DESCARGAR";
                                        satDownloadXtraUserControl1.InicializarProgressDescarga();
                                        satDownloadXtraUserControl1.SetMaximoDescarga(Comprobantes.Rows.Count);
                                        IrMenuPortal();
                                        break;
                                    }
                                }

                                throw new Exception("No se pueden recuperar registros anteriores al año 2011");

                            case "DESCARGAR":

                                // Unsliced: download and import the day, then search the next day
                                // or finish the pass.
                                if (!isBatched)
                                {

                                    downloadComprobantes(Comprobantes);

                                    if (currentDay < selectedDays)
                                    {                           
                                        PASO = "BUSCAR";
                                    }
                                    else
                                    {
                                        PASO = "TERMINAR";
                                    }
                                    IrMenuPortal();
                                }
                                else 
                                {
                                    if (currentBatch < batches)
                                    {                                        
                                        // Slice currentBatch takes rows 100 × currentBatch up to
                                        // 100 × currentBatch + 99 in search order.
                                        DataTable rows = Comprobantes.AsEnumerable().Skip(batchLengh * currentBatch).Take(batchLengh).CopyToDataTable();
                                        downloadComprobantes(rows);
                                        currentBatch++;
                                        IrMenuPortal();
                                    }
                                    else
                                    {
                                        isBatched = false;

                                        DataTable restRows;

                                        // Remainder slice: for 250 rows it skips 200 and takes 50;
                                        // for 300 rows it is an empty clone, and the call still
                                        // imports the files of the earlier slices and closes the
                                        // day.
                                        if (Comprobantes.Rows.Count % batchLengh != 0)
                                        {
                                            restRows = Comprobantes.AsEnumerable().Skip(Comprobantes.Rows.Count - Comprobantes.Rows.Count % batchLengh).Take(Comprobantes.Rows.Count % batchLengh).CopyToDataTable();
                                        }

                                        else
                                        {
                                            restRows = Comprobantes.Clone();
                                        }
                                        downloadComprobantes(restRows);
                                        downloadFlag = false;

                                        if (currentDay < selectedDays)
                                        {
                                            PASO = "BUSCAR";
                                        }
                                        else
                                        {
                                            PASO = "TERMINAR";
                                        }
                                        IrMenuPortal();
                                    }
                                }

                                break;
                            case "TERMINAR":
                                // Marks the finished pass of the running type.
                                if (tipoComprobante == "ingreso")
                                {
                                    seImportoEmitido = true;
                                }
                                if (tipoComprobante == "egreso")
                                {
                                    seImportoRecibido = true;
                                }

                                if (SendedCheckEdit.Checked && seImportoEmitido)
                                {
                                    SetProgramMessage("Sesión de Facturas Emitidas Terminada Correctamente");
                                }

                                if (ReceivedCheckEdit2.Checked && seImportoRecibido)
                                {
                                    SetProgramMessage("Sesión de Facturas Recibidas Terminada Correctamente");
                                }

                                // With received unchecked this is always true; with received
                                // checked it is true only when received is done and issued is done
                                // or unchecked. After the issued pass of a run with both types it
                                // is false, and the else branch starts the received pass.
                                if (((SendedCheckEdit.Checked && seImportoEmitido) || !SendedCheckEdit.Checked) && (ReceivedCheckEdit2.Checked && seImportoRecibido) || !ReceivedCheckEdit2.Checked)
                                {
                                    SetProgramMessage("");
                                    seImportoEmitido = false;
                                    seImportoRecibido = false;
                                    satDownloadXtraUserControl1.FinProceso();
                                    loadRegistros();
                                    ShowResults();
                                    PASO = "BUSCAR";
                                    // The session ends by throwing; the catch below shows Sesión
                                    // finalizada or closes the form in direct mode.
                                    throw new Exception("Sesión finalizada");
                                }
                                else
                                {
                                    if (ReceivedCheckEdit2.Checked && !seImportoRecibido)
                                    {
                                        PASO = "BUSCAR";
                                        // Clicking the button again starts the received pass,
                                        // since seImportoEmitido is now true.
                                        SavebarButtonItem.PerformClick();
                                    }
                                }
                                
                                break;
                        }

                    }
                }
                else
                {
                    throw new Exception("No se ha cargado la página, por favor verifique el estado de la red y la página del SAT");
                }

                // Waits until the browser is idle before the handler returns; DoEvents keeps the
                // form responsive meanwhile.
                do
                {
                    Application.DoEvents();
                }
                while (SATBrowser.IsBusy);

                currentURL = SATBrowser.Url.ToString();
            }
            catch (Exception ex)
            {
                try
                {
                    // The files at rutaCer and rutaKey are removed whenever the run ends through
                    // an exception; errors, such as an unset path, are ignored.
                    File.Delete(rutaCer);
                    File.Delete(rutaKey);
                }
                catch
                {

                }

                if (!EsDirectoParam)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                else
                {
                    Close();
                }
            }

        }

        /// <summary>
        /// Checks the connection before each navigation once a page has loaded. When offline, the
        /// navigation is cancelled and counted, and timer1 starts retrying urlActual every six
        /// seconds; when online, the count is reset and timer1 is stopped.
        /// </summary>
        private void SATBrowser_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            urlActual = e.Url;
            if (SATBrowser.Url != null)
            {
                if (!CLS_Internet.isConnectedtoInternet())
                {
                    contIntentoConexion++;
                    e.Cancel = true;
                    timer1.Enabled = true;
                    msjDeTrabajo = ProgramMessageBarStaticItem.Caption;
                }
                else
                {                    
                    contIntentoConexion = 0;
                    e.Cancel = false;
                    timer1.Stop();
                    timer1.Enabled = false;                    
                }
            }
        }

        /// <summary>
        /// Retries the cancelled navigation on each tick while the connection is down. As soon as a
        /// check succeeds, the saved status text is restored and urlActual is loaded again. Once
        /// the count passes 10, the run is stopped much as in TerminarPorFaltaDeInternet but with
        /// message boxes only and no exception, and seDebioDetener keeps later ticks idle.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            if (!seDebioDetener)
            {
                // The first cancel sets the count to 1 and each failed tick adds one, so after ten
                // failed ticks the next tick stops the run.
                if (contIntentoConexion <= 10)
                {
                    SetProgramMessage("Falló la Conexión a Internet. Intentando Recuperar Conexión: " + contIntentoConexion.ToString() + " de 10");
                    if (CLS_Internet.isConnectedtoInternet())
                    {
                        SetProgramMessage(msjDeTrabajo);
                        SATBrowser.Navigate(urlActual);
                        contIntentoConexion = 0;
                        timer1.Stop();
                        timer1.Enabled = false;
                    }
                    else
                    {
                        contIntentoConexion++;
                    }
                }
                else
                {
                    seDebioDetener = true;
                    SetProgramMessage("La conexión a Internet no pudo recuperarse, el proceso se detuvo.");
                    contIntentoConexion = 0;
                    timer1.Stop();
                    timer1.Enabled = false;
                    seImportoEmitido = false;
                    seImportoRecibido = false;
                    loadRegistros();
                    if (TablaResultados.Columns.Contains("Importado") && TablaResultados.Columns.Contains("Resultado"))
                    {
                        MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. A continuación se mostrará el resumen de la operación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        ShowResults();
                    }
                    else
                    {
                        MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. No se realizaron operaciones", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }
                    MessageBox.Show("Sesión Terminada Por Falla de conexión a Internet.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
        }

        private void YearspinEdit_EditValueChanged(object sender, EventArgs e)
        {

        }

        private void MonthcomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Handles each XML created in the download folder: advances rowIndex and the progress
        /// against the current search's row count, then reports the UUID, taken from the file name
        /// before the first dot, as downloaded in TablaResultados. It runs on the watcher's thread,
        /// which the cross-thread setting in the Load handler allows.
        /// </summary>
        private void onCreated(object sender, FileSystemEventArgs e)
        {
            rowIndex++;
            satDownloadXtraUserControl1.SetGeneralMessage(String.Format("{0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));
            satDownloadXtraUserControl1.SetDescargaMessage(String.Format(" {0} de {1} Comprobantes.", rowIndex, Comprobantes.Rows.Count));
            satDownloadXtraUserControl1.DescargaStep();            
            satDownloadXtraUserControl1.IncrementaContador();
            Application.DoEvents();
            CLS_SATBot.ReportRowAsDownloaded(e.Name.Substring(0, e.Name.IndexOf('.')), TablaResultados);
        }

        private void SendedradioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Cargando los comprobantes descargados en el mes...");
                    loadRegistros();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    bEnableEvents = true;
                    Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Wired to both type boxes: any change reloads the records and creates the missing days
        /// for the new selection.
        /// </summary>
        private void SendedCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            loadRegistros();
        }

        /// <summary>
        /// Wired to both date edits. If the start moves past the end, the other edit is set to the
        /// edited one's date; that assignment raises this handler again with equal dates, so the
        /// records are reloaded twice. Example: with the end on the 29th and the start changed to
        /// the 5th of the next month, the end moves to that 5th.
        /// </summary>
        private void InicioDateEdit_EditValueChanged(object sender, EventArgs e)
        {
            DateEdit edit = (DateEdit)sender;

            if (InicioDateEdit.EditValue != null && FinDateEdit.EditValue != null)
            {
                if ((DateTime)InicioDateEdit.EditValue > (DateTime)FinDateEdit.EditValue)
                {
                    if (edit.Name == "InicioDateEdit")
                    {
                        FinDateEdit.DateTime = InicioDateEdit.DateTime;
                    }
                    if (edit.Name == "FinDateEdit")
                    {
                        InicioDateEdit.DateTime = FinDateEdit.DateTime;
                    }
                }

                loadRegistros();
            }
        }

        /// <summary>
        /// Fires after ten minutes without a restart and only raises falloBusqueda; the search
        /// loops poll it and handle the timeout.
        /// </summary>
        private void timer2_Tick(object sender, EventArgs e)
        {
            falloBusqueda = true;
        }

        /// <summary>
        /// Every five minutes during an import, reloads the consult page with SoloRefrescar set, so
        /// DocumentCompleted skips that load and the day's state stays as it is.
        /// </summary>
        private void RefrescarTimer_Tick(object sender, EventArgs e)
        {
            SoloRefrescar = true;
            IrMenuPortal();
        }
        #endregion Events
    }
}
