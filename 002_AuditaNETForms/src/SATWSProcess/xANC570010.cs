/*
 * Compares, day by day, the CFDI counts reported by the SAT daily summary with the counts stored
 * in the gMaestrasat table, then sends download requests for the days that differ. The Start
 * handler builds an in-memory DataTable with one row per day of the chosen month or year and binds
 * it to bandedGridView1. CargarDiario fills the SAT counts, runMetadatos runs single-day metadata
 * downloads for days still lacking them, and CountCfdiOfBD fills the database counts.
 * GenerateRanges groups the mismatched days into date ranges capped by the per-request limit, and
 * EnvioSolicitudes opens one request form per range before a separate process is started and the
 * report form is shown. Every step finds its row by the day offset from the range start, so the
 * table must stay one row per day in date order.
 */
using AuditaNET.Classes;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATWSProcess
{
    public class xANC570010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Created lazily by MessageToSplash and disposed and set back to null by CloseSplash, so
        /// each step can open its own wait form and the next call builds a fresh manager.
        /// </summary>
        SplashScreenManager splashScreen = null;

        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.BarButtonItem StartbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        /// <summary>
        /// Maximum running CFDI count per request, read by GenerateRanges; the designer limits it
        /// to 1000 through 200000 with 10000 as the default.
        /// </summary>
        private DevExpress.XtraEditors.SpinEdit ComprobantesspinEdit;
        /// <summary>
        /// Index 0 is an empty entry that the Start handler treats as the whole year; indexes 1 to
        /// 12 are used directly as month numbers.
        /// </summary>
        internal DevExpress.XtraEditors.ComboBoxEdit MonthBarEditItem;
        /// <summary>
        /// Limited by the designer to 2000 through 2100.
        /// </summary>
        internal DevExpress.XtraEditors.SpinEdit YearBarEditItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraGrid.GridControl ComprobantesgridControl;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridView bandedGridView1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn FechagridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn SATEgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn BDEgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn EstadogridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn SATRgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn BDRgridColumn;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand4;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand3;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand2;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand1;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand5;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn1;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand6;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn2;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn3;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand7;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn5;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn6;
        private DevExpress.XtraGrid.Views.BandedGrid.GridBand gridBand8;
        private DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn bandedGridColumn4;

        public xANC570010()
        {
            InitializeComponent();
        }

        #region methods
        /// <summary>
        /// Row index equals the day offset from _start, e.g. for March 1 to 31 the row for March 5
        /// is index 4; every other method relies on this mapping. Count columns stay DBNull until
        /// filled, which is what the later "is null" filters look for. Failures are rethrown with
        /// the method name prefixed, and the wait form is closed either way.
        /// </summary>
        private void CreateTable(DateTime _start, DateTime _end)
        {
            try
            {
                MessageToSplash("Cargando", "Cargando el rango de fechas");

                // Declarando DataTable Padre
                DataTable dt = new DataTable();
                dt.Columns.Add("Fecha", typeof(DateTime));
                // Counts are stored as Int32. GenerateRanges reads them back with Convert.ToInt32.
                dt.Columns.Add("SATE", typeof(System.Int32));
                dt.Columns.Add("BDE", typeof(System.Int32));
                dt.Columns.Add("SATR", typeof(System.Int32));
                dt.Columns.Add("BDR", typeof(System.Int32));
                // Estado collects a log of steps, each ending in '|'; it starts as DBNull, whose
                // ToString is empty, so the first append in updateTableEstado starts from an empty
                // string.
                dt.Columns.Add("Estado", typeof(string));

                // Llenando Tabla en Memoria
                for (; _start <= _end; _start = _start.AddDays(1))
                {
                    DataRow newRow = dt.NewRow();
                    newRow["Fecha"] = _start;
                    dt.Rows.Add(newRow);
                }

                ComprobantesgridControl.DataSource = dt;
                // Everything runs on the UI thread, so DoEvents lets the grid repaint between
                // steps.
                System.Windows.Forms.Application.DoEvents();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CreateTable: {0}", ex.Message));
            }
            finally
            {
                CloseSplash();
            }
        }
        /// <summary>
        /// Writes value into column on the row at data index id (the day offset) and focuses that
        /// row so the grid scrolls to the day being updated.
        /// </summary>
        private void updateTable(int id, string column, string value)
        {
            int rowHandle = bandedGridView1.GetRowHandle(id);
            bandedGridView1.FocusedRowHandle = rowHandle; bandedGridView1.SetRowCellValue(rowHandle, column, value);
            System.Windows.Forms.Application.DoEvents();
        }
        /// <summary>
        /// Appends value plus '|' to the row's existing Estado text, e.g. "" becomes "Analisis
        /// Metadatos Emitidos|".
        /// </summary>
        private void updateTableEstado(int id, string value)
        {
            int rowHandle = bandedGridView1.GetRowHandle(id);
            bandedGridView1.FocusedRowHandle = rowHandle;
            string valor = bandedGridView1.GetRowCellValue(rowHandle, "Estado").ToString();
            bandedGridView1.SetRowCellValue(rowHandle, "Estado", string.Format("{0}{1}|", valor, value));
            System.Windows.Forms.Application.DoEvents();
        }
        /// <summary>
        /// Reuses the current wait form when one is visible and only changes its texts, so
        /// consecutive steps update one form instead of opening several.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splashScreen == null)
            {
                splashScreen = new SplashScreenManager
                    (
                        this, typeof(WaitForm1), false, false
                    );
            }

            if (!splashScreen.IsSplashFormVisible)
            {
                splashScreen.ShowWaitForm();
            }

            splashScreen.SetWaitFormCaption(_caption);
            splashScreen.SetWaitFormDescription(_description);
        }
        /// <summary>
        /// Does nothing when no manager exists, so every finally block can call it unconditionally.
        /// </summary>
        private void CloseSplash()
        {
            if (splashScreen != null)
            {
                if (splashScreen.IsSplashFormVisible)
                {
                    splashScreen.CloseWaitForm();
                }
                splashScreen.Dispose();
                splashScreen = null;
            }
        }

        /// <summary>
        /// Fills SATE when tipo is 0 and SATR otherwise, and returns true only when the summary
        /// holds as many entries as the range has days. For _start March 1, an entry dated March 3
        /// lands in row 2. A null response returns false, which makes the Start handler run the
        /// metadata pass. Entries that share a date still add to Count.
        /// </summary>
        private bool CargarDiario(DateTime _start, DateTime _end, int tipo)
        {
            try
            {
                MessageToSplash("Comprobantes SAT", "Revisando la relación de CFDI Diario.");
                CLS_SatCfdiDiario_BAL CfdiDiario = new CLS_SatCfdiDiario_BAL();
                // tipo 0 is sent as the Invoice value and any other tipo as the Received value.
                List<CLS_SatCfdiDiarioInfo> Response = CfdiDiario.GetEntityObjectByRankType(_start, _end, (tipo == 0 ? (int)SatCFDITypeEnum.Invoice : (int)SatCFDITypeEnum.Received));
                string column = (tipo == 0 ? "SATE" : "SATR");
                if (Response != null)
                {
                    foreach (CLS_SatCfdiDiarioInfo item in Response)
                    {
                        int id = item.Fecha.Subtract(_start).Days;
                        updateTable(id, column, item.Cantidad.ToString());
                    }

                    return Response.Count == (_end.Subtract(_start).Days + 1);
                }
                return false;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargarDiario: {0}", ex.Message));
            }
            finally
            {
                CloseSplash();
            }
        }
        /// <summary>
        /// Runs over the days whose SAT count for this type is still null. With tipo 0, a day whose
        /// received count is also null gets MetaDataTipo 2, which downloads both types for that
        /// day; with tipo 1, a day whose emitted count is null gets -1, and performMetadataDownload
        /// returns without a download. Each processed day gets a status entry in Estado.
        /// </summary>
        private void runMetadatos(DateTime _InitialDate, int tipo)
        {
            try
            {
                string filter = tipo == 0 ? "SATE is null" : "SATR is null";
                MessageToSplash("Consulta por Metadatos", "Consultando fechas restantes.");
                // Select runs on a copy of the bound table, so these rows are snapshots; writes go
                // back through the grid by day offset.
                DataRow[] Array = ((DataView)bandedGridView1.DataSource).ToTable().Select(filter);

                int i = 1;
                foreach (var row in Array)
                {
                    DateTime dBuscar = Convert.ToDateTime(row["Fecha"]);
                    int id = dBuscar.Subtract(_InitialDate).Days;
                    int MetaDataTipo = tipo;
                    bandedGridView1.SelectRow(id);

                    if (tipo == 0 && string.IsNullOrEmpty(row["SATR"].ToString()))
                    {
                        MetaDataTipo = 2;
                    }
                    else if (tipo == 1 && string.IsNullOrEmpty(row["SATE"].ToString()))
                    {
                        MetaDataTipo = -1;
                    }

                    updateTableEstado(id, string.Format("Analisis Metadatos {0}", tipo == 0 ? "Emitidos" : "Recibidos"));
                    bandedGridView1.SelectRow(id);

                    // The wait form is closed before the modal download form opens, so it does not
                    // stay on screen during the download.
                    CloseSplash();
                    performMetadataDownload(dBuscar, MetaDataTipo);
                    i++;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("runMetadatos: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Counts stored CFDI per day with NUM_DOC above 0 and a 36-character UUIDSAT, matching the
        /// company RFC as emitter when TipoComprobante is 0 and as receiver otherwise, and writes
        /// them to BDE or BDR. Days without stored CFDI stay null. Throws when the company data or
        /// its RFC is missing.
        /// </summary>
        private void CountCfdiOfBD(DateTime StartDate, DateTime EndDate, int TipoComprobante)
        {
            try
            {
                CLS_CompaniaBAL Compania = new CLS_CompaniaBAL();
                CLS_CompaniaInfo Info = Compania.GetCompaniaInfo();
                if (Info == null) { throw new Exception("Falta configurar los datos de la empresa"); }

                MessageToSplash("CFDI en el sistema.", "Consultando los CFDI ya en el sistema.");
                string tipoComparacion = TipoComprobante == 0 ? "RFCEmisorSAT" : "RFCReceptorSAT";
                string RFCSearchParameter = Info.Rfc;
                // Single quotes are doubled because the RFC is placed inside a quoted literal in
                // the query text.
                RFCSearchParameter = string.IsNullOrEmpty(RFCSearchParameter) ? throw new Exception("RFC Compania no configurada.") : RFCSearchParameter.Replace("'", "''");

                // Dates are sent as yyyy-MM-dd and BETWEEN includes both ends, so the query covers
                // the same days as the table.
                DataTable response = SqlHelper.ExecuteDatatable
                    (
                        string.Format
                        (
                            "select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as Cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}' and '{1}' and {2}='{3}' and LEN(UUIDSAT) = 36 group by (Convert(date,FechaFacturacionSAT)) order by fecha", StartDate.ToString("yyyy-MM-dd"), EndDate.ToString("yyyy-MM-dd"), tipoComparacion, RFCSearchParameter
                        ),
                        LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString
                    );

                string column = TipoComprobante == 0 ? "BDE" : "BDR";
                if (response != null && response.Rows.Count > 0)
                {
                    foreach (DataRow row in response.Rows)
                    {
                        DateTime dBuscar = Convert.ToDateTime(row["Fecha"]);
                        int id = dBuscar.Subtract(StartDate).Days;

                        updateTable(id, column, row["Cantidad"].ToString());
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CountCfdiOfBD: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Walks the days where the database count is null or differs from the SAT count, in date
        /// order, summing SAT counts (null counts as 0). A range closes at the previous day when a
        /// gap of more than one day appears, or at the current day once the sum reaches the limit.
        /// With limit 10000 and pending days Mar 1 (4000), Mar 2 (7000), Mar 5 (100): Mar 2 brings
        /// the sum to 11000 and closes [Mar 1, Mar 2], then Mar 5 forms [Mar 5, Mar 5]. Returns
        /// null when no day is pending.
        /// </summary>
        private List<DateTime[]> GenerateRanges(int tipo)
        {
            try
            {
                // Definiendo parametros
                string column = tipo == 0 ? "SATE" : "SATR";
                string column2 = tipo == 0 ? "BDE" : "BDR";

                // Recuperando Arreglo
                DataRow[] filasPendientes = ((DataView)bandedGridView1.DataSource).ToTable().Select(string.Format("{0} is null or {1} <> {0}", column2, column), "Fecha");
                int iMaxSolicitud = (int)ComprobantesspinEdit.Value;

                // Generando nuevos Rangos
                List<DateTime[]> dateRanges = new List<DateTime[]>();
                if (filasPendientes.Length > 0)
                {
                    int i = 0;
                    DateTime dI = DateTime.MinValue, dF = DateTime.MinValue, dTemp1 = DateTime.MinValue, dEvaluar = DateTime.MinValue;
                    foreach (DataRow row in filasPendientes)
                    {
                        dEvaluar = Convert.ToDateTime(row["Fecha"]);
                        dI = (dI == DateTime.MinValue) ? dEvaluar : dI;
                        dTemp1 = (dTemp1 == DateTime.MinValue) ? dEvaluar : dTemp1;

                        i += (!string.IsNullOrEmpty(row[column].ToString())) ? Convert.ToInt32(row[column]) : 0;

                        // A new range after a gap restarts the sum with this day's count only; the
                        // limit is not checked for this day in the same pass.
                        if (dEvaluar.Subtract(dTemp1).Days > 1)
                        {
                            dF = dTemp1;
                            dateRanges.Add(new DateTime[] { dI, dF });
                            dI = dEvaluar;
                            i = (!string.IsNullOrEmpty(row[column].ToString())) ? Convert.ToInt32(row[column]) : 0;
                        }
                        else if (i >= iMaxSolicitud)
                        {
                            dF = dEvaluar;
                            dateRanges.Add(new DateTime[] { dI, dF });
                            // Resetting dEvaluar makes dTemp1 MinValue below, so the next pending
                            // day seeds both dI and dTemp1 afresh instead of being measured as a
                            // gap.
                            dI = dF = DateTime.MinValue; i = 0; dEvaluar = DateTime.MinValue;
                        }

                        dTemp1 = dEvaluar;
                    }

                    // A range still open after the loop ends at the last pending day.
                    if (dI != DateTime.MinValue)
                    {
                        dF = Convert.ToDateTime(filasPendientes.Last()["Fecha"]);
                        dateRanges.Add(new DateTime[] { dI, dF });
                    }

                    return dateRanges;
                }
                else { return null; }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GenerateRanges: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Opens one modal request per range in list order; a null list sends nothing.
        /// </summary>
        private void EnvioSolicitudes(List<DateTime[]> dates, int tipo)
        {
            try
            {
                if (dates != null)
                {
                    foreach (DateTime[] date in dates)
                    {
                        performEnvioSolicitud(date, tipo);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("EnvioSolicitudes: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Receives the times that bracket the request sending, not the day range, along with a
        /// copy of the grid's table; this form stays hidden until the report dialog closes.
        /// </summary>
        private void showReport(DateTime _start, DateTime _end)
        {
            try
            {
                CloseSplash();
                xANC580010 _frmView = new xANC580010();
                _frmView.DateStart = _start;
                _frmView.DateEnd = _end;
                _frmView.Datos = ((DataView)bandedGridView1.DataSource).ToTable();
                Hide();
                _frmView.ShowDialog();
                Show();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("showReport: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Passes six strings: range start, range end, the type, and three "0" entries, then shows
        /// the request form modally with IsAuto and dontOpenMonitor set and disposes it once it
        /// closes.
        /// </summary>
        private void performEnvioSolicitud(DateTime[] _dateRange, int TipoComprobante)
        {
            List<string> sendToForm = new List<string>();
            // DateTime.ToString here uses the current culture's default format.
            sendToForm.Add(_dateRange[0].ToString());
            sendToForm.Add(_dateRange[1].ToString());
            sendToForm.Add(TipoComprobante.ToString());
            sendToForm.Add("0");
            sendToForm.Add("0");
            sendToForm.Add("0");

            xANC340010 EnvioSolicitud = new xANC340010();

            if (sendToForm != null && sendToForm.Count > 0)
            {
                EnvioSolicitud.IsAuto = true;
                EnvioSolicitud.dontOpenMonitor = true;
                EnvioSolicitud.ParameterList = sendToForm;
                EnvioSolicitud.ShowDialog();
            }
            EnvioSolicitud.Dispose();
        }
        /// <summary>
        /// Replaces the shared static CLS_SATProcess.CurrentSettings with a single-day range before
        /// showing the form: type 0 saves emitted CFDI, 1 saves received, and 2 saves both; -1
        /// returns before anything changes. CLS_SATProcess.IsAutoImport is left true after the form
        /// closes.
        /// </summary>
        private void performMetadataDownload(DateTime _dateDownload, int TipoComprante)
        {
            try
            {
                if (TipoComprante == -1) { return; }
                xANC400010 FormGEN = new xANC400010();
                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();

                CLS_SATProcess.CurrentSettings.InitialDate = _dateDownload;
                CLS_SATProcess.CurrentSettings.FinalDate = _dateDownload;
                CLS_SATProcess.CurrentSettings.SaveInvoice = (TipoComprante == 0 ? true : false);
                CLS_SATProcess.CurrentSettings.SaveReceived = (TipoComprante == 1 ? true : false);
                CLS_SATProcess.CFDITypeSelected = null;

                if (TipoComprante == 2)
                {
                    CLS_SATProcess.CurrentSettings.SaveInvoice = true;
                    CLS_SATProcess.CurrentSettings.SaveReceived = true;
                }

                FormGEN.IsAuto = true;
                CLS_SATProcess.IsAutoImport = true;
                FormGEN.ShowDialog();
                FormGEN.Dispose();
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("performMetadataDownload: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Starts AuditaNET.exe from the startup folder in a hidden window with the current user's
        /// login and password, "ANCN", 1 and 1 as arguments, and does not wait for it; disposing
        /// the Process object only releases its handle.
        /// </summary>
        private void perfomMonitor()
        {
            string tipoProceso = "ANCN";
            Process proc = new Process();
            proc.StartInfo.FileName = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "AuditaNET.exe");
            String Args = string.Format("{0} {1} {2} {3} {4}", LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password, tipoProceso, 1, 1);
            proc.StartInfo.Arguments = Args;
            proc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
            proc.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            proc.Start();
            proc.Dispose();
        }

        #endregion
        #region eventos
        /// <summary>
        /// bEnableEvents and the disabled button keep a second click from starting another run
        /// while this one pumps messages through DoEvents. Steps run in a fixed order: table, SAT
        /// counts, metadata passes with reloads, database counts, ranges, requests, then the
        /// separate process and the report. The finally block restores the flag, the cursor and the
        /// button even after an error.
        /// </summary>
        private void StartbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    bEnableEvents = false;

                    Cursor = Cursors.WaitCursor;

                    StartbarButtonItem.Enabled = false;

                    MessageToSplash("Cargando", "Iniciando el proceso.");

                    // Convert.ToInt16 is applied to the spin editor's decimal value, which the
                    // designer limits to 2000 through 2100.
                    int year = Convert.ToInt16(YearBarEditItem.Value);
                    int month = MonthBarEditItem.SelectedIndex;
                    DateTime _start, _end;
                    // Month 0, the empty entry, selects January 1 through December 31 of the year.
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

                    CreateTable(_start, _end);

                    bool sateR = (CargarDiario(_start, _end, (int)SatCFDITypeEnum.Invoice));
                    bool satrR = (CargarDiario(_start, _end, (int)SatCFDITypeEnum.Received));

                    if (!sateR)
                    {
                        // Resolver busqueda de metadatos
                        runMetadatos(_start, (int)SatCFDITypeEnum.Invoice);

                        //Cargar nuevos valores del diario
                        CargarDiario(_start, _end, (int)SatCFDITypeEnum.Invoice);
                        // The received counts are reloaded too, because type 2 downloads in the
                        // emitted pass may have filled days for received CFDI.
                        satrR = (CargarDiario(_start, _end, (int)SatCFDITypeEnum.Received));

                    }

                    if (!satrR)
                    {
                        // Resolver busqueda de metadatos
                        runMetadatos(_start, (int)SatCFDITypeEnum.Received);

                        //Cargar nuevos valores del diario
                        CargarDiario(_start, _end, (int)SatCFDITypeEnum.Received);
                    }

                    CountCfdiOfBD(_start, _end, (int)SatCFDITypeEnum.Invoice);
                    CountCfdiOfBD(_start, _end, (int)SatCFDITypeEnum.Received);

                    List<DateTime[]> emisor = GenerateRanges((int)SatCFDITypeEnum.Invoice);
                    List<DateTime[]> receptor = GenerateRanges((int)SatCFDITypeEnum.Received);

                    // TimeStart and TimeEnd bracket only the request sending and become the
                    // report's date window.
                    DateTime TimeStart = DateTime.Now;

                    EnvioSolicitudes(emisor, (int)SatCFDITypeEnum.Invoice);
                    EnvioSolicitudes(receptor, (int)SatCFDITypeEnum.Received);

                    DateTime TimeEnd = DateTime.Now;
                    perfomMonitor();

                    showReport(TimeStart, TimeEnd);
                }
            }
            catch (Exception ex)
            {
                // Every step rethrows with its method name prefixed, so a failure shows as one
                // chained message such as "StartbarButtonItem_ItemClick: CargarDiario: ...".
                MessageBox.Show(string.Format("StartbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
                Cursor = Cursors.Default;
                CloseSplash();

                StartbarButtonItem.Enabled = true;
            }
        }
        /// <summary>
        /// Defaults the year to the current year and the month index to the current month, which
        /// matches the list because index 0 is the empty entry.
        /// </summary>
        private void xANC570010_Load(object sender, EventArgs e)
        {
            try
            {
                YearBarEditItem.EditValue = DateTime.Now.Year;
                MonthBarEditItem.SelectedIndex = DateTime.Now.Month;
                FormNameBarStaticItem.Caption = this.Name;
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("xANC570010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        #endregion

        #region designer
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The view's visible columns bind by FieldName to Fecha, SATE, SATR, BDE, BDR and Estado,
        /// so renaming a column in CreateTable requires the same change here. The Estado captions
        /// and the methods that search for columns use these same names.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC570010));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.StartbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.ComprobantesspinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.MonthBarEditItem = new DevExpress.XtraEditors.ComboBoxEdit();
            this.YearBarEditItem = new DevExpress.XtraEditors.SpinEdit();
            this.ComprobantesgridControl = new DevExpress.XtraGrid.GridControl();
            this.bandedGridView1 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridView();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.FechagridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.SATEgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.BDEgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.EstadogridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.SATRgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.BDRgridColumn = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.gridBand4 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand3 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand2 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand1 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.bandedGridColumn1 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.bandedGridColumn2 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.bandedGridColumn3 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.bandedGridColumn4 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.bandedGridColumn5 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.bandedGridColumn6 = new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn();
            this.gridBand5 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand6 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand7 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            this.gridBand8 = new DevExpress.XtraGrid.Views.BandedGrid.GridBand();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesspinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthBarEditItem.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.YearBarEditItem.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesgridControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bandedGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.StartbarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(789, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(789, 437);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.StartbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Proceso";
            // 
            // StartbarButtonItem
            // 
            this.StartbarButtonItem.Caption = "Iniciar";
            this.StartbarButtonItem.Id = 9;
            this.StartbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.StartbarButtonItem.Name = "StartbarButtonItem";
            toolTipTitleItem1.Text = "Iniciar";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Inicia los procesos para el envio de las solicitudes.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.StartbarButtonItem.SuperTip = superToolTip1;
            this.StartbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.StartbarButtonItem_ItemClick);
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.ComprobantesspinEdit);
            this.layoutControl1.Controls.Add(this.MonthBarEditItem);
            this.layoutControl1.Controls.Add(this.YearBarEditItem);
            this.layoutControl1.Controls.Add(this.ComprobantesgridControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(577, 159, 650, 400);
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(789, 437);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // ComprobantesspinEdit
            // 
            this.ComprobantesspinEdit.EditValue = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.ComprobantesspinEdit.Location = new System.Drawing.Point(476, 12);
            this.ComprobantesspinEdit.MenuManager = this.RibbonControl;
            this.ComprobantesspinEdit.Name = "ComprobantesspinEdit";
            this.ComprobantesspinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ComprobantesspinEdit.Properties.MaxValue = new decimal(new int[] {
            200000,
            0,
            0,
            0});
            this.ComprobantesspinEdit.Properties.MinValue = new decimal(new int[] {
            1000,
            0,
            0,
            0});
            this.ComprobantesspinEdit.Size = new System.Drawing.Size(87, 20);
            this.ComprobantesspinEdit.StyleController = this.layoutControl1;
            this.ComprobantesspinEdit.TabIndex = 19;
            // 
            // MonthBarEditItem
            // 
            this.MonthBarEditItem.Location = new System.Drawing.Point(282, 12);
            this.MonthBarEditItem.Name = "MonthBarEditItem";
            this.MonthBarEditItem.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MonthBarEditItem.Properties.Items.AddRange(new object[] {
            "",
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
            this.MonthBarEditItem.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MonthBarEditItem.Size = new System.Drawing.Size(103, 20);
            this.MonthBarEditItem.StyleController = this.layoutControl1;
            this.MonthBarEditItem.TabIndex = 18;
            // 
            // YearBarEditItem
            // 
            this.YearBarEditItem.EditValue = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            this.YearBarEditItem.Location = new System.Drawing.Point(99, 12);
            this.YearBarEditItem.Name = "YearBarEditItem";
            this.YearBarEditItem.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.YearBarEditItem.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.YearBarEditItem.Properties.EditFormat.FormatType = DevExpress.Utils.FormatType.Numeric;
            this.YearBarEditItem.Properties.IsFloatValue = false;
            this.YearBarEditItem.Properties.Mask.EditMask = "N00";
            this.YearBarEditItem.Properties.MaxLength = 4;
            this.YearBarEditItem.Properties.MaxValue = new decimal(new int[] {
            2100,
            0,
            0,
            0});
            this.YearBarEditItem.Properties.MinValue = new decimal(new int[] {
            2000,
            0,
            0,
            0});
            this.YearBarEditItem.Size = new System.Drawing.Size(92, 20);
            this.YearBarEditItem.StyleController = this.layoutControl1;
            this.YearBarEditItem.TabIndex = 17;
            // 
            // ComprobantesgridControl
            // 
            this.ComprobantesgridControl.Location = new System.Drawing.Point(12, 36);
            this.ComprobantesgridControl.MainView = this.bandedGridView1;
            this.ComprobantesgridControl.MenuManager = this.RibbonControl;
            this.ComprobantesgridControl.Name = "ComprobantesgridControl";
            this.ComprobantesgridControl.Size = new System.Drawing.Size(765, 389);
            this.ComprobantesgridControl.TabIndex = 4;
            this.ComprobantesgridControl.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.bandedGridView1});
            // 
            // bandedGridView1
            // 
            this.bandedGridView1.Bands.AddRange(new DevExpress.XtraGrid.Views.BandedGrid.GridBand[] {
            this.gridBand5,
            this.gridBand6,
            this.gridBand7,
            this.gridBand8});
            this.bandedGridView1.Columns.AddRange(new DevExpress.XtraGrid.Views.BandedGrid.BandedGridColumn[] {
            this.bandedGridColumn1,
            this.bandedGridColumn2,
            this.bandedGridColumn3,
            this.bandedGridColumn4,
            this.bandedGridColumn5,
            this.bandedGridColumn6});
            this.bandedGridView1.GridControl = this.ComprobantesgridControl;
            this.bandedGridView1.Name = "bandedGridView1";
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem4,
            this.layoutControlItem3,
            this.layoutControlItem2,
            this.emptySpaceItem1});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(789, 437);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.ComprobantesgridControl;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(769, 393);
            this.layoutControlItem1.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem1.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.YearBarEditItem;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(183, 24);
            this.layoutControlItem4.Text = "Año: ";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(84, 13);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.MonthBarEditItem;
            this.layoutControlItem3.Location = new System.Drawing.Point(183, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(194, 24);
            this.layoutControlItem3.Text = "Mes: ";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(84, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.ComprobantesspinEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(377, 0);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(178, 24);
            this.layoutControlItem2.Text = "CFDI por solicitud";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(84, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(555, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(214, 24);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // FechagridColumn
            // 
            this.FechagridColumn.Caption = "Fecha";
            this.FechagridColumn.FieldName = "Fecha";
            this.FechagridColumn.Name = "FechagridColumn";
            this.FechagridColumn.OptionsColumn.AllowEdit = false;
            this.FechagridColumn.OptionsColumn.ReadOnly = true;
            this.FechagridColumn.Visible = true;
            // 
            // SATEgridColumn
            // 
            this.SATEgridColumn.Caption = "Emitidos";
            this.SATEgridColumn.FieldName = "SATE";
            this.SATEgridColumn.Name = "SATEgridColumn";
            this.SATEgridColumn.OptionsColumn.AllowEdit = false;
            this.SATEgridColumn.OptionsColumn.ReadOnly = true;
            this.SATEgridColumn.Visible = true;
            // 
            // BDEgridColumn
            // 
            this.BDEgridColumn.Caption = "Emitidos";
            this.BDEgridColumn.FieldName = "BDE";
            this.BDEgridColumn.Name = "BDEgridColumn";
            this.BDEgridColumn.OptionsColumn.AllowEdit = false;
            this.BDEgridColumn.OptionsColumn.ReadOnly = true;
            this.BDEgridColumn.Visible = true;
            // 
            // EstadogridColumn
            // 
            this.EstadogridColumn.Caption = "Estado";
            this.EstadogridColumn.FieldName = "Estado";
            this.EstadogridColumn.Name = "EstadogridColumn";
            this.EstadogridColumn.OptionsColumn.AllowEdit = false;
            this.EstadogridColumn.OptionsColumn.ReadOnly = true;
            this.EstadogridColumn.Visible = true;
            // 
            // SATRgridColumn
            // 
            this.SATRgridColumn.Caption = "Recibidos";
            this.SATRgridColumn.FieldName = "SATR";
            this.SATRgridColumn.Name = "SATRgridColumn";
            this.SATRgridColumn.Visible = true;
            // 
            // BDRgridColumn
            // 
            this.BDRgridColumn.Caption = "Recibidos";
            this.BDRgridColumn.FieldName = "BDR";
            this.BDRgridColumn.Name = "BDRgridColumn";
            this.BDRgridColumn.Visible = true;
            // 
            // gridBand4
            // 
            this.gridBand4.Columns.Add(this.EstadogridColumn);
            this.gridBand4.Name = "gridBand4";
            this.gridBand4.VisibleIndex = -1;
            this.gridBand4.Width = 75;
            // 
            // gridBand3
            // 
            this.gridBand3.AppearanceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.gridBand3.AppearanceHeader.Options.UseFont = true;
            this.gridBand3.Caption = "BD";
            this.gridBand3.Columns.Add(this.BDEgridColumn);
            this.gridBand3.Columns.Add(this.BDRgridColumn);
            this.gridBand3.Name = "gridBand3";
            this.gridBand3.VisibleIndex = -1;
            this.gridBand3.Width = 150;
            // 
            // gridBand2
            // 
            this.gridBand2.AppearanceHeader.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold);
            this.gridBand2.AppearanceHeader.Options.UseFont = true;
            this.gridBand2.Caption = "SAT";
            this.gridBand2.Columns.Add(this.SATEgridColumn);
            this.gridBand2.Columns.Add(this.SATRgridColumn);
            this.gridBand2.Name = "gridBand2";
            this.gridBand2.VisibleIndex = -1;
            this.gridBand2.Width = 150;
            // 
            // gridBand1
            // 
            this.gridBand1.Columns.Add(this.FechagridColumn);
            this.gridBand1.Name = "gridBand1";
            this.gridBand1.VisibleIndex = -1;
            this.gridBand1.Width = 75;
            // 
            // bandedGridColumn1
            // 
            this.bandedGridColumn1.Caption = "Fecha";
            this.bandedGridColumn1.FieldName = "Fecha";
            this.bandedGridColumn1.Name = "bandedGridColumn1";
            this.bandedGridColumn1.Visible = true;
            // 
            // bandedGridColumn2
            // 
            this.bandedGridColumn2.Caption = "Emitidos";
            this.bandedGridColumn2.FieldName = "SATE";
            this.bandedGridColumn2.Name = "bandedGridColumn2";
            this.bandedGridColumn2.Visible = true;
            // 
            // bandedGridColumn3
            // 
            this.bandedGridColumn3.Caption = "Recibidos";
            this.bandedGridColumn3.FieldName = "SATR";
            this.bandedGridColumn3.Name = "bandedGridColumn3";
            this.bandedGridColumn3.Visible = true;
            // 
            // bandedGridColumn4
            // 
            this.bandedGridColumn4.Caption = "Estado";
            this.bandedGridColumn4.FieldName = "Estado";
            this.bandedGridColumn4.Name = "bandedGridColumn4";
            this.bandedGridColumn4.Visible = true;
            // 
            // bandedGridColumn5
            // 
            this.bandedGridColumn5.Caption = "Emitidos";
            this.bandedGridColumn5.FieldName = "BDE";
            this.bandedGridColumn5.Name = "bandedGridColumn5";
            this.bandedGridColumn5.Visible = true;
            // 
            // bandedGridColumn6
            // 
            this.bandedGridColumn6.Caption = "Recibidos";
            this.bandedGridColumn6.FieldName = "BDR";
            this.bandedGridColumn6.Name = "bandedGridColumn6";
            this.bandedGridColumn6.Visible = true;
            // 
            // gridBand5
            // 
            this.gridBand5.Columns.Add(this.bandedGridColumn1);
            this.gridBand5.Name = "gridBand5";
            this.gridBand5.VisibleIndex = 0;
            this.gridBand5.Width = 75;
            // 
            // gridBand6
            // 
            this.gridBand6.Caption = "SAT";
            this.gridBand6.Columns.Add(this.bandedGridColumn2);
            this.gridBand6.Columns.Add(this.bandedGridColumn3);
            this.gridBand6.Name = "gridBand6";
            this.gridBand6.VisibleIndex = 1;
            this.gridBand6.Width = 150;
            // 
            // gridBand7
            // 
            this.gridBand7.Caption = "BD";
            this.gridBand7.Columns.Add(this.bandedGridColumn5);
            this.gridBand7.Columns.Add(this.bandedGridColumn6);
            this.gridBand7.Name = "gridBand7";
            this.gridBand7.VisibleIndex = 2;
            this.gridBand7.Width = 150;
            // 
            // gridBand8
            // 
            this.gridBand8.Columns.Add(this.bandedGridColumn4);
            this.gridBand8.Name = "gridBand8";
            this.gridBand8.VisibleIndex = 3;
            this.gridBand8.Width = 75;
            // 
            // xANC570010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(789, 598);
            this.DescripcionFormulario = "Realiza el envio de solicitudes para los dias que aun no se hallan descargado.";
            this.FechaCreacionFormulario = new System.DateTime(2019, 5, 23, 10, 41, 25, 0);
            this.KeyPreview = true;
            this.Name = "xANC570010";
            this.ProgramadorAutor = "Programador Ejemplo";
            this.Text = "Envio Automatico de Solicitudes";
            this.Load += new System.EventHandler(this.xANC570010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesspinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthBarEditItem.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.YearBarEditItem.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ComprobantesgridControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bandedGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
