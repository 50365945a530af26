/*
 * Builds a per-day grid for a chosen year or month, fills it with counts of issued and received
 * CFDI from the daily SAT summary and from the local database, and then sends download requests
 * for the days whose counts differ. The Start handler drives the whole sequence: CreateTable,
 * CargarDiario, runMetadatos for days still missing, CountCfdiOfBD, GenerateRanges,
 * EnvioSolicitudes, and finally the monitor process and the report form. Every step locates its
 * grid row by the day offset from the range start, so the table must be built before any of them
 * runs. A single wait form is shared through the splashScreen field and is recreated on demand
 * after each close. Helpers wrap their exceptions with their own name, so the handler's message
 * box shows the chain of calls that failed.
 */
using AuditaNET.Forms.SATProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Microsoft.VisualBasic;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC640010 : eBookGeneralRibbonForm
    {
        #region Variables generales
        /// <summary>
        /// Wait form shared by all steps; it is null whenever no wait form is open, because
        /// CloseSplash disposes it and clears the field.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splashScreen;
        #endregion
        public xANC640010()
        {
            InitializeComponent();
       }

        #region Metodos privados
        /// <summary>
        /// Replaces the grid's data source with a new table holding one row per calendar day from
        /// _start to _end inclusive. Row i is the day _start plus i days, which is the index the
        /// other methods compute with Subtract(...).Days. A range covering one month of 30 days
        /// gives rows 0 to 29. Only Fecha is set here; the count and Estado columns stay DBNull
        /// until later steps fill them.
        /// </summary>
        private void CreateTable(DateTime _start, DateTime _end)
        {
            try
            {
                MessageToSplash("Cargando", "Cargando el rango de fechas");

                DataTable dtAuxfs = new DataTable();
                dtAuxfs.Columns.Add("Fecha", typeof(DateTime));
                dtAuxfs.Columns.Add("SATE", typeof(Int32));
                dtAuxfs.Columns.Add("BDE", typeof(Int32));
                dtAuxfs.Columns.Add("SATR", typeof(Int32));
                dtAuxfs.Columns.Add("BDR", typeof(Int32));
                dtAuxfs.Columns.Add("Estado", typeof(string));

                while (_start <= _end)
                {
                    DataRow row = dtAuxfs.NewRow();
                    row["Fecha"] = _start;
                    dtAuxfs.Rows.Add(row);
                    _start = _start.AddDays(1);
                }

                ComprobantesgridControl.DataSource = dtAuxfs;
                // Lets the grid repaint while the process keeps running on the UI thread.
                Application.DoEvents();
            }
            catch (Exception ex)
            {
                throw new Exception($"CreateTable: {ex.Message}");
            }
            finally
            {
                CloseSplash();
            }
        }

        /// <summary>
        /// Writes one cell and focuses its row so the user can watch progress; id is the day offset
        /// from the start of the range, which GetRowHandle turns into a row handle.
        /// </summary>
        private void updateTable(int id, string column, string value)
        {
            int fila = bandedGridView1.GetRowHandle(id);
            bandedGridView1.FocusedRowHandle = fila;
            bandedGridView1.SetRowCellValue(fila, column, value);

            Application.DoEvents();
        }

        /// <summary>
        /// Appends value plus a trailing "|" to the row's Estado text. A new row holds DBNull,
        /// whose ToString is empty, so the first call yields for example "Analisis Metadatos
        /// Emitidos|".
        /// </summary>
        private void updateTableEstado(int id, string value)
        {
            int fila = bandedGridView1.GetRowHandle(id);
            bandedGridView1.FocusedRowHandle = fila;
            string Estado = bandedGridView1.GetRowCellValue(fila, "Estado").ToString();

            bandedGridView1.SetRowCellValue(fila, "Estado", $"{Estado}{value}|");

            Application.DoEvents();
        }

        /// <summary>
        /// Creates the wait form the first time it is needed, shows it if it is hidden, and then
        /// updates its texts, so callers can call this repeatedly without opening a second window.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splashScreen == null)
            {
                splashScreen = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), false/*_usefade*/, false);
            }
            if (!splashScreen.IsSplashFormVisible)
            {
                splashScreen.ShowWaitForm();
            }

            splashScreen.SetWaitFormCaption(_caption);
            splashScreen.SetWaitFormDescription(_description);

        }

        private void CloseSplash()
        {
            if (splashScreen != null)
            {
                if (splashScreen.IsSplashFormVisible)
                {
                    splashScreen.CloseWaitForm();
                }
                // The manager is disposed and the field is cleared, so MessageToSplash
                // creates a new one the next time it is needed.
                splashScreen.Dispose();
                splashScreen = null;
            }
        }

        /// <summary>
        /// Writes the per-day counts from the SAT daily summary into SATE (tipo 0) or SATR (any
        /// other tipo). The method returns true only if the list has one entry per day: a 31-day
        /// month needs 31 items. A null list returns false, so the caller falls back to the
        /// metadata query.
        /// </summary>
        private bool CargarDiario(DateTime _start, DateTime _end, int tipo)
        {
            try
            {
                MessageToSplash("Comprobantes SAT", "Revisando la relación de CFDI Diario.");
                CLS_SatCfdiDiario_BAL bal = new CLS_SatCfdiDiario_BAL();
                List<CLS_SatCfdiDiarioInfo> list = bal.GetEntityObjectByRankType(_start, _end, tipo==0? 0 : 1);

                string columnName = tipo == 0 ? "SATE" : "SATR";
                if (list != null)
                {
                    foreach (CLS_SatCfdiDiarioInfo item in list)
                    {
                        // The day offset from the range start is also the row index set up by
                        // CreateTable.
                        int id = item.Fecha.Subtract(_start).Days;
                        updateTable(id, columnName, item.Cantidad.ToString());
                    }
                    return list.Count == _end.Subtract(_start).Days + 1;
                }
                else return false;
            }
            catch (Exception ex)
            {
                throw new Exception($"CargarDiario: {ex.Message}");
            }
            finally
            {
                CloseSplash();
            }
        }

        /// <summary>
        /// Runs the metadata dialog once for each day whose SAT column is still empty after
        /// CargarDiario, in date order. Each row's Estado is tagged first so the grid shows which
        /// day is being processed. The caller reloads CargarDiario afterwards to pick up the counts
        /// produced by these runs.
        /// </summary>
        private void runMetadatos(DateTime _InitialDate, int tipo)
        {
            try
            {
                string filter = tipo == 0 ? "SATE is null" : "SATR is null";
                MessageToSplash("Consulta por Metadatos", "Consultando fechas restantes.");
                // Works on a copy of the grid's current data, so the row list is fixed before any
                // dialog runs.
                DataRow[] _dtCal = ((DataView)ComprobantesgridControl.MainView.DataSource).ToTable().Select(filter);

                foreach (DataRow item in _dtCal)
                {
                    DateTime _InitialDateAux = Convert.ToDateTime(item["Fecha"]);

                    int id = _InitialDateAux.Subtract(_InitialDate).Days;
                    bandedGridView1.SelectRow(id);
                    updateTableEstado(id, $"Analisis Metadatos {(tipo==0? "Emitidos" : "Recibidos")}");
                    bandedGridView1.SelectRow(id);

                    ExecMetadataWS(_InitialDateAux, tipo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"runMetadatos: {ex.Message}");
            }
        }

        /// <summary>
        /// Fills BDE or BDR with the number of CFDI already stored locally for each day. Only rows
        /// with NUM_DOC above zero and a 36-character UUIDSAT are counted, and the company RFC must
        /// match the emitter field for tipo 0 or the receiver field otherwise. The method throws
        /// when the company or its RFC is not configured. Days with no matching rows keep DBNull.
        /// </summary>
        private void CountCfdiOfBD(DateTime StartDate, DateTime EndDate, int TipoComprobante)
        {
            try
            {
                CLS_CompaniaBAL _Compania = new CLS_CompaniaBAL();
                CLS_CompaniaInfo company = _Compania.GetCompaniaInfo();

                if (company == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }
                MessageToSplash("CFDI en el sistema.", "Consultando los CFDI ya en el sistema.");
                string fieldName = TipoComprobante == 0 ? "RFCEmisorSAT" : "RFCReceptorSAT";
                string companyRFC = company.Rfc;

                if (string.IsNullOrEmpty(companyRFC))
                {
                    throw new Exception("RFC Compania no configurada.");
                }

                // Single quotes in the RFC are doubled before it is placed inside the SQL string
                // literal.
                DataTable dtAux = SqlHelper.ExecuteDatatable($@"select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as Cantidad from gMaestrasat
where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{StartDate.ToString("yyyy-MM-dd")}' and '{EndDate.ToString("yyyy-MM-dd")}' and {fieldName}='{companyRFC.Replace("'", "''")}' and LEN(UUIDSAT) = 36 
group by (Convert(date,FechaFacturacionSAT)) 
order by fecha"
, CONFIG.SystemConnectionString);

                string columnName = TipoComprobante == 0 ? "BDE" : "BDR";
                if (dtAux != null && dtAux.Rows.Count > 0)
                {
                    foreach (DataRow row in dtAux.Rows)
                    {
                        DateTime DateAux = Convert.ToDateTime(row["Fecha"]);
                        int id = DateAux.Subtract(StartDate).Days;

                        updateTable(id, columnName, row["Cantidad"].ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"CountCfdiOfBD: {ex.Message}");
            }
        }

        /// <summary>
        /// Groups the days whose local count is missing or differs from the SAT count into date
        /// ranges, one request per range. A range ends at a gap of more than one day or when the
        /// summed SAT count reaches the spin edit value. Returns null when no day needs a request.
        /// </summary>
        private List<DateTime[]> GenerateRanges(int tipo)
        {
            try
            {
                string columnName_SAT = tipo == 0 ? "SATE" : "SATR";
                string columnName_BD = tipo == 0 ? "BDE" : "BDR";

                DataRow[] _dtAux = ((DataView)ComprobantesgridControl.MainView.DataSource).ToTable().Select($"{columnName_BD} is null or {columnName_BD} <> {columnName_SAT}", "Fecha");
                // The per-request CFDI limit; the editor allows 1000 to 200000 and starts at
                // 10000.
                int daysByWS = (int)ComprobantesspinEdit.Value;

                List<DateTime[]> lFechas = new List<DateTime[]>();
                if (_dtAux.Length > 0)
                {
                    int cantidadMes = 0;
                    DateTime InitialDate = DateTime.MinValue, EndDate = DateTime.MinValue, previousDay = DateTime.MinValue;
                    foreach (DataRow row in _dtAux)
                    {
                        DateTime dateAux = Convert.ToDateTime(row["Fecha"]);

                        if (InitialDate == DateTime.MinValue)
                        {
                            InitialDate = dateAux;
                        }
                        if(previousDay == DateTime.MinValue)
                        {
                            previousDay = dateAux;
                        }

                        // Days with no SAT count (DBNull gives an empty string) add nothing to the
                        // running total.
                        if (!string.IsNullOrEmpty(row[columnName_SAT].ToString()))
                        {
                            cantidadMes += Convert.ToInt32(row[columnName_SAT]);
                        }

                        // Gap case, for example for days 1, 2 and 5: at day 5 the range day 1 to
                        // day 2 is closed, and day 5 starts a new range whose total is day 5's own
                        // count.
                        if (dateAux.Subtract(previousDay).Days > 1)
                        {
                            EndDate = previousDay;
                            lFechas.Add(new DateTime[] { InitialDate, EndDate });
                            InitialDate = dateAux;
                            cantidadMes = string.IsNullOrEmpty(row[columnName_SAT].ToString()) ? 0 : Convert.ToInt32(row[columnName_SAT]);
                        }
                        else if (cantidadMes >= daysByWS)
                        {
                            EndDate = dateAux;
                            lFechas.Add(new DateTime[] { InitialDate, EndDate });
                            InitialDate = EndDate = DateTime.MinValue;
                            cantidadMes = 0;
                            dateAux = DateTime.MinValue;
                        }

                        previousDay = dateAux;
                    }

                    // An open range is closed at the last selected date; in the example above this
                    // yields day 3 to day 3.
                    if (InitialDate != DateTime.MinValue)
                    {
                        EndDate = Convert.ToDateTime(_dtAux.Last()["Fecha"]);
                        lFechas.Add(new DateTime[] { InitialDate, EndDate });
                    }

                    return lFechas;
                }
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"GenerateRanges: {ex.Message}");
            }
        }

        private void EnvioSolicitudes(List<DateTime[]> dates, int tipo)
        {
            try
            {
                if (dates != null)
                {
                    foreach (DateTime[] item in dates)
                    {
                        performEnvioSolicitud(item, tipo);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"EnvioSolicitudes: {ex.Message}");
            }
        }

        /// <summary>
        /// Closes the wait form before the modal report opens, hides this form, and passes the
        /// request time window and a copy of the grid data to the report.
        /// </summary>
        private void showReport(DateTime _start, DateTime _end)
        {
            try
            {
                CloseSplash();

                xANC580010 _Form = new xANC580010();
                _Form.DateStart = _start;
                _Form.DateEnd = _end;
                _Form.Datos = ((DataView)ComprobantesgridControl.MainView.DataSource).ToTable();

                this.Hide();
                _Form.ShowDialog();
            }
            catch (Exception ex)
            {
                throw new Exception($"showReport: {ex.Message}");
            }
        }

        /// <summary>
        /// Starts one automatic request through the request form, shown modally. The parameters are
        /// six strings: the range start, the range end, the CFDI type, and three "0" values.
        /// </summary>
        private void performEnvioSolicitud(DateTime[] _dateRange, int TipoComprobante)
        {
            List<string> lParametros = new List<string>();
            lParametros.Add(_dateRange[0].ToString());
            lParametros.Add(_dateRange[1].ToString());
            lParametros.Add(TipoComprobante.ToString());
            lParametros.Add("0");
            lParametros.Add("0");
            lParametros.Add("0");
            xANC340010 _SolicitudForm = new xANC340010();

            if (lParametros != null && lParametros.Count > 0)
            {
                _SolicitudForm.IsAuto = true;
                _SolicitudForm.dontOpenMonitor = true;
                _SolicitudForm.ParameterList = lParametros;
                _SolicitudForm.ShowDialog();
            }
        }

        /// <summary>
        /// Runs the metadata form automatically for one day. Exceptions from it are discarded, so
        /// runMetadatos moves on to the next day.
        /// </summary>
        private void ExecMetadataWS(DateTime dia, int tipo)
        {
            try
            {
                xANC610010 _Metadatos = new xANC610010();

                _Metadatos.IsAuto = true;
                _Metadatos.Fecha = dia;
                _Metadatos.Tipo = tipo;
                _Metadatos.showMessages = false;

                _Metadatos.ShowDialog();
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Starts another instance of the executable, with its window hidden, passing the current
        /// user's login and password, the transaction code, and two 1 arguments.
        /// </summary>
        private void perfomMonitor()
        {
            string TransactionCode = "ANCN";
            Process process = new Process();
            process.StartInfo.FileName = $"{Application.StartupPath}\\AuditaNET.exe";
            string _argument = $"{QuoteArgument(gUsuario.Login)} {QuoteArgument(gUsuario.Password)} {TransactionCode} {1} {1}";
            process.StartInfo.Arguments = _argument;
            process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
            process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            process.Start();
        }

        /// <summary>
        /// Quotes one argument under the Windows command-line rules. Backslashes before a quote are
        /// doubled and the quote is escaped, and trailing backslashes are doubled so that the
        /// closing quote stays a delimiter. For example, a\"b becomes "a\\\"b", and C:\dir\ becomes
        /// "C:\dir\\".
        /// </summary>
        private static string QuoteArgument(object value)
        {
            string text = Convert.ToString(value) ?? string.Empty;
            text = Regex.Replace(text, @"(\\*)""", @"$1$1\""");
            return "\"" + Regex.Replace(text, @"(\\+)$", @"$1$1") + "\"";
        }
        #endregion

        #region Manejadores de eventos
        private void StartbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // bEnableEvents is cleared for the whole run and restored in finally. Because
                // Application.DoEvents is called during the run, this prevents a second click from
                // starting a nested run.
                if (bEnableEvents)
                {
                    bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    StartbarButtonItem.Enabled = false;

                    DateTime _start, _end;
                    MessageToSplash("Cargando", "Iniciando el proceso.");
                    Int32 year = Convert.ToInt16(YearBarEditItem.Value);
                    // Index 0 is the blank entry, which selects the whole year; otherwise the
                    // index equals the month number. For example, February of a leap year gives
                    // day 1 to day 29.
                    Int32 month = MonthBarEditItem.SelectedIndex;
                    if (month != 0)
                    {
                        _start = new DateTime(year, month, 1);
                        _end = new DateTime(year, month, DateTime.DaysInMonth(year, month));
                    }
                    else
                    {
                        _start = new DateTime(year, 1, 1);
                        _end = new DateTime(year, 12, DateTime.DaysInMonth(year, 12));
                    }

                    // Must run first, because every later step addresses rows by their day offset
                    // in this table.
                    CreateTable(_start, _end);

                    bool hasFullDay = CargarDiario(_start, _end, 0);//0: Emitidos
                    bool hasFullDayR = CargarDiario(_start, _end, 1);//1: Recibidos

                    // Only days still missing from the daily summary go through the metadata
                    // query, and the summary is then reloaded to fill them.
                    if (!hasFullDay)
                    {
                        runMetadatos(_start, 0);
                        CargarDiario(_start, _end, 0);
                    }
                    
                    if(!hasFullDayR)
                    {
                        runMetadatos(_start, 1);
                        CargarDiario(_start, _end, 1);
                    }

                    // Local counts are loaded after the SAT counts because GenerateRanges compares
                    // the two.
                    CountCfdiOfBD(_start, _end, 0);
                    CountCfdiOfBD(_start, _end, 1);

                    List<DateTime[]> _FechasEmitidos = GenerateRanges(0);
                    List<DateTime[]> _FechasRecibidos = GenerateRanges(1);

                    // The moments around sending the requests are passed to the report as its time
                    // window.
                    DateTime dtIni = DateTime.Now;
                    EnvioSolicitudes(_FechasEmitidos, 0);//Emitidos
                    EnvioSolicitudes(_FechasRecibidos, 1);//Recibidos
                    DateTime dtFin = DateTime.Now;

                    perfomMonitor();
                    showReport(dtIni, dtFin);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"StartbarButtonItem_ItemClick: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            finally
            {
                bEnableEvents = true;
                this.Cursor = Cursors.Default;
                CloseSplash();
                StartbarButtonItem.Enabled = true;
            }
        }

        /// <summary>
        /// Defaults the filters to the current year and month and closes the form if the company
        /// lacks web-service analysis access. A missing company configuration only shows a message,
        /// and the form stays open.
        /// </summary>
        private void xANC640010_Load(object sender, EventArgs e)
        {
            try
            {
                YearBarEditItem.EditValue = DateTime.Now.Year;
                MonthBarEditItem.SelectedIndex = DateTime.Now.Month;
                FormNameBarStaticItem.Caption = Name;

                CLS_CompaniaBAL _Compania = new CLS_CompaniaBAL();
                CLS_CompaniaInfo compania = _Compania.GetCompaniaInfo();

                if (compania == null)
                {
                    throw new Exception("Falta configurar los datos de la empresa");
                }

                if (!AuditaNET.Classes.CLS_RequestService.CanUseAnalysisByWS(compania.Rfc))
                {
                    MessageBox.Show("No tiene acceso a las opciones de análisis de metadatos por WS\nContacte con soporte técnico.", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    this.Close();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show($"xANC640010_Load: {ex.Message}", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
        }
        #endregion
    }
}
