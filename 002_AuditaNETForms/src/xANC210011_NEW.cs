/*
 * Drives the portal's web page through a WebBrowser to list the issued or received invoices of
 * each selected day, download their XML files, import them into the local database and mark the
 * day as downloaded. Control runs as a state machine in SATBrowser_DocumentCompleted. The Save
 * button prepares the list of days and opens the query page, and each completed load performs the
 * step held in PASO (BUSCAR searches, DESCARGAR downloads and imports, TERMINAR closes the pass)
 * and then reloads the page to trigger the next step. Issued and received invoices are handled in
 * two passes, and the second starts by clicking the button again when the first ends. Results of
 * every day accumulate in the TablaResultados field for a final summary. Three timers handle
 * connectivity retries, a search watchdog and page refreshes during imports, and a session ends by
 * throwing an exception that the completed-load handler reports.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.EVRERA;
using static LORVAVEX.EVRERA.GLOBAL;

namespace AuditaNET.Forms
{
    public partial class xANC210011_NEW : eBookGeneralRibbonForm
    {
        /// <summary>
        /// While true, loads of the query pages skip the PASO state machine and IrMenuPortal leaves
        /// the wait-form caption alone; set by RefrescarTimer_Tick and cleared when an import
        /// finishes.
        /// </summary>
        private bool SoloRefrescar = false;
        /// <summary>
        /// Step run on the next completed load of a query page: BUSCAR, DESCARGAR or TERMINAR.
        /// </summary>
        private string PASO = "BUSCAR";
        /// <summary>
        /// Overwritten with the browser's address after each handled page load.
        /// </summary>
        String currentURL = "https://portalcfdi.facturaelectronica.sat.gob.mx/";
        /// <summary>
        /// Browser whose page loads drive the whole process; the instance created in the Load
        /// handler is the one carrying the DocumentCompleted and Navigating handlers.
        /// </summary>
        private WebBrowser SATBrowser;
        /// <summary>
        /// Check-mark selection over the grid rows; its column is hidden and all rows are selected
        /// after each reload, and the Save handler reads the chosen records from it.
        /// </summary>
        private GridCheckMarksSelection TempGridCheckMarkSelection;
        private CLS_GeneralConfig_BAL generalConfigBAL;
        private CLS_GeneralConfig_Info generalConfig;
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Set after a search the watchdog did not end, cleared once the files are imported;
        /// IrMenuPortal writes its connecting caption only while this is false.
        /// </summary>
        private bool downloadFlag = false;
        /// <summary>
        /// Counts XML files seen by the folder watcher for the progress text; reset to zero before
        /// each download retry.
        /// </summary>
        private int rowIndex;
        private int currentBatch;
        /// <summary>
        /// With more than batchLengh result rows, a day's download is split into full batches plus
        /// a remainder. batches holds the number of full batches and currentBatch the next one.
        /// isBatched stays true until the last call for the day, which alone imports and marks the
        /// day.
        /// </summary>
        private int batchLengh = 100;
        private int batches = 1;
        private bool isBatched = false;
        private bool update = false;
        /// <summary>
        /// Rows returned by the last search for the current day; the batches are cut from this
        /// table.
        /// </summary>
        private DataTable Comprobantes;
        /// <summary>
        /// Session-wide results holding every distinct UUID found on any day of the pass (or both
        /// passes); import later adds Importado and Resultado columns, and the summary dialog shows
        /// it.
        /// </summary>
        private DataTable TablaResultados;
        private DateTime initialDate;
        /// <summary>
        /// Day being processed as short date text, used in wait-form captions.
        /// </summary>
        private String FechaDeDescarga = "";
        private List<CLS_gMaestraInfo> FacturasInfoXDia = new List<CLS_gMaestraInfo>();
        private CLS_gMaestraSATFieldNames campos = new CLS_gMaestraSATFieldNames();
        private DataTable dtComplementos;
        /// <summary>
        /// Start times whose query showed the no-results panel or hit the watchdog; reset to null
        /// at each Save click.
        /// </summary>
        private List<DateTime> NoDescargados;
        /// <summary>
        /// Six catalog datasets filled from the imported XML files; each import recreates them
        /// empty, and the import* dialog methods offer their header rows.
        /// </summary>
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ClientsDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SuppliersDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset ProductDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset SupplierProductDataset;
        private LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset TrabajadorProductDataset;
        private DataTable FaltantesSAT;
        private DataTable ErroresSAT;
        /// <summary>
        /// Created in loadRegistros; downloadComprobantes saves the day's updated record through
        /// this same instance.
        /// </summary>
        private CLS_RegistroComprobantesDescargados_BAL registrosBAL;
        /// <summary>
        /// Status-bar text saved before connectivity messages overwrite it, restored once the
        /// connection returns.
        /// </summary>
        private string msjDeTrabajo = "";
        /// <summary>
        /// Selected grid records of the current pass's type, processed in list order through the
        /// index currentDay; selectedDays is their count.
        /// </summary>
        List<CLS_RegistroComprobantesDescargados> registrosSeleciconados;
        int selectedDays;
        int currentDay;
        /// <summary>
        /// ingreso for the issued pass, egreso for the received pass; it picks the query page, the
        /// download folder and the folder that import empties.
        /// </summary>
        string tipoComprobante;
        /// <summary>
        /// Set in TERMINAR when a pass finishes; the Save handler uses them to run the received
        /// pass only after the issued one and to keep TablaResultados across both.
        /// </summary>
        bool seImportoEmitido = false;
        bool seImportoRecibido = false;
        /// <summary>
        /// Failed navigations counted by SATBrowser_Navigating and timer1_Tick; past 10 the process
        /// stops.
        /// </summary>
        int contIntentoConexion = 0;
        /// <summary>
        /// falloBusqueda is raised by timer2 after 10 minutes and lets the search wait loops exit;
        /// falloBusquedaBandera records that the last search ended that way, so its result is not
        /// treated as downloadable.
        /// </summary>
        bool falloBusqueda = false;
        bool falloBusquedaBandera = false;
        /// <summary>
        /// Target of the last navigation, kept so timer1 can repeat it once connectivity returns.
        /// </summary>
        Uri urlActual;
        /// <summary>
        /// Consecutive failed parallel downloads; reset after a successful one.
        /// </summary>
        int contIntentosDescarga = 0;
        /// <summary>
        /// Set when the connection-failure path ran, so the search methods rethrow a fixed
        /// session-ended message instead of their own.
        /// </summary>
        bool seTerminoPorFallaDeInternet = false;
        /// <summary>
        /// Keeps timer1_Tick from acting again after it ended a session; cleared at each Save
        /// click.
        /// </summary>
        bool seDebioDetener = false;
        /// <summary>
        /// Set by the caller before the form loads. MinValue dates and a null password leave the
        /// editors as they are. EsAutoParam replaces both dates with the last DiasAntesParam days.
        /// EsDirectoParam starts the download at load, limits the catalog dialogs to the checked
        /// ones, hides the error list and closes the form on errors instead of showing them.
        /// </summary>
        public DateTime FechaInicialParam { get; set; }
        public DateTime FechaFinalParam { get; set; }
        public Boolean EmitidosParam { get; set; }
        public Boolean RecibidosParam { get; set; }
        public String PassParam { get; set; }
        public Boolean EsAutoParam { get; set; }
        public int DiasAntesParam { get; set; }
        public Boolean EsDirectoParam { get; set; }
        /// <summary>
        /// Paths of the certificate and key files written by DowloadCerAndKey; the completed-load
        /// handler deletes both whenever a step fails or the session ends.
        /// </summary>
        String rutaCer = "";
        String rutaKey = "";
        /// <summary>
        /// With EsDirectoParam set, Save-handler errors are shown only when this is non-zero.
        /// </summary>
        int contDirecto = 0;
        public xANC210011_NEW()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Binds the complement selector to a Valor/Texto table. Valor is written unchanged into
        /// the portal's complement select when searching, and the Valor 0 row means no complement
        /// filter, since both search methods skip it.
        /// </summary>
        private void LoadComplementos()
        {
            dtComplementos = new DataTable();
            dtComplementos.Columns.Add("Valor");
            dtComplementos.Columns.Add("Texto");
            dtComplementos.Rows.Add("0", "Sin Complemento");
            dtComplementos.Rows.Add("8", "Estándar");
            dtComplementos.Rows.Add("4294967296", "Acreditamiento de IEPS");
            dtComplementos.Rows.Add("8388608", "Aerolíneas");
            dtComplementos.Rows.Add("1073741824", "Certificado de Destrucción");
            dtComplementos.Rows.Add("17179869184", "Comercio Exterior");
            dtComplementos.Rows.Add("274877906944", "Comercio Exterior 1.1");
            dtComplementos.Rows.Add("4", "Compra Venta de Divisas");
            dtComplementos.Rows.Add("16777216", "Consumo de Combustibles");
            dtComplementos.Rows.Add("64", "Donatarias");
            dtComplementos.Rows.Add("256", "Estado De Cuenta Bancario");
            dtComplementos.Rows.Add("8589934592", "Estado de cuenta de combustibles de monederos electrónicos.");
            dtComplementos.Rows.Add("68719476736", "INE 1.1");
            dtComplementos.Rows.Add("1024", "Instituciones Educativas Privadas (Pago de colegiatura)");
            dtComplementos.Rows.Add("4096", "Leyendas Fiscales");
            dtComplementos.Rows.Add("524288", "Mis Cuentas");
            dtComplementos.Rows.Add("67108864", "Notarios Públicos");
            dtComplementos.Rows.Add("536870912", "Obras de artes y antigÜedades");
            dtComplementos.Rows.Add("2048", "Otros Derechos e Impuestos");
            dtComplementos.Rows.Add("4194304", "Pago en Especie");
            dtComplementos.Rows.Add("8192", "Persona Física Integrante de Coordinado");
            dtComplementos.Rows.Add("128", "Recibo de donativo");
            dtComplementos.Rows.Add("1048576", "Recibo de Pago de Salarios");
            dtComplementos.Rows.Add("137438953472", "Recibo de Pago de Salarios 1.2");
            dtComplementos.Rows.Add("32", "Sector de Ventas al Detalle (Detallista)");
            dtComplementos.Rows.Add("268435456", "Servicios de construcción");
            dtComplementos.Rows.Add("16384", "SPEI de Tercero a Tercero");
            dtComplementos.Rows.Add("2147483648", "Sustitución y renovación vehicular");
            dtComplementos.Rows.Add("32768", "Terceros");
            dtComplementos.Rows.Add("65536", "Terceros");
            dtComplementos.Rows.Add("16", "Turista o Pasajero Extranjero");
            dtComplementos.Rows.Add("33554432", "Vales de Despensa");
            dtComplementos.Rows.Add("134217728", "Vehículo Usado");
            dtComplementos.Rows.Add("2097152", "Venta de Vehiculos");

            ComplementoComboBox.DataSource = dtComplementos;
            ComplementoComboBox.ValueMember = "Valor";
            ComplementoComboBox.DisplayMember = "Texto";
        }

        /// <summary>
        /// Fills the grid with 31 sample records of one fixed month, days 1 to 31 listed from day
        /// 31 down. Even indexes are marked downloaded, so index 0, 2, … gives Dia 1, 3, … checked.
        /// </summary>
        private void loadGrid()
        {
            var list = new List<CLS_RegistroComprobantesDescargados>();
            for (int index = 0; index < 31; index++)
            {
                list.Add(new CLS_RegistroComprobantesDescargados { Dia = index + 1, Mes = 1, Año = 2015, Descargado = (index % 2 == 0) });
            }
            var result = list.OrderByDescending(x => x.Dia);
            gridControl1.DataSource = result;
        }

        /// <summary>
        /// Copies the caller's parameters into the editors, treating DateTime.MinValue as not
        /// given. The two type check boxes are always overwritten, so an unset flag unchecks them,
        /// and each change fires SendedCheckEdit_CheckedChanged, which reloads the grid.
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
            // EsAutoParam wins over explicit dates: with DiasAntesParam 3 the range runs from
            // three days before today up to today.
            if (EsAutoParam)
            {
                InicioDateEdit.DateTime = DateTime.Today.AddDays(DiasAntesParam * -1);
                FinDateEdit.DateTime = DateTime.Today;
            }
        }

        /// <summary>
        /// Reloads the query page of the current pass; its completed load runs the next PASO step,
        /// or is ignored while SoloRefrescar is set. When tipoComprobante is neither ingreso nor
        /// egreso, only the wait form appears and nothing is navigated.
        /// </summary>
        private void IrMenuPortal()
        {
            if (!this.splashScreenManager1.IsSplashFormVisible)
            {
                this.splashScreenManager1.ShowWaitForm();
            }

            if (!this.downloadFlag && !this.SoloRefrescar)
            {
                this.splashScreenManager1.SetWaitFormCaption("Conectando con el Portal SAT");
                this.splashScreenManager1.SetWaitFormDescription(String.Format("Usuario: {0}", this.RFCtextEdit.Text));
            }
            if (tipoComprobante == "ingreso")
            {
                SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx");
                return;
            }
            else if (tipoComprobante == "egreso")
            {
                SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx");
                return;
            }


        }

        /// <summary>
        /// Loads the download records for the date range and the checked types, first creating
        /// records for days that have none, then binds them to the grid with every row selected.
        /// </summary>
        private void loadRegistros()
        {
            try
            {
                // Nothing happens unless both dates are set; with neither type checked, the grid
                // is emptied.
                if (this.InicioDateEdit.EditValue != null && this.FinDateEdit.EditValue != null)
                {
                    if (this.SendedCheckEdit.Checked || this.ReceivedCheckEdit2.Checked)
                    {
                        if (!this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.ShowWaitForm();
                        }
                        this.splashScreenManager1.SetWaitFormCaption("Espere un segundo");
                        this.splashScreenManager1.SetWaitFormDescription("Cargando los datos importados del mes...");
                        // Old check marks are dropped so the selection matches the rows about to
                        // be bound.
                        if (this.TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                        {
                            TempGridCheckMarkSelection.ClearSelection();
                        }
                        this.registrosBAL = new CLS_RegistroComprobantesDescargados_BAL();
                        String TipoComprobante1 = "";
                        String TipoComprobante2 = "";
                        if (this.SendedCheckEdit.Checked)
                        {
                            TipoComprobante1 = "ingreso";
                        }
                        if (this.ReceivedCheckEdit2.Checked)
                        {
                            TipoComprobante2 = "egreso";
                        }
                        // An unchecked type is passed as an empty string.
                        IList<CLS_RegistroComprobantesDescargados> source = this.registrosBAL.GetEntityObjectsByFechaInicioFin(this.InicioDateEdit.DateTime, this.FinDateEdit.DateTime, TipoComprobante1,TipoComprobante2);
                        Boolean CreadoAgregado = false;
                        if (InicioDateEdit.DateTime <= FinDateEdit.DateTime) {
                            TimeSpan DiasDiferencia = FinDateEdit.DateTime - InicioDateEdit.DateTime;
                            // Walks every day of the range, inclusive. A day counts as missing
                            // when no loaded record has its year-month-day key. Both sides build
                            // the key without zero padding, so they compare consistently. Example:
                            // a range of days 1 to 3 with records only for day 2 creates records
                            // for days 1 and 3.
                            for (int i = 0; i <= DiasDiferencia.Days; i++)
                            {
                                DateTime newDate = InicioDateEdit.DateTime.AddDays(i);
                                String Dia = newDate.Year + "-" + newDate.Month + "-" + newDate.Day;
                                int count = 0;
                                int total = 0;
                                if (source != null)
                                {                               
                                    total = source.Count;
                                    foreach (CLS_RegistroComprobantesDescargados reg in source)
                                    {
                                        string DiaActual = reg.Año + "-" + reg.Mes + "-" + reg.Dia;
                                        if (Dia != DiaActual)
                                            count++;
                                    }                             
                                }
                                // count equals total only when no record matched the day,
                                // including a null source where both stay 0. An ingreso and an
                                // egreso record are both created whichever types are checked, so
                                // later filters find the day for either type.
                                if (count == total)
                                {
                                    CreadoAgregado = true;
                                    CLS_RegistroComprobantesDescargados nuevo = new CLS_RegistroComprobantesDescargados();
                                    nuevo.Año = newDate.Year;
                                    nuevo.Mes = newDate.Month;
                                    nuevo.Dia = newDate.Day;
                                    nuevo.Descargado = false;
                                    nuevo.TipoComprobante = "ingreso";
                                    this.registrosBAL.save(nuevo);
                                    nuevo = new CLS_RegistroComprobantesDescargados();
                                    nuevo.Año = newDate.Year;
                                    nuevo.Mes = newDate.Month;
                                    nuevo.Dia = newDate.Day;
                                    nuevo.Descargado = false;
                                    nuevo.TipoComprobante = "egreso";
                                    this.registrosBAL.save(nuevo);
                                }
                            }
                        }
                        else
                        {
                            throw new Exception("La fecha final debe ser mayor o igua a la fecha inicial");
                        }
                        // The recursive call reloads and binds including the new records; the
                        // query below then repeats the same load.
                        if (CreadoAgregado)
                        {
                            loadRegistros();
                        }
                        // If this returns null or no rows, the grid keeps its previous data
                        // source.
                        source = this.registrosBAL.GetEntityObjectsByFechaInicioFin(this.InicioDateEdit.DateTime, this.FinDateEdit.DateTime, TipoComprobante1, TipoComprobante2);
                        if (source != null)
                        {
                            if (source.Count > 0)
                            {
                                this.gridControl1.DataSource = source;
                                if (this.TempGridCheckMarkSelection != null)
                                {
                                    this.TempGridCheckMarkSelection.SelectAll();
                                }
                            }
                        }
                    }
                    else
                    {
                        this.gridControl1.DataSource = null;
                    }
                }
            }
            catch (Exception ex)
            {
                // Rethrows only the message; the original type and stack trace are not kept.
                throw new Exception(ex.Message);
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
        /// Ends a session after connectivity could not be restored. It stops the retry and watchdog
        /// timers and resets both pass flags, so the next click starts with issued invoices again.
        /// It then reloads the grid and shows the summary only if an import already added the
        /// Importado and Resultado columns. It always ends by throwing, so callers never continue
        /// past it, and the search methods turn that into their fixed "Sesión Finalizada" error.
        /// </summary>
        private void TerminarPorFaltaDeInternet()
        {
            timer1.Stop();
            timer1.Enabled = false;
            timer2.Stop();
            timer2.Enabled = false;
            SetProgramMessage("La conexión a Internet no pudo recuperarse, el proceso se detuvo.");
            this.seImportoEmitido = false;
            this.seImportoRecibido = false;
            this.loadRegistros();
            if (this.TablaResultados.Columns.Contains("Importado") && this.TablaResultados.Columns.Contains("Resultado"))
            {
                MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. A continuación se mostrará el resumen de la operación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                this.ShowResults();
            }
            else
            {
                MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. No se realizaron operaciones", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            if (this.splashScreenManager1.IsSplashFormVisible)
            {
                this.splashScreenManager1.CloseWaitForm();
            }
            throw new Exception("Sesión Terminada Por Falla de Conexión a Internet.");
        }

        /// <summary>
        /// Runs the issued-invoice search for the day at registrosSeleciconados[currentDay] and
        /// returns that day's rows, merging new UUIDs into the session table. When the page shows
        /// the record-limit panel, the time window is halved. Otherwise the window start moves past
        /// the latest emission time already read. The search repeats until the day is covered or a
        /// query shows no results.
        /// </summary>
        private DataTable getComprobantesEmitidos()
        {
            /*Buscar Emitidos*/
            string id_fecha = "ctl00_MainContent_RdoFechas";
            string id_rfc = "ctl00_MainContent_TxtRfcReceptor";
            string id_fecha_inicio = "ctl00_MainContent_CldFechaInicial2_Calendario_text";
            string id_fecha_fin = "ctl00_MainContent_CldFechaFinal2_Calendario_text";
            string id_buscar = "ctl00_MainContent_BtnBusqueda";
            string id_spinner = "ctl00_MainContent_UpdateProgress1";
            string id_hora_inicio = "ctl00_MainContent_CldFechaInicial2_DdlHora";
            string id_minuto_inicio = "ctl00_MainContent_CldFechaInicial2_DdlMinuto";
            string id_segundo_inicio = "ctl00_MainContent_CldFechaInicial2_DdlSegundo";
            string id_hora_fin = "ctl00_MainContent_CldFechaFinal2_DdlHora";
            string id_minuto_fin = "ctl00_MainContent_CldFechaFinal2_DdlMinuto";
            string id_segundo_fin = "ctl00_MainContent_CldFechaFinal2_DdlSegundo";
            string id_panel_sin_resultados = "ctl00_MainContent_PnlNoResultados";
            string id_select_complementos = "ddlComplementos";
            DateTime newInitialDate;
            try
            {
                // This local hides the field of the same name: unqualified TablaResultados below
                // is the day's table filled from the page, and this.TablaResultados is the session
                // table.
                var TablaResultados = CLS_SATBot.FormatTable();
                // Watchdog: after 10 minutes timer2 sets falloBusqueda, the only way out of the
                // wait loops other than the page reaching the awaited state.
                timer2.Enabled = true;
                timer2.Start();
                try
                {
                    seTerminoPorFallaDeInternet = false;
                    // Selects search by dates; if this throws, the failure is handled as a lost
                    // connection, which always throws in turn.
                    SATBrowser.Document.GetElementById(id_fecha).InvokeMember("Click");
                }
                catch
                {
                    seTerminoPorFallaDeInternet = true;
                    TerminarPorFaltaDeInternet();
                }
                // Busy-waits, pumping messages so the page keeps loading, until the RFC field
                // exists and is not disabled.
                do
                {
                    Application.DoEvents();
                    var mm = SATBrowser.Document.GetElementById(id_rfc);
                    if (mm != null && !mm.GetAttribute("disabled").Equals("disabled"))
                    {
                        break;
                    }
                    if (falloBusqueda)
                    {
                        break;
                    }
                }
                while (true);
                timer2.Stop();
                timer2.Enabled = false;
                // On watchdog the page is reloaded and an empty table returned;
                // falloBusquedaBandera tells DocumentCompleted the search did not complete.
                if (falloBusqueda)
                {
                    falloBusqueda = false;
                    falloBusquedaBandera = true;
                    SATBrowser.Navigate(SATBrowser.Url);
                    return TablaResultados;
                }
                // The day's window starts at midnight, its first query end is the next midnight,
                // and newFinalDate is 23:59:59, past which the day counts as covered.
                initialDate = new DateTime(registrosSeleciconados[currentDay].Año, registrosSeleciconados[currentDay].Mes, registrosSeleciconados[currentDay].Dia);
                newInitialDate = initialDate.AddDays(1);
                DateTime newFinalDate;
                newFinalDate = initialDate.AddDays(1).AddSeconds(-1);
                Boolean termino = false;
                CLS_SATBot satBot = new CLS_SATBot();
                string tempUUID = "";
                Boolean encontroRegistros = false;

                do
                {
                    // Restarting the timer gives each query of the day its own 10-minute
                    // allowance.
                    timer2.Stop();
                    timer2.Enabled = false;
                    timer2.Enabled = true;
                    timer2.Start();
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    this.FechaDeDescarga = this.initialDate.ToShortDateString();
                    this.splashScreenManager1.SetWaitFormDescription(String.Format("Fecha actual: {0}", this.FechaDeDescarga));
                    // The dates go in as text and the times as select values, with minutes and
                    // seconds as two digits. The end uses newInitialDate, so the first query spans
                    // the whole day.
                    SATBrowser.Document.GetElementById(id_fecha_inicio).InnerText = this.initialDate.ToString("dd/MM/yyyy");
                    SATBrowser.Document.GetElementById(id_hora_inicio).SetAttribute("value", this.initialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(id_minuto_inicio).SetAttribute("value", this.initialDate.Minute.ToString("D2"));
                    SATBrowser.Document.GetElementById(id_segundo_inicio).SetAttribute("value", this.initialDate.Second.ToString("D2"));
                    SATBrowser.Document.GetElementById(id_fecha_fin).InnerText = newInitialDate.ToString("dd/MM/yyyy");
                    SATBrowser.Document.GetElementById(id_hora_fin).SetAttribute("value", newInitialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(id_minuto_fin).SetAttribute("value", newInitialDate.Minute.ToString("D2"));
                    SATBrowser.Document.GetElementById(id_segundo_fin).SetAttribute("value", newInitialDate.Second.ToString("D2"));
                    // Applied only for a chosen complement other than the Valor 0 row; otherwise
                    // the page's current selection is left as it is.
                    if (this.ComplementoComboBox.Text != "" && this.ComplementoComboBox.SelectedValue != null && this.ComplementoComboBox.SelectedValue != "0")
                    {
                        SATBrowser.Document.GetElementById(id_select_complementos).SetAttribute("value", this.ComplementoComboBox.SelectedValue.ToString());
                    }
                    SATBrowser.Document.GetElementById(id_buscar).InvokeMember("Click");
                    Int32 index = 0;
                    // Waits for the query to settle. The loop exits when the no-results panel is
                    // shown inline, which sets encontroRegistros despite its name. It also exits
                    // once the spinner is hidden and more than 100000 polls have run, or on the
                    // watchdog, which also clears the day's rows and reloads the page.
                    do
                    {
                        Application.DoEvents();
                        var ventana = SATBrowser.Document.GetElementById(id_spinner);
                        var panelSinResultados = SATBrowser.Document.GetElementById(id_panel_sin_resultados);
                       
                        if ((ventana != null) && (panelSinResultados != null))
                        {
                            /*Si el spinner NO se está mostrando*/
                            if (string.Equals(ventana.Style, "display: none;"))
                            {
                                /*Si el spinner NO se está mostrando y además ha pasado el tiempo de espera, entonces omite todo */
                                if (index > 100000)
                                {
                                    break;
                                }
                            }
                            if (string.Equals(panelSinResultados.Style, "text-align: center; display: inline;"))
                            {
                                encontroRegistros = true;
                                break;
                            }
                            ++index;
                        }
                        if (falloBusqueda)
                        {
                            timer2.Stop();
                            timer2.Enabled = false;
                            falloBusqueda = false;
                            falloBusquedaBandera = true;
                            TablaResultados.Rows.Clear();
                            encontroRegistros = true;
                            SATBrowser.Navigate(SATBrowser.Url);
                            break;
                        }
                    }
                    while (true);
                    //*Si se encontró el div del límite de registros de la página, entonces recortar la fecha final calculando la media entre la fecha inicial y la final*/
                    if (SATBrowser.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros") != null)
                    {
                        // Whenever the limit panel element exists, the window end moves to the
                        // midpoint and the query repeats. Example: a window from 00:00:00 to the
                        // next midnight shrinks to 12:00:00, then 06:00:00, until the panel is
                        // gone.
                        TimeSpan dateDiff = newInitialDate - this.initialDate;
                        newInitialDate = this.initialDate.AddSeconds(dateDiff.TotalSeconds/2);
                    }
                    else
                    {
                        //*Termina el While anterior cuando se termine la lista o se encuentre la cantidad máxima de registros*/
                        newInitialDate = newFinalDate;
                        // The window fitted: the next query runs to the day's end, and the page's
                        // rows are appended to the day table.
                        satBot.getResultsDataTable(SATBrowser, TablaResultados);
                        // With the no-results panel shown, or after the watchdog, the start time
                        // is noted in NoDescargados and this query is the day's last.
                        if (encontroRegistros)
                        {
                            if (this.NoDescargados == null)
                            {
                                this.NoDescargados = new List<DateTime>();
                            }
                            this.NoDescargados.Add(initialDate);
                            termino = true;
                        }
                        if (TablaResultados.Rows.Count > 0)
                        {
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                this.splashScreenManager1.SetWaitFormDescription(String.Format("{0} Comprobantes encontrados...",TablaResultados.Rows.Count));
                            }
                            /*Se agregan filtro para que si hay dos en la misma fecha no se repitan los anteriores registros*/
                            foreach (DataRow row in TablaResultados.Rows)
                            {

                                // Copies into the session table only UUIDs it does not hold yet,
                                // so rows read again by overlapping windows appear there once.
                                var rows = this.TablaResultados.Select(string.Format("UUID = '{0}'", row["UUID"]), "", DataViewRowState.CurrentRows);
                                if (rows == null || rows.Length == 0)
                                {
                                    this.TablaResultados.ImportRow(row);
                                }
                            }
                            SetProgramMessage(String.Format("{0} Comprobantes encontrados...", TablaResultados.Rows.Count));
                            // If the last row's UUID changed, the next window starts one second
                            // after the latest emission time in the day table. Example: a window
                            // 00:00:00–12:00:00 whose latest emission is 11:58:31 gives a next
                            // window of 11:58:32–23:59:59. An unchanged last UUID means no
                            // progress and ends the loop.
                            if (!tempUUID.ToUpper().Equals(TablaResultados.Rows[TablaResultados.Rows.Count - 1]["UUID"].ToString().ToUpper()))
                            {
                                this.initialDate = Convert.ToDateTime(TablaResultados.Rows[TablaResultados.Rows.Count - 1]["Fecha de Emisión"]);
                                tempUUID = TablaResultados.Rows[TablaResultados.Rows.Count - 1]["UUID"].ToString().ToUpper();
                                DateTime newDate = TablaResultados.AsEnumerable().Select(col => Convert.ToDateTime(col.Field<object>("Fecha de Emisión"))).OrderByDescending(p => p.Ticks).FirstOrDefault();
                                this.initialDate = newDate.AddSeconds(1);
                            }
                            else
                            {
                                termino = true;
                                break;
                            }
                        }
                    }
                    if (termino)
                    {
                        break;
                    }
                    // Stops once the start is within one second of 23:59:59.
                    TimeSpan dateDiffFin = newFinalDate - initialDate;
                    if (dateDiffFin.TotalSeconds <= 1)
                    {
                        break;
                    }
                }
                while (true);
                timer2.Stop();
                timer2.Enabled = false;
                return TablaResultados;
            }
            catch (Exception ex)
            {
                // Prefixes the method name to any error, except after the connection-failure path,
                // whose message is replaced by a fixed one.
                string ms = String.Format("GetComprobantesEmitidos: {0}", ex.Message);
                if (seTerminoPorFallaDeInternet)
                {
                    throw new Exception("Sesión Finalizada");
                }
                throw new Exception(ms);
            }
        }

        /// <summary>
        /// Runs the same search-and-narrow loop as getComprobantesEmitidos for received invoices,
        /// with the same shadowed TablaResultados, watchdog and stop rules. The received query
        /// takes a single date, set through year, month and day selects, plus start and end times
        /// within it, so every window stays inside the day.
        /// </summary>
        private DataTable getComprobantesRecibidos()
        {
            /*Buscar Recibidos*/
            string id_fecha = "ctl00_MainContent_RdoFechas";
            string id_rfc = "ctl00_MainContent_TxtRfcReceptor";
            string id_anio = "DdlAnio";
            string id_mes = "ctl00_MainContent_CldFecha_DdlMes";
            string id_dia = "ctl00_MainContent_CldFecha_DdlDia";
            string id_hora_inicio = "ctl00_MainContent_CldFecha_DdlHora";
            string id_minuto_inicio = "ctl00_MainContent_CldFecha_DdlMinuto";
            string id_segundo_inicio = "ctl00_MainContent_CldFecha_DdlSegundo";
            string id_hora_fin = "ctl00_MainContent_CldFecha_DdlHoraFin";
            string id_minuto_fin = "ctl00_MainContent_CldFecha_DdlMinutoFin";
            string id_segundo_fin = "ctl00_MainContent_CldFecha_DdlSegundofin";
            string id_buscar = "ctl00_MainContent_BtnBusqueda";
            string id_spinner = "ctl00_MainContent_UpdateProgress1";
            string id_panel_sin_resultados = "ctl00_MainContent_PnlNoResultados";
            string id_select_complementos = "ddlComplementos";
            DateTime newInitialDate;
            DateTime newFinalDate;
            try
            {
                var TablaResultados = CLS_SATBot.FormatTable();
                timer2.Enabled = true;
                timer2.Start();
                try
                {
                    seTerminoPorFallaDeInternet = false;
                    SATBrowser.Document.GetElementById(id_fecha).InvokeMember("Click");
                }
                catch
                {
                    seTerminoPorFallaDeInternet = true;
                    TerminarPorFaltaDeInternet();
                }
                do
                {
                    Application.DoEvents();
                    var mm = SATBrowser.Document.GetElementById(id_rfc);
                    if (mm != null && !mm.GetAttribute("disabled").Equals("disabled"))
                    {
                        break;
                    }
                    if (falloBusqueda)
                    {
                        break;
                    }
                }
                while (true);
                timer2.Stop();
                timer2.Enabled = false;
                if (falloBusqueda)
                {
                    falloBusqueda = false;
                    falloBusquedaBandera = true;
                    SATBrowser.Navigate(SATBrowser.Url);
                    return TablaResultados;
                }
                // Start and first end both fall on this date: midnight to 23:59:59, because the
                // page has one date for both ends.
                initialDate = new DateTime(registrosSeleciconados[this.currentDay].Año, registrosSeleciconados[this.currentDay].Mes, registrosSeleciconados[this.currentDay].Dia, 0, 0, 0);
                newInitialDate = initialDate.AddDays(1).AddSeconds(-1);
                newFinalDate = initialDate.AddDays(1).AddSeconds(-1);
                Boolean termino = false;
                CLS_SATBot satBot = new CLS_SATBot();
                string tempUUID = "";
                Boolean encontroRegistros = false;
                do
                {
                    timer2.Stop();
                    timer2.Enabled = false;
                    timer2.Enabled = true;
                    timer2.Start();
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    this.splashScreenManager1.SetWaitFormDescription(String.Format("Fecha actual: {0}", initialDate.ToShortDateString()));
                    // The day select gets two digits, the month select none; the start and end
                    // times come from initialDate and newInitialDate.
                    SATBrowser.Document.GetElementById(id_anio).SetAttribute("value", this.initialDate.Year.ToString());
                    SATBrowser.Document.GetElementById(id_mes).SetAttribute("value", this.initialDate.Month.ToString());
                    SATBrowser.Document.GetElementById(id_dia).SetAttribute("value", this.initialDate.Day.ToString("D2"));
                    SATBrowser.Document.GetElementById(id_hora_inicio).SetAttribute("value", this.initialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(id_minuto_inicio).SetAttribute("value", this.initialDate.Minute.ToString("D2"));
                    SATBrowser.Document.GetElementById(id_segundo_inicio).SetAttribute("value", this.initialDate.Second.ToString("D2"));
                    SATBrowser.Document.GetElementById(id_hora_fin).SetAttribute("value", newInitialDate.Hour.ToString());
                    SATBrowser.Document.GetElementById(id_minuto_fin).SetAttribute("value", newInitialDate.Minute.ToString("D2"));
                    SATBrowser.Document.GetElementById(id_segundo_fin).SetAttribute("value", newInitialDate.Second.ToString("D2"));
                    if (this.ComplementoComboBox.Text != "" && this.ComplementoComboBox.SelectedValue != null && this.ComplementoComboBox.SelectedValue.ToString() != "0")
                    {
                        SATBrowser.Document.GetElementById(id_select_complementos).SetAttribute("value", this.ComplementoComboBox.SelectedValue.ToString());
                    }
                    SATBrowser.Document.GetElementById(id_buscar).InvokeMember("Click");
                    Int32 index = 0;

                    do
                    {
                        Application.DoEvents();
                        var ventana = SATBrowser.Document.GetElementById(id_spinner);
                        var panelSinResultados = SATBrowser.Document.GetElementById(id_panel_sin_resultados);

                        if ((ventana != null) && (panelSinResultados != null))
                        {
                            /*Si el spinner NO se está mostrando*/
                            if (string.Equals(ventana.Style, "display: none;"))
                            {
                                /*Si el spinner NO se está mostrando y además ha pasado el tiempo de espera, entonces omite todo */
                                if (index > 100000)
                                {
                                    break;
                                }
                            }
                            if (string.Equals(panelSinResultados.Style, "text-align: center; display: inline;"))
                            {
                                encontroRegistros = true;
                                break;
                            }
                            ++index;
                        }
                        if (falloBusqueda)
                        {
                            timer2.Stop();
                            timer2.Enabled = false;
                            falloBusqueda = false;
                            falloBusquedaBandera = true;
                            TablaResultados.Rows.Clear();
                            encontroRegistros = true;
                            SATBrowser.Navigate(SATBrowser.Url);
                            break;
                        }
                    }
                    while (true);
                    //*Si se encontró el div del límite de registros de la página, entonces recortar la fecha final calculando la media entre la fecha inicial y la final*/
                    if (SATBrowser.Document.GetElementById("ctl00_MainContent_PnlLimiteRegistros") != null)
                    {
                        TimeSpan dateDiff = newInitialDate - this.initialDate;
                        // Halving truncates to whole seconds. Example: 00:00:00 to 23:59:59 is
                        // 86399 s, half is 43199.5, truncated to 43199, giving an end of 11:59:59.
                        newInitialDate = this.initialDate.AddSeconds(Math.Truncate(dateDiff.TotalSeconds / 2));
                    }
                    else
                    {
                        //*Termina el While anterior cuando se termine la lista o se encuentre la cantidad máxima de registros*/
                        newInitialDate = newFinalDate;
                        // Appends the page's rows to the day table once the window fits.
                        satBot.getResultsDataTable(SATBrowser, TablaResultados);
                        if (encontroRegistros)
                        {
                            if (this.NoDescargados == null)
                            {
                                this.NoDescargados = new List<DateTime>();
                            }
                            this.NoDescargados.Add(initialDate);
                            termino = true;
                        }
                        if (TablaResultados.Rows.Count > 0)
                        {
                            if (splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                this.splashScreenManager1.SetWaitFormDescription(String.Format("{0} Comprobantes encontrados...", TablaResultados.Rows.Count));
                            }
                            /*Se agregan filtro para que si hay dos en la misma fecha no se repitan los anteriores registros*/
                            foreach (DataRow row in TablaResultados.Rows)
                            {

                                var rows = this.TablaResultados.Select(string.Format("UUID = '{0}'", row["UUID"]), "", DataViewRowState.CurrentRows);
                                if (rows == null || rows.Length == 0)
                                {
                                    this.TablaResultados.ImportRow(row);
                                }
                            }
                            SetProgramMessage(String.Format("{0} Comprobantes encontrados...", TablaResultados.Rows.Count));
                            // An unchanged last UUID leaves the loop without setting termino,
                            // which here has the same effect as in the issued search.
                            if (!tempUUID.ToUpper().Equals(TablaResultados.Rows[TablaResultados.Rows.Count - 1]["UUID"].ToString().ToUpper()))
                            {
                                this.initialDate = Convert.ToDateTime(TablaResultados.Rows[TablaResultados.Rows.Count - 1]["Fecha de Emisión"]);
                                tempUUID = TablaResultados.Rows[TablaResultados.Rows.Count - 1]["UUID"].ToString().ToUpper();
                                DateTime newDate = TablaResultados.AsEnumerable().Select(col => Convert.ToDateTime(col.Field<object>("Fecha de Emisión"))).OrderByDescending(p => p.Ticks).FirstOrDefault();
                                this.initialDate = newDate.AddSeconds(1);
                            }
                            else
                            {
                                break;
                            }
                        }
                    }
                    if (termino)
                    {
                        break;
                    }
                    TimeSpan dateDiffFin = newFinalDate - initialDate;
                    if (dateDiffFin.TotalSeconds <= 1)
                    {
                        break;
                    }
                }
                while (true);
                timer2.Stop();
                timer2.Enabled = false;
                return TablaResultados;
            }
            catch (Exception ex)
            {
                string ms = String.Format("GetComprobantesRecibidos: {0}", ex.Message);
                if (seTerminoPorFallaDeInternet)
                {
                    throw new Exception("Sesión Finalizada");
                }
                throw new Exception(ms);
            }
        }

        /// <summary>
        /// Downloads the XML files for the rows of dt into the folder of the current pass and saves
        /// rows without an XML link from the list data. On the day's last call (isBatched false) it
        /// also imports the folder, offers the catalog dialogs and marks the day downloaded,
        /// advancing currentDay. That advance is what makes DocumentCompleted pick BUSCAR for the
        /// next day or TERMINAR.
        /// </summary>
        private void downloadComprobantes(DataTable dt)
        {
            try
            {
                // The browser's cookie for the current page is handed to the parallel download.
                string cookie = XMLSATHandler.getCookie(SATBrowser.Document.Url.ToString());
                string downloadFolder = "";
                if (tipoComprobante == "ingreso")
                { downloadFolder = generalConfig.FolderFacturasEmitidas; }
                else
                { downloadFolder = generalConfig.FolderFacturasRecibidas; }
                // With no folder configured nothing is done: the day is neither imported nor
                // marked, and currentDay does not move.
                if (!string.IsNullOrEmpty(downloadFolder))
                {
                    if (!Directory.Exists(downloadFolder))
                    {
                        Directory.CreateDirectory(downloadFolder);
                    }
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    this.splashScreenManager1.SetWaitFormCaption(string.Format("Descargando {0}...", this.FechaDeDescarga));
                    // Watches for new XML files during the download to drive the progress counter
                    // and mark rows as downloaded.
                    FileSystemWatcher fileSystem = new FileSystemWatcher
                    {
                        Path = downloadFolder,
                        Filter = "*.xml"
                    };
                    fileSystem.Created += new FileSystemEventHandler(this.onCreated);
                    fileSystem.EnableRaisingEvents = true;
                    msjDeTrabajo = ProgramMessageBarStaticItem.Caption;

                    DescargaParalela(dt, downloadFolder, cookie);


                    // Rows whose XML column is null have no file to fetch, so they are saved from
                    // the list columns instead.
                    DataRow[] faltantes = dt.Select("[XML] is null");

                    if (faltantes != null && faltantes.Length != 0)
                    {
                        this.importFaltantes(faltantes);
                    }
                    fileSystem.EnableRaisingEvents = false;
                    fileSystem.Created -= new FileSystemEventHandler(this.onCreated);

                    int totalComprobantes = 0;
                    // Full batches stop here and leave their files in the folder; the final
                    // remainder or empty call imports everything collected for the day.
                    if (!isBatched)
                    {
                        // RefrescarTimer reloads the query page every five minutes while the
                        // import and the dialogs below run. The SoloRefrescar flag its tick sets
                        // keeps those loads out of the state machine until it is cleared at the
                        // end.
                        this.RefrescarTimer.Enabled = true;
                        this.RefrescarTimer.Start();
                        if (this.splashScreenManager1.IsSplashFormVisible)
                        {
                            this.splashScreenManager1.CloseWaitForm();
                        }
                        this.downloadFlag = false;
                        this.import(downloadFolder, out totalComprobantes);
                        // A normal run offers every catalog dialog that has rows; a direct run
                        // offers only the checked ones and skips the error list.
                        if (!this.EsDirectoParam || this.ClientsCheckEdit.Checked)
                        {
                            this.importClients();
                        }
                        if (!this.EsDirectoParam || this.SupplierCheckEdit.Checked)
                        {
                            this.importSuppliers();
                        }
                        if (!this.EsDirectoParam || this.WorkerCheckEdit.Checked)
                        {
                            this.importWorkers();
                        }
                        if (!this.EsDirectoParam || this.ProducCheckEdit.Checked)
                        {
                            this.importProducts();
                        }
                        if (!this.EsDirectoParam || this.SupplierProcutCheckEdit.Checked)
                        {
                            this.importSupplierProducts();
                        }
                        if (!this.EsDirectoParam || this.WorkerProductCheckEdit.Checked)
                        {
                            this.importWorkerProducts();
                        }
                        if (!this.EsDirectoParam)
                        {
                            this.showErrors();
                        }

                        // The guard keeps currentDay inside the selected list. The record stores
                        // the emission time of dt's last row, which is not set when dt is empty.
                        // It also stores the number of files imported, not the number of rows
                        // listed.
                        if (this.currentDay < this.selectedDays)
                        {
                            this.registrosSeleciconados[this.currentDay].Descargado = true;
                            if (dt.Rows.Count > 0)
                            {
                                this.registrosSeleciconados[this.currentDay].FechaUltimoComprobante = Convert.ToDateTime(dt.Rows[dt.Rows.Count - 1]["Fecha de Emisión"]);
                            }
                            this.registrosSeleciconados[this.currentDay].TotalComprobantes = totalComprobantes;
                            this.registrosBAL.save(this.registrosSeleciconados[this.currentDay]);
                            this.gridView1.RefreshData();
                            Application.DoEvents();
                            // Moves the grid focus along with the day counter.
                            this.gridView1.MoveNext();
                            currentDay++;
                            this.downloadFlag = false;
                        }
                        this.RefrescarTimer.Stop();
                        this.RefrescarTimer.Enabled = false;
                        this.SoloRefrescar = false;
                    }
                }
            }
            catch (TimeoutException)
            {
            }
            catch (Exception errorMessage)
            {
                // Other errors are rethrown with their message only; a TimeoutException, caught
                // just above, ends the method silently and leaves the day unmarked.
                throw new Exception(errorMessage.Message);
            }
        }

        /// <summary>
        /// Runs XMLSATHandler.ParallelDownload for the rows and, on any failure, retries by calling
        /// itself after a 6-second pause. Before each retry every file in the folder of each
        /// checked type is deleted. Failures 1 to 10 show "n de 10" and retry; on the 11th
        /// consecutive failure TerminarPorFaltaDeInternet throws, and the exception unwinds through
        /// every pending call. A success resets the counter.
        /// </summary>
        private void DescargaParalela(DataTable dt, String folder, String cookie)
        {
            try
            {
                if (!CLS_Internet.isConnectedtoInternet())
                    throw new Exception("Error en la conexión a Internet");
                SetProgramMessage(msjDeTrabajo);
                XMLSATHandler x = new XMLSATHandler();
                x.ParallelDownload(dt, folder, cookie);
                contIntentosDescarga = 0;
                return;
            }
            catch (Exception)
            {
                rowIndex = 0;
                contIntentosDescarga++;
                if (contIntentosDescarga == 1)
                {
                    msjDeTrabajo = ProgramMessageBarStaticItem.Caption;
                }
                if (contIntentosDescarga <= 10)
                {
                    SetProgramMessage("Falló la Conexión a Internet. Intentando Recuperar Conexión: " + contIntentosDescarga.ToString() + " de 10");
                    // Thread.Sleep blocks the UI thread for the whole pause.
                    Thread.Sleep(6000);
                    if (SendedCheckEdit.Checked)
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), File.Delete);
                    }
                    if (ReceivedCheckEdit2.Checked)
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), File.Delete);
                    }
                    DescargaParalela(dt, folder, cookie);
                }
                if (contIntentosDescarga > 10)
                {
                    seTerminoPorFallaDeInternet = true;
                    TerminarPorFaltaDeInternet();
                    return;
                }
            }
        }

        /// <summary>
        /// Imports every XML file in folder into the database, matching each file to its
        /// session-table row by the UUID in the file name. totalComprobantes returns how many
        /// matched rows were imported. Matched rows get Importado and Resultado, every file gets a
        /// log (bitacora) entry, and catalog data from each file is collected into the six
        /// datasets. The current pass's folder is emptied in finally whatever happened, and an
        /// empty folder path throws.
        /// </summary>
        private void import(string folder, out int totalComprobantes)
        {
            // Stops the retry and watchdog timers so neither can fire during the import.
            timer1.Stop();
            timer1.Enabled = false;
            timer2.Stop();
            timer2.Enabled = false;
            totalComprobantes = 0;
            if (!string.IsNullOrEmpty(folder))
            {
                try
                {
                    CLS_MAESTRA maestra = new CLS_MAESTRA();
                    maestra.GetHeaderTableName("gComprobanteSATENC");
                    if (!this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.ShowWaitForm();
                    }
                    this.splashScreenManager1.SetWaitFormCaption(String.Format("Importando {0}...", this.FechaDeDescarga));
                    this.splashScreenManager1.SetWaitFormDescription("");
                    Int32 archivoActual = 1;
                    var bitacora_bal = new CLS_Bitacora_BAL();
                    var bitacora_info = new CLS_BitacoraInfo();
                    DirectoryInfo directoryInfo = new DirectoryInfo(folder);
                    CLS_gMaestraSAT_BAL maestraSatBAL = new CLS_gMaestraSAT_BAL();
                    CLS_gComproanteSAT_BAL comprobanteSatBAL = new CLS_gComproanteSAT_BAL();
                    // The filter "1 > 2" matches no rows, so each dataset starts with its table
                    // structure only and collects just what these files bring.
                    this.ClientsDataset = new CLS_BookDataset("eClient", "1 > 2", null, maestraSatBAL.ConnectionString);
                    this.SuppliersDataset = new CLS_BookDataset("eClient", "1 > 2", null, maestraSatBAL.ConnectionString);
                    this.TrabajadorDataset = new CLS_BookDataset("eTrabajador", "1 > 2", null, maestraSatBAL.ConnectionString);
                    this.ProductDataset = new CLS_BookDataset("eProduct", "1 > 2", null, maestraSatBAL.ConnectionString);
                    this.SupplierProductDataset = new CLS_BookDataset("eProductSupplier", "1 > 2", null, maestraSatBAL.ConnectionString);
                    this.TrabajadorProductDataset = new CLS_BookDataset("eProductTrabajador", "1 > 2", null, maestraSatBAL.ConnectionString);            
                    FileInfo[] files = directoryInfo.GetFiles("*.xml");
                    if (!this.TablaResultados.Columns.Contains("Importado"))
                    {
                        this.TablaResultados.Columns.Add("Importado", typeof(bool));
                    }
                    if (!this.TablaResultados.Columns.Contains("Resultado"))
                    {
                        this.TablaResultados.Columns.Add("Resultado", typeof(string));
                    }
                    foreach (FileInfo fi in files)
                    {
                        // The UUID is the file name up to its first dot. If no row matches,
                        // rows[0] throws and the per-file catch only records the error in the log.
                        var rows = this.TablaResultados.Select(string.Format("UUID = '{0}'", fi.Name.Substring(0, fi.Name.IndexOf('.'))), "", DataViewRowState.CurrentRows);
                        try
                        {
                            this.splashScreenManager1.SetWaitFormDescription(string.Format(" {0} de {1} comprobantes", archivoActual, files.Length));
                            Application.DoEvents();
                            CLS_gMaestraInfo maestraInfo = new CLS_gMaestraInfo();
                            maestraInfo = CLS_SATBot.GetgMaestraInfoFromData(maestraInfo, rows[0], generalConfig, CompanyInfo);
                            maestraSatBAL.ImportComprobante(ref maestraInfo, ref bitacora_info, CompanyInfo, fi, rows[0]);
                            CLS_AdditionalComponentsBAL additionalComponentsBAL = new CLS_AdditionalComponentsBAL();
                            // A failure while filling the catalog books is appended to Resultado
                            // and does not stop this file's import.
                            try
                            {
                                additionalComponentsBAL.FillAdditionalBooks(maestraInfo.Origen, fi.FullName, ref this.ClientsDataset, ref this.SuppliersDataset, ref this.TrabajadorDataset, ref this.ProductDataset, ref this.SupplierProductDataset, ref this.TrabajadorProductDataset);
                            }
                            catch (Exception ex)
                            {
                                if (rows != null && rows.Length > 0)
                                {
                                    rows[0]["Resultado"] = string.Format("{0} - {1}", rows[0]["Resultado"], ex.Message);
                                }
                            }
                            // bitacora_info is a single object reused for every file, so fields
                            // not set for a file keep the previous file's values.
                            bitacora_info.FileName = fi.Name;
                            bitacora_info.FechaImportacion = DateTime.Now;
                            bitacora_info.XML = (maestraInfo == null || string.IsNullOrEmpty(maestraInfo.XML)) ? "" : maestraInfo.XML;
                            bitacora_info.FullFileName = fi.FullName;
                            bitacora_info.Origen = (string.IsNullOrEmpty(maestraInfo.Origen)) ? "Desconocido" : maestraInfo.Origen;
                            bitacora_info.FechaDeEvento = DateTime.Now;
                            bitacora_info.Usuario = gUsuario.Login;
                            bitacora_info.Evento = "Importación";
                            archivoActual++;
                            if (bitacora_info != null)
                            {
                                bitacora_bal.Save(bitacora_info);
                            }
                            if (rows != null && rows.Length > 0)
                            {
                                rows[0]["Importado"] = true;
                                // Resultado starts as DBNull, which formats as empty, so a clean
                                // import yields " - OK" and a catalog error yields " - message -
                                // OK".
                                rows[0]["Resultado"] = string.Format("{0} - {1}", rows[0]["Resultado"], "OK");
                                totalComprobantes++;
                            }
                        }
                        catch (Exception c)
                        {
                            if (rows != null && rows.Length > 0)
                            {
                                rows[0]["Importado"] = false;
                                rows[0]["Resultado"] = c.Message;
                            }
                            if (bitacora_info != null)
                            {
                                bitacora_info.Message = c.Message;
                                bitacora_info.FechaImportacion = DateTime.Now;
                                bitacora_info.FechaDeEvento = DateTime.Now;
                                bitacora_bal.Save(bitacora_info);
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // An error outside the per-file handling stops the loop and is shown; finally
                    // still closes the wait form and empties the folder.
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }
                finally
                {
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                    if (this.tipoComprobante == "ingreso")
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasEmitidas), File.Delete);
                    }
                    else
                    {
                        Array.ForEach(Directory.GetFiles(generalConfig.FolderFacturasRecibidas), File.Delete);
                    }
                }
                return;
            }
            throw new Exception("No se pudo encontrar el directorio de origen");
        }

        /// <summary>
        /// Saves the rows of FaltantesSAT. A UUID already stored is marked cancelled; any other
        /// gets a header-only record from the row's list columns. Total is stripped of "$" and ","
        /// before parsing, so "$1,234.50" gives 1234.5, and Cancelado comes from the Estado text.
        /// Unlike the overload, it sets no Mes, Año, Origen or group.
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
                if (this.FaltantesSAT != null && this.FaltantesSAT.Rows.Count > 0)
                {
                    CLS_gMaestraSAT_BAL maestraSatBAL = new CLS_gMaestraSAT_BAL();
                    foreach (DataRow dr in this.FaltantesSAT.Rows)
                    {
                        if (maestraSatBAL.ExistComprobante(dr["UUID"].ToString()))
                        {
                            CLS_gMaestraInfo maestraInfo = maestraSatBAL.GetEntityObjectsByUUID(dr["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                            maestraInfo.Cancelado = true;
                            maestraSatBAL.Save(maestraInfo);
                        }
                        else
                        {
                            CLS_gMaestraInfo maestraInfo = new CLS_gMaestraInfo();
                            maestraInfo.uuid = dr["UUID"].ToString();
                            maestraInfo.RFCEmisor = dr["RFC Emisor"].ToString();
                            maestraInfo.RFCReceptor = dr["RFC Receptor"].ToString() ;
                            maestraInfo.RazonSocialEmisor = dr["Razón Social Emisor"].ToString();
                            maestraInfo.RazonSocialReceptor = dr["Razón Social Receptor"].ToString();
                            maestraInfo.FechaFacturacion = Convert.ToDateTime(dr["Fecha de Emisión"]);
                            maestraInfo.FechaTimbrado = Convert.ToDateTime(dr["Fecha de Timbrado"]);
                            maestraInfo.Total = Convert.ToDouble(dr["Total"].ToString().Replace("$", "").Replace(",", ""));
                            maestraInfo.TipoComprobante = dr["Tipo Comprobante"].ToString().ToUpper(); 
                            maestraInfo.Cancelado = dr["Estado"].ToString().ToUpper().Equals("CANCELADO") ? true : false;
                            maestraSatBAL.Save(maestraInfo);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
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
        /// Saves rows that had no XML to download. A UUID already stored is marked cancelled;
        /// otherwise a header-only record is built from the list columns with a one-space XML.
        /// Either way the matching session-table row is marked imported. Any exception, including a
        /// row missing from the session table at datarow[0], is shown once and ends the loop.
        /// </summary>
        private void importFaltantes(DataRow[] rows)
        {
            try
            {
                if (!this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.ShowWaitForm();
                }
                this.splashScreenManager1.SetWaitFormCaption("Verificando Cancelados.");
                this.splashScreenManager1.SetWaitFormDescription("");
                DateTime valueDateTime = new DateTime();
                CLS_gMaestraSAT_BAL maestraSatBAL = new CLS_gMaestraSAT_BAL();
                
                foreach (DataRow dr in rows)
                {
                    var datarow = this.TablaResultados.Select(string.Format("UUID = '{0}'", dr["UUID"]), "", DataViewRowState.CurrentRows);
                    if (maestraSatBAL.ExistComprobante(dr["UUID"].ToString()))
                    {
                        CLS_gMaestraInfo maestraInfo = maestraSatBAL.GetEntityObjectsByUUID(dr["UUID"].ToString(), new CLS_gMaestraSATFieldNames());
                        maestraInfo.Cancelado = true;
                        maestraSatBAL.Save(maestraInfo);

                        if (!this.TablaResultados.Columns.Contains("Importado"))
                        {
                            this.TablaResultados.Columns.Add("Importado", typeof(bool));
                        }
                        datarow[0]["Importado"] = true;
                    }
                    else
                    {
                        CLS_AgrupacionesBAL agrupacionesBAL = new CLS_AgrupacionesBAL();
                        CLS_gMaestraInfo maestraInfo = new CLS_gMaestraInfo();
                        maestraInfo.uuid = dr["UUID"].ToString();
                        maestraInfo.RFCEmisor = dr["RFC Emisor"].ToString();
                        maestraInfo.RFCReceptor = dr["RFC Receptor"].ToString();
                        maestraInfo.RazonSocialEmisor = dr["Razón Social Emisor"].ToString();
                        maestraInfo.RazonSocialReceptor = dr["Razón Social Receptor"].ToString();
                        maestraInfo.FechaFacturacion = Convert.ToDateTime(dr["Fecha de Emisión"]);
                        maestraInfo.FechaTimbrado = Convert.ToDateTime(dr["Fecha de Timbrado"]);
                        // Date used for Mes and Año: the stamp date when TipoFecha is "Fecha de
                        // Timbrado" or empty, otherwise the emission date.
                        valueDateTime = string.Equals(generalConfig.TipoFecha, "Fecha de Timbrado") ? Convert.ToDateTime(maestraInfo.FechaTimbrado) : string.IsNullOrEmpty(generalConfig.TipoFecha) ? Convert.ToDateTime(maestraInfo.FechaTimbrado) : maestraInfo.FechaFacturacion;
                        maestraInfo.Total = Convert.ToDouble(dr["Total"].ToString().Replace("$", "").Replace(",", ""));
                        maestraInfo.TipoComprobante = dr["Tipo Comprobante"].ToString().ToUpper();
                        maestraInfo.Cancelado = dr["Estado"].ToString().ToUpper().Equals("CANCELADO") ? true : false;

                        maestraInfo.XML = " ";
                        maestraInfo.Mes = getMonthName(valueDateTime.Month);
                        maestraInfo.Año = valueDateTime.Year;
                        // Origen is Clientes when the issuer RFC equals the form's RFC in upper
                        // case, else Proveedores; it then selects the unclassified group for that
                        // origin and type.
                        maestraInfo.Origen =  string.Equals(maestraInfo.RFCEmisor, RFCtextEdit.EditValue.ToString().ToUpper())?"Clientes":"Proveedores";
                        maestraInfo.AgrupacionId = agrupacionesBAL.GetAgrupacionSinClasificar(maestraInfo.Origen, maestraInfo.TipoComprobante).Id;
                        maestraSatBAL.Save(maestraInfo);

                        if (!this.TablaResultados.Columns.Contains("Importado"))
                        {
                            this.TablaResultados.Columns.Add("Importado", typeof(bool));
                        }
                        if (!this.TablaResultados.Columns.Contains("Resultado"))
                        {
                            this.TablaResultados.Columns.Add("Resultado", typeof(string));
                        }
                        datarow[0]["Importado"] = true;
                        datarow[0]["Resultado"] = "OK";
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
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
        /// Spanish month name for 1 to 12; any other number gives an empty string.
        /// </summary>
        private String getMonthName(int month)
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
        /// Asks before showing the ErroresSAT rows in a grid dialog; nothing happens when the table
        /// is null or empty.
        /// </summary>
        private void showErrors()
        {
            if (this.ErroresSAT != null && this.ErroresSAT.Rows.Count > 0)
            {
                if (MessageBox.Show(String.Format("No se han podido descargar {0} comprobantes. Desea visualizarlos?", this.ErroresSAT.Rows.Count), "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) == DialogResult.Yes)
                {
                    using (xANR120010 x = new xANR120010())
                    {
                        x.setDatasource(this.ErroresSAT);
                        x.ShowDialog();
                    }
                }
            }
        }

        /// <summary>
        /// Shows the session table, including the Importado and Resultado columns when an import
        /// ran.
        /// </summary>
        private void ShowResults()
        {
            using (xANR120010 x = new xANR120010() { Text = "RESUMEN DE LA DESCARGA" })
            {
                x.setDatasource(this.TablaResultados);
                x.ShowDialog();
            }
        }

        /// <summary>
        /// Opens the client catalog dialog with the header rows gathered by the last import,
        /// passing whether the Clientes box is checked. Nothing opens without rows, and errors are
        /// shown rather than thrown. The five methods after this one do the same for suppliers,
        /// workers and the three product books.
        /// </summary>
        private void importClients()
        {
            try
            {
                if (this.ClientsDataset != null && this.ClientsDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC180010 x = new xANC180010(this.ClientsDataset.HeaderTable, this.ClientsCheckEdit.Checked) { Text = "Clientes" })
                    {
                        x.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        private void importSuppliers()
        {
            try
            {
                if (this.SuppliersDataset != null && this.SuppliersDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC180010 x = new xANC180010(this.SuppliersDataset.HeaderTable, this.SupplierCheckEdit.Checked) { Text = "Proveedores" })
                    {
                        x.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        private void importWorkers()
        {
            try
            {
                if (this.TrabajadorDataset != null && this.TrabajadorDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC180010 x = new xANC180010(this.TrabajadorDataset.HeaderTable, this.WorkerCheckEdit.Checked) { Text = "Trabajadores" })
                    {
                        x.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        private void importProducts()
        {
            try
            {
                if (this.ProductDataset != null && this.ProductDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC190010 x = new xANC190010(this.ProductDataset.HeaderTable, this.ProducCheckEdit.Checked) { Text = "Productos" })
                    {
                        x.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        private void importSupplierProducts()
        {
            try
            {
                if (this.SupplierProductDataset != null && this.SupplierProductDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC190010 x = new xANC190010(this.SupplierProductDataset.HeaderTable, this.SupplierProcutCheckEdit.Checked) { Text = "Productos Proveedores" })
                    {
                        x.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        private void importWorkerProducts()
        {
            try
            {
                if (this.TrabajadorProductDataset != null && this.TrabajadorProductDataset.HeaderTable.Rows.Count > 0)
                {
                    using (xANC190010 x = new xANC190010(this.TrabajadorProductDataset.HeaderTable, this.WorkerProductCheckEdit.Checked) { Text = "Productos Trabajador" })
                    {
                        x.ShowDialog();
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }

        /// <summary>
        /// Writes the stored FIEL certificate and key to disk and remembers their paths. Returns
        /// false when none is stored or any step fails, leaving the previous paths untouched.
        /// </summary>
        private Boolean DowloadCerAndKey(CLS_FielTemporalInfo Fiel)
        {
            try
            {
                CLS_FIEL_Info info = new CLS_FIEL_BAL("").GetFiel();
                if (info == null)
                {
                    return false;
                }
                info.SaveToDisk();
                rutaCer = info.CerFilePath;
                rutaKey = info.KeyFilePath;
                return true;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Shows xANC490010 modally first and closes this form when its static WebSAT is null. With
        /// events enabled, it fills the editors and grid, reads the general configuration and
        /// company data, and creates the WebBrowser that all later steps use. A direct run then
        /// clicks Save itself.
        /// </summary>
        private void xANC200012_Load(object sender, EventArgs e)
        {
           xANC490010 x = new xANC490010();
           x.ShowDialog();
           if (xANC490010.WebSAT == null)
            {
                this.Close();
            }
            // Replaced further down by a new WebBrowser, which is the instance that gets the
            // handlers.
            SATBrowser = xANC490010.WebSAT;
            this.LoadComplementos();
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                try
                {
                    this.loadDate();
                    this.loadRegistros();
                    this.FormNameBarStaticItem.Caption = base.Name;
                    // Created after the first loadRegistros, so that load had no selection to
                    // clear or fill; SelectAll here marks every row.
                    TempGridCheckMarkSelection = new GridCheckMarksSelection(this.gridView1);
                    this.TempGridCheckMarkSelection.CheckMarkColumn.Visible = false;
                    this.TempGridCheckMarkSelection.SelectAll();
                    this.generalConfigBAL = new CLS_GeneralConfig_BAL();
                    this.generalConfig = this.generalConfigBAL.GetGeneralConfigInfo();
                    if (this.generalConfig != null)
                    {
                        // The configured password replaces any PassParam applied by loadDate; a
                        // direct run puts PassParam back before clicking.
                        this.PasstextEdit.Text = this.generalConfig.ContrasenaSAT;
                        this.ClientsCheckEdit.Checked = this.generalConfig.AutoImmportClient;
                        this.SupplierCheckEdit.Checked = this.generalConfig.AutoImmportSupplier;
                        this.WorkerCheckEdit.Checked = this.generalConfig.AutoImmportTrabajador;
                        this.ProducCheckEdit.Checked = this.generalConfig.AutoImmportProduct;
                        this.SupplierProcutCheckEdit.Checked = this.generalConfig.AutoImportSupplierProduct;
                        this.WorkerProductCheckEdit.Checked = this.generalConfig.AutoImportTrabajadorProduct;
                    }
                    CLS_CompaniaBAL companiaBAL = new CLS_CompaniaBAL();
                    this.CompanyInfo = companiaBAL.GetCompaniaInfo();
                    this.RFCtextEdit.Text = this.CompanyInfo.Rfc.Trim();
                    this.PasstextEdit.Focus();
                    this.SATBrowser = new WebBrowser();
                    this.SATBrowser.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(this.SATBrowser_DocumentCompleted);
                    this.SATBrowser.Navigating += new WebBrowserNavigatingEventHandler(this.SATBrowser_Navigating);
                    if (this.EsDirectoParam)
                    {
                        // Events must be enabled again first, because the Save handler does
                        // nothing while bEnableEvents is false.
                        this.bEnableEvents = true;
                        this.PasstextEdit.Text = this.PassParam;
                        this.SavebarButtonItem.PerformClick();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    base.bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Starts a pass. The issued pass runs first when Emitidos is checked. The received pass
        /// runs once the issued one has finished or when Emitidos is unchecked, and TERMINAR
        /// restarts it through PerformClick. Each pass takes the selected grid records of its type,
        /// resets the day counter and opens its query page; everything else happens in
        /// DocumentCompleted.
        /// </summary>
        private void SavebarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (base.bEnableEvents)
            {
                this.seDebioDetener = false;
                base.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (!this.SendedCheckEdit.Checked && !this.ReceivedCheckEdit2.Checked)
                    {
                        throw new Exception("No ha seleccionado tipo de comprobante");
                    }
                    // Stores the six catalog check boxes in the general configuration so the next
                    // load restores them.
                    this.generalConfig.AutoImmportClient = this.ClientsCheckEdit.Checked;
                    this.generalConfig.AutoImmportProduct = this.ProducCheckEdit.Checked;
                    this.generalConfig.AutoImmportSupplier = this.SupplierCheckEdit.Checked;
                    this.generalConfig.AutoImmportTrabajador = this.WorkerCheckEdit.Checked;
                    this.generalConfig.AutoImportSupplierProduct = this.SupplierProcutCheckEdit.Checked;
                    this.generalConfig.AutoImportTrabajadorProduct = this.WorkerProductCheckEdit.Checked;
                    this.generalConfigBAL.Save(this.generalConfig);
                    this.NoDescargados = null;
                    // The session table is kept only when the issued pass is done and the received
                    // pass follows, so the final summary covers both.
                    if (!this.SendedCheckEdit.Checked || !this.seImportoEmitido)
                    {
                        this.TablaResultados = CLS_SATBot.FormatTable();
                    }
                    if (!CLS_Internet.isConnectedtoInternet())
                    {
                        throw new Exception("No ha sido posible acceder a internet");
                    }
                    // Folders are emptied before a pass so the import sees only this run's files.
                    if (this.SendedCheckEdit.Checked)
                    {
                        if (!Directory.Exists(this.generalConfig.FolderFacturasEmitidas))
                        {
                            Directory.CreateDirectory(this.generalConfig.FolderFacturasEmitidas);
                        }
                        Array.ForEach(Directory.GetFiles(this.generalConfig.FolderFacturasEmitidas), File.Delete);
                    }
                    if (this.ReceivedCheckEdit2.Checked)
                    {
                        if (!Directory.Exists(this.generalConfig.FolderFacturasRecibidas))
                        {
                            Directory.CreateDirectory(this.generalConfig.FolderFacturasRecibidas);
                        }
                        Array.ForEach(Directory.GetFiles(this.generalConfig.FolderFacturasRecibidas), File.Delete);
                    }
                    if (!string.IsNullOrEmpty(this.RFCtextEdit.Text) && !string.IsNullOrEmpty(this.PasstextEdit.Text) && this.SendedCheckEdit.Checked && !this.seImportoEmitido)
                    {
                        if (this.InicioDateEdit.EditValue != null && this.FinDateEdit.EditValue != null)
                        {
                            if ((DateTime)this.InicioDateEdit.EditValue <= (DateTime)this.FinDateEdit.EditValue)
                            {
                                this.registrosSeleciconados = new List<CLS_RegistroComprobantesDescargados>();
                                // Only selected records whose type matches the pass are taken, in
                                // selection order.
                                for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                                {
                                    var registro = (CLS_RegistroComprobantesDescargados)this.TempGridCheckMarkSelection.GetSelectedRow(i);
                                    if (registro.TipoComprobante == "ingreso")
                                    {
                                        this.registrosSeleciconados.Add(registro);
                                    }
                                }
                                this.selectedDays = this.registrosSeleciconados.Count;
                                this.currentDay = 0;
                                this.update = false;
                                this.FechaDeDescarga = "";
                                this.tipoComprobante = "ingreso";
                                this.SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx");
                            }
                            else
                            {
                                throw new Exception("La fecha final debe ser mayor o igua a la fecha inicial");
                            }
                        }
                        else
                        {
                            throw new Exception("Faltan las fechas");
                        }
                    }
                    if (!string.IsNullOrEmpty(this.RFCtextEdit.Text) && !string.IsNullOrEmpty(this.PasstextEdit.Text) && this.ReceivedCheckEdit2.Checked && !this.seImportoRecibido)
                    {
                        // The received pass waits until the issued pass is done unless issued
                        // invoices are not wanted.
                        if (this.seImportoEmitido || !this.SendedCheckEdit.Checked)
                        {
                            if (this.InicioDateEdit.EditValue != null && this.FinDateEdit.EditValue != null)
                            {
                                if ((DateTime)this.InicioDateEdit.EditValue <= (DateTime)this.FinDateEdit.EditValue)
                                {
                                    this.registrosSeleciconados = new List<CLS_RegistroComprobantesDescargados>();
                                    for (int j = 0; j < this.TempGridCheckMarkSelection.SelectedCount; j++)
                                    {
                                        var registro = (CLS_RegistroComprobantesDescargados)this.TempGridCheckMarkSelection.GetSelectedRow(j);
                                        if (registro.TipoComprobante == "egreso")
                                        {
                                            this.registrosSeleciconados.Add(registro);
                                        }
                                    }
                                    this.selectedDays = this.registrosSeleciconados.Count;
                                    this.currentDay = 0;
                                    this.update = false;
                                    this.FechaDeDescarga = "";
                                    this.tipoComprobante = "egreso";
                                    this.SATBrowser.Navigate("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx");
                                }
                                else
                                {
                                    throw new Exception("La fecha final debe ser mayor o igual a la fecha inicial");
                                }
                            }
                            else
                            {
                                throw new Exception("Faltan las fechas");
                            }
                        }
                    }
                }
                catch (Exception ex2)
                {
                    // In a direct run with contDirecto at zero, the error is not shown.
                    if (!EsDirectoParam || contDirecto != 0)
                    {
                        MessageBox.Show(ex2.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                }
                finally
                {
                    base.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                }
            }
        }

        /// <summary>
        /// Runs the next step when one of the two query pages finishes loading and no refresh is in
        /// progress. Each step ends with IrMenuPortal, whose reload calls this handler again, so a
        /// whole pass is a chain of page loads. Any exception, including the deliberate "Sesión
        /// finalizada" thrown at the end, closes the wait form, deletes the certificate and key
        /// files and is shown, or closes the form in a direct run.
        /// </summary>
        private void SATBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            try
            {                
                if (this.SATBrowser.Document != null)
                {
                    if ((SATBrowser.Url == new System.Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaEmisor.aspx")
                        || SATBrowser.Url == new System.Uri("https://portalcfdi.facturaelectronica.sat.gob.mx/ConsultaReceptor.aspx"))
                        && !this.SoloRefrescar)
                    {
                        string text = this.PASO;
                        if (text == "BUSCAR")
                        {
                            // Ranges reaching before 2011 are refused before any search.
                            if (InicioDateEdit.DateTime.Year < 2011 || FinDateEdit.DateTime.Year < 2011)
                            {
                                throw new Exception("No se pueden recuperar registros anteriores al año 2011");
                            }
                            this.falloBusqueda = false;
                            this.falloBusquedaBandera = false;
                            if (this.tipoComprobante == "ingreso")
                            {
                                SetProgramMessage("Comprobantes Emitidos.");
                                if (!this.splashScreenManager1.IsSplashFormVisible)
                                {
                                    this.splashScreenManager1.ShowWaitForm();
                                }
                                this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                this.splashScreenManager1.SetWaitFormDescription("Comprobantes Emitidos");
                                this.Comprobantes = getComprobantesEmitidos();
                            }
                            else
                            {
                                SetProgramMessage("Comprobantes Recibidos");
                                if (!this.splashScreenManager1.IsSplashFormVisible)
                                {
                                    this.splashScreenManager1.ShowWaitForm();
                                }
                                this.splashScreenManager1.SetWaitFormCaption("Buscando");
                                this.splashScreenManager1.SetWaitFormDescription("Comprobantes Recibidos");
                                this.Comprobantes = getComprobantesRecibidos();
                            }
                            // A search ended by the watchdog leaves downloadFlag false.
                            this.downloadFlag = !this.falloBusquedaBandera;
                            if (this.Comprobantes != null && this.Comprobantes.Rows.Count > 0)
                            {
                                this.rowIndex = 0;
                                // Example: 250 rows give batches = 250 / 100 = 2 full batches
                                // (rows 0–99 and 100–199) and a remainder of 50 (rows 200–249);
                                // with exactly 200 rows the remainder is empty.
                                if (this.Comprobantes.Rows.Count > this.batchLengh)
                                {
                                    this.isBatched = true;
                                    this.batches = this.Comprobantes.Rows.Count / this.batchLengh;
                                    this.currentBatch = 0;
                                }
                            }
                            this.PASO = "DESCARGAR";
                            this.IrMenuPortal();
                        }
                        else if (text == "DESCARGAR")
                        {
                            if (this.isBatched)
                            {
                                // Each full batch takes its own page load and only downloads,
                                // since isBatched is still true.
                                if (this.currentBatch < this.batches)
                                {
                                    DataTable dt = (from row in this.Comprobantes.AsEnumerable().Skip(this.batchLengh * this.currentBatch).Take(this.batchLengh)
                                                    select row).CopyToDataTable<DataRow>();
                                    this.downloadComprobantes(dt);
                                    this.currentBatch++;
                                    this.IrMenuPortal();
                                }
                                else if (this.Comprobantes.Rows.Count % this.batchLengh == 0)
                                {
                                    // No rows remain after the last full batch: an empty table
                                    // with the same columns imports and marks the day, as the
                                    // remainder branch below does.
                                    this.isBatched = false;
                                    this.downloadComprobantes(this.Comprobantes.Clone());
                                    this.downloadFlag = false;
                                    if (this.currentDay < this.selectedDays)
                                    {
                                        this.PASO = "BUSCAR";
                                    }
                                    else
                                    {
                                        this.PASO = "TERMINAR";
                                    }
                                    this.IrMenuPortal();
                                }
                                else
                                {
                                    // Last call for the day: isBatched is cleared first so
                                    // downloadComprobantes imports and marks the day; the
                                    // remainder starts at Count − Count % 100.
                                    this.isBatched = false;
                                    DataTable dt2 = (from row in this.Comprobantes.AsEnumerable().Skip(this.Comprobantes.Rows.Count - this.Comprobantes.Rows.Count % this.batchLengh).Take(this.Comprobantes.Rows.Count % this.batchLengh)
                                                     select row).CopyToDataTable<DataRow>();
                                    this.downloadComprobantes(dt2);
                                    this.downloadFlag = false;
                                    if (this.currentDay < this.selectedDays)
                                    {
                                        this.PASO = "BUSCAR";
                                    }
                                    else
                                    {
                                        this.PASO = "TERMINAR";
                                    }
                                    this.IrMenuPortal();
                                }
                            }
                            else
                            {
                                // A day with up to 100 rows, including none, is downloaded and
                                // imported in one call.
                                this.downloadComprobantes(this.Comprobantes);
                                // downloadComprobantes advanced currentDay, so reaching
                                // selectedDays means the pass is over.
                                if (this.currentDay >= this.selectedDays)
                                {
                                    this.PASO = "TERMINAR";
                                }
                                else
                                {
                                    this.PASO = "BUSCAR";
                                }
                                this.IrMenuPortal();
                            }
                        }
                        else if (text == "TERMINAR")
                        {
                            if (this.splashScreenManager1.IsSplashFormVisible)
                            {
                                this.splashScreenManager1.CloseWaitForm();
                            }
                            // Marks the finished pass. When every checked type is done, the flags
                            // are reset, the grid reloaded and the summary shown, and the session
                            // ends by throwing, which the catch below reports.
                            if (this.tipoComprobante == "ingreso")
                            {
                                this.seImportoEmitido = true;
                            }
                            if (this.tipoComprobante == "egreso")
                            {
                                this.seImportoRecibido = true;
                            }
                            if (SendedCheckEdit.Checked && seImportoEmitido)
                            {
                                SetProgramMessage("Sesión de Facturas Emitidas Terminada Correctamente");
                            }
                            if (ReceivedCheckEdit2.Checked && seImportoRecibido)
                            {
                                SetProgramMessage("Sesión de Facturas Recibidas Terminada Correctamente");
                            }
                            if (((SendedCheckEdit.Checked && seImportoEmitido) || !SendedCheckEdit.Checked) && ((ReceivedCheckEdit2.Checked && seImportoRecibido) || !ReceivedCheckEdit2.Checked))
                            {
                                SetProgramMessage("");
                                this.seImportoEmitido = false;
                                this.seImportoRecibido = false;
                                this.loadRegistros();
                                ShowResults();
                                this.PASO = "BUSCAR";
                                throw new Exception("Sesión finalizada");
                            }
                            // Otherwise the received pass is still due, and it is started by
                            // clicking Save again from inside this handler.
                            if (ReceivedCheckEdit2.Checked && !seImportoRecibido)
                            {
                                this.PASO = "BUSCAR";
                                SavebarButtonItem.PerformClick();
                            }
                        }
                    }

                }
                else
                {
                    throw new Exception("No se ha cargado la página, por favor verifique el estado de la red y la página del SAT");
                }
                // Waits until the browser is idle before recording its address.
                do
                {
                    Application.DoEvents();
                }
                while (this.SATBrowser.IsBusy);
                this.currentURL = this.SATBrowser.Url.ToString();
            }
            catch (Exception ex)
            {
                if (this.splashScreenManager1.IsSplashFormVisible)
                {
                    this.splashScreenManager1.CloseWaitForm();
                }
                // Deletion failures, including those for empty paths, are ignored.
                try
                {
                    System.IO.File.Delete(rutaCer);
                    System.IO.File.Delete(rutaKey);
                }
                catch
                { }
                if (!this.EsDirectoParam)
                {
                    MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                else
                {
                    this.Close();
                }
            }
        }

        /// <summary>
        /// Cancels any navigation after the first while connectivity is down, counting the failure
        /// and starting timer1 to retry urlActual. A navigation with connectivity resets the
        /// counter and stops timer1. The first navigation, while Url is still null, is not checked.
        /// </summary>
        private void SATBrowser_Navigating(object sender, WebBrowserNavigatingEventArgs e)
        {
            urlActual = e.Url;
            if (this.SATBrowser.Url != null)
            {
                if (!CLS_Internet.isConnectedtoInternet())
                {
                    contIntentoConexion++;
                    e.Cancel = true;
                    timer1.Enabled = true;
                    msjDeTrabajo = ProgramMessageBarStaticItem.Caption;
                    return;
                }
                contIntentoConexion = 0;
                e.Cancel = false;
                timer1.Stop();
                timer1.Enabled = false;
            }
        }

        /// <summary>
        /// Every 6 seconds, retries while at most 10 failures are counted. With connectivity it
        /// restores the saved message and repeats the cancelled navigation; otherwise it counts one
        /// more failure. Example: Navigating counts 1, ten failing ticks raise it to 11, and the
        /// eleventh tick, about 66 seconds after the cancel, stops the session.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            if (!seDebioDetener)
            {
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
                    return;
                }
                // Unlike TerminarPorFaltaDeInternet this path does not throw; it reports the
                // failure and sets seDebioDetener so later ticks do nothing until the next Save
                // click.
                if (contIntentoConexion > 10)
                {
                    seDebioDetener = true;
                    SetProgramMessage("La conexión a Internet no pudo recuperarse, el proceso se detuvo.");
                    contIntentoConexion = 0;
                    timer1.Stop();
                    timer1.Enabled = false;
                    this.seImportoEmitido = false;
                    this.seImportoRecibido = false;
                    this.loadRegistros();
                    if (this.TablaResultados.Columns.Contains("Importado") && this.TablaResultados.Columns.Contains("Resultado"))
                    {
                        MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. A continuación se mostrará el resumen de la operación.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        this.ShowResults();
                    }
                    else
                    {
                        MessageBox.Show("La conexión a Internet no pudo recuperarse, el proceso se detuvo. No se realizaron operaciones", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    if (this.splashScreenManager1.IsSplashFormVisible)
                    {
                        this.splashScreenManager1.CloseWaitForm();
                    }
                    MessageBox.Show("Sesión Terminada Por Falla de conexión a Internet.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    return;
                }
                return;
            }
            return;
        }

        private void YearspinEdit_EditValueChanged(object sender, EventArgs e)
        {
        }

        private void MonthcomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Called by the folder watcher for each new XML file. It counts progress against all rows
        /// of the day's search, not just the current batch, and marks as downloaded the
        /// session-table row whose UUID is the file name before its first dot.
        /// </summary>
        private void onCreated(object sender, FileSystemEventArgs e)
        {
            this.rowIndex++;
            if (!this.splashScreenManager1.IsSplashFormVisible)
            {
                this.splashScreenManager1.ShowWaitForm();
                this.splashScreenManager1.SetWaitFormCaption("Descargando");
            }
            this.splashScreenManager1.SetWaitFormDescription(String.Format("{0} de {1} Comprobantes.", this.rowIndex, Comprobantes.Rows.Count));
            CLS_SATBot.ReportRowAsDownloaded(e.Name.Substring(0, e.Name.IndexOf('.')), this.TablaResultados);
        }


        /// <summary>
        /// Reloads the grid under the bEnableEvents guard and includes the stack trace in any error
        /// shown.
        /// </summary>
        private void SendedradioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (base.bEnableEvents)
            {
                base.bEnableEvents = false;
                try
                {
                    this.Cursor = Cursors.WaitCursor;
                    SetProgramMessage("Cargando los comprobantes descargados en el mes...");
                    loadRegistros();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    base.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                    SetProgramMessage("");
                }
            }
        }

        /// <summary>
        /// Wired to both type check boxes; it reloads without the bEnableEvents guard, so it also
        /// runs during loading.
        /// </summary>
        private void SendedCheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            loadRegistros();
        }

        /// <summary>
        /// Keeps the start no later than the end by moving the other editor to the edited one's
        /// date. That change fires this handler again for the other editor, so loadRegistros runs
        /// in the nested call and again here.
        /// </summary>
        private void InicioDateEdit_EditValueChanged(object sender, EventArgs e)
        {
            DevExpress.XtraEditors.DateEdit EditorSelcted= (DevExpress.XtraEditors.DateEdit)sender;
            if (this.InicioDateEdit.EditValue != null && this.FinDateEdit.EditValue != null)
            {
                if ((DateTime)this.InicioDateEdit.EditValue > (DateTime)this.FinDateEdit.EditValue)
                {
                    if (EditorSelcted.Name == "InicioDateEdit")
                    {
                        this.FinDateEdit.DateTime = this.InicioDateEdit.DateTime;
                    } if (EditorSelcted.Name == "FinDateEdit")
                    {
                        this.InicioDateEdit.DateTime = this.FinDateEdit.DateTime;
                    }
                        
                }
                loadRegistros();
            }

        }

        /// <summary>
        /// Only raises the flag; the wait loops in the search methods notice it on their next pass.
        /// </summary>
        private void timer2_Tick(object sender, EventArgs e)
        {
            falloBusqueda = true;
        }

        /// <summary>
        /// Reloads the current query page with SoloRefrescar set, so DocumentCompleted ignores the
        /// load.
        /// </summary>
        private void RefrescarTimer_Tick(object sender, EventArgs e)
        {
            SoloRefrescar = true;
            IrMenuPortal();
        }
    }
}
