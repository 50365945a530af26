/*
 * Runs a metadata query against the SAT download web service for a date range and saves, for each
 * day, how many emitted or received documents the company has. A click on start calls SendSATWS
 * once per checked type; it sends the request, polls the verification, downloads the first
 * package, renames the zip and passes it to SaveAnalysis. SaveAnalysis loads the zip's .txt files
 * into TablaTemporal and saves one daily count per day through the daily-count business layer.
 * Load checks company and configuration data and, in automatic or server mode, fills the inputs
 * and presses start itself. All of this runs on the UI thread, kept painting only by DoEvents and
 * a wait form.
 */
using AuditaNET.Classes;
using AuditaNET.Forms;
using AuditaNET.Properties;
using AuditaNET.Requester;
using Ionic.Zip;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATProcess
{
    public partial class xANC610010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        public AuditaNET.Controls.ctrlProgress SATProgress;
        /// <summary>
        /// Wait form manager, created on demand by MessageToSplash and set back to null by
        /// CloseSplash.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash;
        /// <summary>
        /// EmitidosCount and RecibidosCount only grow within one form instance, so with both types
        /// checked the total label sums both runs. intentos counts verification attempts and is
        /// reset to zero at the start of each verification.
        /// </summary>
        private int EmitidosCount, RecibidosCount, intentos;
        /// <summary>
        /// Set to false when start is clicked and to true by any failure in SendSATWS; it
        /// suppresses the final success message.
        /// </summary>
        private bool ErrorEnEnvio;
        /// <summary>
        /// Used only in automatic mode to work out the dates put into the two date editors.
        /// </summary>
        private DateTime FechaIni, FechaFin;
        /// <summary>
        /// When set, Load copies the inputs from the shared current settings and presses start, and
        /// no message boxes are shown at the end of the run.
        /// </summary>
        public bool IsServerZero { get; set; }
        public bool IsAuto { get; set; }
        public DateTime Fecha { get; set; }
        /// <summary>
        /// In automatic mode 0 checks emitted only, 1 checks received only and 2 checks both.
        /// </summary>
        public int Tipo { get; set; }
        /// <summary>
        /// Gates the message boxes in Load and the error box in SendSATWS; the success message in
        /// the click handler depends on IsAuto and IsServerZero instead.
        /// </summary>
        public bool showMessages { get; set; }
        /// <summary>
        /// Number of days before the end date at which the automatic range starts.
        /// </summary>
        public int DiasAtras { get; set; }
        /// <summary>
        /// In automatic mode, picks Fecha as the end date when set and today's date when not.
        /// </summary>
        public bool IsMetadato { get; set; }

        /// <summary>
        /// This one table is shared by every file of an analysis. Each analysis starts it empty.
        /// </summary>
        private DataTable TablaTemporal = new DataTable();


        public xANC610010()
        {
            this.InitializeComponent();

            // Shows the form's Name, set by InitializeComponent, in the status bar item.
            this.FormNameBarStaticItem.Caption = this.Name;
        }

        /// <summary>
        /// Creates the wait form manager on first use, shows the wait form if it is hidden and then
        /// updates both texts, so it can be called repeatedly while a step runs.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (this.splash == null)
            {
                this.splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(LORVAVEX.MINETRA.WinForms.WaitForm1), false, false);

            }
            if (!this.splash.IsSplashFormVisible)
            {
                this.splash.ShowWaitForm();
            }
            this.splash.SetWaitFormCaption(_caption);
            this.splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Closes and disposes the manager and clears the field, so the next MessageToSplash builds
        /// a new one. Calling it when no wait form exists does nothing.
        /// </summary>
        private void CloseSplash()
        {
            if (this.splash != null)
            {
                if (this.splash.IsSplashFormVisible)
                {
                    this.splash.CloseWaitForm();
                }
                this.splash.Dispose();
                this.splash = null;
            }
        }

        /// <summary>
        /// Defines the 13 columns that rows from the pipe files are written to by index. No is an
        /// int and FechaEmision a DateTime, so DataTable.Select can compare dates; every other
        /// column is a string.
        /// </summary>
        private void CargarEstructuraTabla()
        {
            this.TablaTemporal.Columns.Add("No", typeof(int));
            this.TablaTemporal.Columns.Add("UUID");
            this.TablaTemporal.Columns.Add("RFCEmisor");
            this.TablaTemporal.Columns.Add("NombreEmisor");
            this.TablaTemporal.Columns.Add("RfcReceptor");
            this.TablaTemporal.Columns.Add("NombreReceptor");
            this.TablaTemporal.Columns.Add("RfcPac");
            this.TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));
            this.TablaTemporal.Columns.Add("FechaCertificacionSat");
            this.TablaTemporal.Columns.Add("Monto");
            this.TablaTemporal.Columns.Add("EfectoComprobante");
            this.TablaTemporal.Columns.Add("Estatus");
            this.TablaTemporal.Columns.Add("FechaCancelacion");
        }

        /// <summary>
        /// Parses one '~' separated metadata file into TablaTemporal and returns that same shared
        /// table, so each call adds to rows already there. The columns are created only on the
        /// first call.
        /// </summary>
        private DataTable FileToTable(string path)
        {

            try
            {
                if (this.TablaTemporal.Columns.Count < 1)
                    this.CargarEstructuraTabla();
                // Rewrites the file so that only CRLF ends a record. Any LF not preceded by CR is
                // removed, so a field that wraps onto a new line is joined back before ReadLine
                // splits the file. A file with LF endings only is read as it is.
                string contenido = File.ReadAllText(path);
                if (contenido.Contains("\r\n"))
                    File.WriteAllText(path, Regex.Replace(contenido, @"(?<!\r)\n", ""));
                using (StreamReader sr = new StreamReader(path))
                {
                DataRow row;
                string line;
                string[] fields;
                // The row counter restarts at 1 on each call, so rows loaded from several files
                // can share the same No.
                int no = 1;

                // The first line is a header and is skipped.
                sr.ReadLine();
                while ((line = sr.ReadLine()) != null)
                {
                    fields = line.Split('~');

                    // Only lines with 11 or 12 fields are kept; any other line, blank ones
                    // included, is skipped. With 11 fields the last column stays DBNull.
                    if (fields.Length == 12 || fields.Length == 11)
                    {
                        row = this.TablaTemporal.NewRow();
                        row[0] = no++;
                        // Each field that is blank after trimming is left as DBNull rather than
                        // stored as an empty string.
                        if (fields[0] != null && !string.IsNullOrEmpty(fields[0].ToString().Trim()))
                            row[1] = fields[0].ToString();
                        if (fields[1] != null && !string.IsNullOrEmpty(fields[1].ToString().Trim()))
                            row[2] = fields[1].ToString();
                        if (fields[2] != null && !string.IsNullOrEmpty(fields[2].ToString().Trim()))
                            row[3] = fields[2].ToString();
                        if (fields[3] != null && !string.IsNullOrEmpty(fields[3].ToString().Trim()))
                            row[4] = fields[3].ToString();
                        if (fields[4] != null && !string.IsNullOrEmpty(fields[4].ToString().Trim()))
                            row[5] = fields[4].ToString();
                        if (fields[5] != null && !string.IsNullOrEmpty(fields[5].ToString().Trim()))
                            row[6] = fields[5].ToString();
                        if (fields[6] != null && !string.IsNullOrEmpty(fields[6].ToString().Trim()))
                            row[7] = fields[6].ToString();
                        // Text that Convert.ToDateTime cannot parse throws here and stops the
                        // whole file, coming back wrapped with the "TextToRow" prefix.
                        if (fields[7] != null && !string.IsNullOrEmpty(fields[7].ToString().Trim()))
                            row[8] = Convert.ToDateTime(fields[7].ToString());
                        if (fields[8] != null && !string.IsNullOrEmpty(fields[8].ToString().Trim()))
                            row[9] = fields[8].ToString();
                        if (fields[9] != null && !string.IsNullOrEmpty(fields[9].ToString().Trim()))
                            row[10] = fields[9].ToString();
                        if (fields[10] != null && !string.IsNullOrEmpty(fields[10].ToString().Trim()))
                            row[11] = fields[10].ToString();
                        if (fields.Length == 12 && fields[11] != null && !string.IsNullOrEmpty(fields[11].ToString().Trim()))
                            row[12] = fields[11].ToString();

                        this.TablaTemporal.Rows.Add(row);
                    }

                }
                }

                return this.TablaTemporal;
            }
            catch (Exception es)
            {
                // Only the message is kept; the original exception and its stack trace are not
                // passed on.
                throw new Exception(string.Format("TextToRow: {0}", es.Message));
            }
        }

        /// <summary>
        /// Saves a zero-count entry for each day of the range, as emitted when that box is checked
        /// and otherwise as received. The pass count matches SaveAnalysis: with both editors at
        /// midnight, a start of day 1 and an end of day 3 run three passes, for days 1, 2 and 3.
        /// </summary>
        public void SaveAnalysisNull(DateTime FechaInicial)
        {
            DateTime FechaInicialRank = Convert.ToDateTime(this.InitialDateEdit.DateTime);
            DateTime FechaInicialRankComparador = new DateTime(FechaInicialRank.Year, FechaInicialRank.Month, FechaInicialRank.Day);
            CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
            CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
            CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
            // One info object is reused, with its date advanced and saved again on every pass.
            CLS_SatCfdiDiarioInfo SatCfdiDiarioInfo = new CLS_SatCfdiDiarioInfo();
            DateTime CurrencyContador = this.InitialDateEdit.DateTime.AddDays(-1);
            while (CurrencyContador < this.FinalDateEdit.DateTime)
            {

                SatCfdiDiarioInfo.Fecha = FechaInicialRankComparador;

                if (this.InvoicesCheckEdit.Checked)
                {
                    SatCfdiDiarioInfo.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                    SatCfdiDiarioInfo.Cantidad = 0;
                    SatCfdiDiarioInfo.MasQuinientos = true;

                    SatCfdiDiarioBAL.Save(SatCfdiDiarioInfo);
                }
                else if (this.ReceivedCheckEdit.Checked)
                {
                    SatCfdiDiarioInfo.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                    SatCfdiDiarioInfo.Cantidad = 0;
                    SatCfdiDiarioInfo.MasQuinientos = true;

                    SatCfdiDiarioBAL.Save(SatCfdiDiarioInfo);
                }

                FechaInicialRankComparador = FechaInicialRankComparador.Date.AddDays(1);
                CurrencyContador = CurrencyContador.Date.AddDays(1);
            }
        }
        /// <summary>
        /// Last step of a run: extracts the downloaded zip next to itself, loads its .txt files
        /// and, for each day from the initial to the final date, counts the matching rows and saves
        /// the count. It is called from ExecDescargarSolicitud once the zip has been renamed.
        /// </summary>
        public void SaveAnalysis(string pathZip, string filename)
        {
            try
            {
                // Step 3 of 3 sets the search bar to 100%.
                this.IncrementProgressGeneral(3, "Finalizado.", 3);
                this.MessageToSplash("Guardando...", "");
                // Cutting the file name out of the zip path leaves its folder, which is where the
                // files are extracted. Replace removes every occurrence of that name in the path.
                string extractPath = pathZip.Replace(filename, "");



                // CreateDirectory does nothing when the folder already exists.
                Directory.CreateDirectory(extractPath);


                List<string> archivosTxt = new List<string>();
                using (ZipFile zip = ZipFile.Read(pathZip))
                {
                    // Files from an earlier run with the same names are overwritten without
                    // asking.
                    zip.ExtractAll(extractPath, ExtractExistingFileAction.OverwriteSilently);
                    foreach (ZipEntry entrada in zip)
                    {
                        // Only .txt entries are loaded, with paths built from the entry names
                        // under the extract folder.
                        if (!entrada.IsDirectory && entrada.FileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase))
                            archivosTxt.Add(Path.Combine(extractPath, entrada.FileName));
                    }
                    zip.Dispose();
                }

                CLS_AnalisisMetadatos objAnalisisMetadatos = new CLS_AnalisisMetadatos("");



                // Every .txt file extracted from this zip is loaded.
                this.TablaTemporal = new DataTable();
                foreach (var currFile in archivosTxt)
                {
                    // The first file with rows becomes the table; each later file is merged into
                    // it. A file with no rows leaves the table empty, so the next file replaces
                    // it.
                    if (this.TablaTemporal == null || this.TablaTemporal.Rows.Count <= 0)
                        this.TablaTemporal = objAnalisisMetadatos.FileToTable(currFile);
                    else
                        this.TablaTemporal.Merge(objAnalisisMetadatos.FileToTable(currFile));
                }

                if (this.TablaTemporal != null && this.TablaTemporal.Rows.Count > 0)
                {
                    for (int jj = 0; jj < this.TablaTemporal.Rows.Count; jj++)
                    {
                        if (!this.IsAuto && !this.IsServerZero && this.TablaTemporal.Rows[jj][1].ToString() == "842C43E3-B875-4C73-B1E3-86A8721D758C")
                        {
                            MessageBox.Show("UUID:" + this.TablaTemporal.Rows[jj][1].ToString() + "    RfcEmisor:" + this.TablaTemporal.Rows[jj][2].ToString()
                                + "     RfcReceptor:" + this.TablaTemporal.Rows[jj][4].ToString() + "     FechaEmision:" + this.TablaTemporal.Rows[jj][7].ToString()
                                 + "    Monto:" + this.TablaTemporal.Rows[jj][9].ToString());
                        }
                    }

                    // The day being handled, starting at midnight of the initial date and moving
                    // forward one day per pass.
                    DateTime FechaInicialRank = Convert.ToDateTime(this.InitialDateEdit.DateTime);
                    DateTime FechaInicialRankComparador = Convert.ToDateTime(new DateTime(FechaInicialRank.Year, FechaInicialRank.Month, FechaInicialRank.Day));
                    // Runs one pass per day. The counter starts one day before the initial date
                    // and stops once it reaches the final date, so with both editors at midnight,
                    // days 1 to 3 give passes at day 0, 1 and 2.
                    for (DateTime currency = this.InitialDateEdit.DateTime.AddDays(-1); currency < this.FinalDateEdit.DateTime; currency = currency.Date.AddDays(1))
                    {
                        // The end of the lookup range is the FechaEmision of the last row in the
                        // table, whatever order the files were merged in.
                        int filaContador = this.TablaTemporal.Rows.Count - 1;
                        DateTime TempFechaActual = Convert.ToDateTime(this.TablaTemporal.Rows[filaContador][7].ToString());// Fecha de la ultima fila de la tabla
                        DateTime TempFechaActualRank = new DateTime(TempFechaActual.Year, TempFechaActual.Month, TempFechaActual.Day);// Rango de fecha para poder comparar

                        // Se obtienen los dias dentro del rango de fecha ingresado
                        List<CLS_SatCfdiDiarioInfo> ListSatCfdiDiario = CLS_SatCfdiDiario_BAL.GetDaysFromRank(FechaInicialRankComparador, TempFechaActualRank);

                        CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL();
                        CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                        // The company RFC read here is what the Select filters compare against.
                        CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
                        if (ListSatCfdiDiario != null && ListSatCfdiDiario.Count > 0)
                        {


                            foreach (CLS_SatCfdiDiarioInfo item in ListSatCfdiDiario)
                            {
                                // Each pass handles only its own day.
                                if (item.Fecha.Date != FechaInicialRankComparador)
                                    continue;

                                // Emitted takes priority: with both boxes checked only the emitted
                                // branch runs. The click handler unchecks emitted before the
                                // received run for that reason.
                                if (this.InvoicesCheckEdit.Checked)
                                {

                                    item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                                    // Counts rows issued by the company from 00:00:00 to 23:59:59
                                    // of that day. The dates are written into the filter as text,
                                    // so the filter depends on how DateTime formats under the
                                    // current culture.
                                    DataRow[] RowsEmitidos = this.TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", item.Fecha, item.Fecha.AddDays(1).AddSeconds(-1), CompaniaInfo.Rfc));
                                    item.Cantidad = RowsEmitidos != null && RowsEmitidos.Length > 0 ? RowsEmitidos.Length : 0;
                                    item.MasQuinientos = true;
                                    EmitidosCount += item.Cantidad;
                                    SatCfdiDiarioBAL.Save(item);
                                    this.InvoicesLabelControl.Text = string.Format("Emitidos: {0}", EmitidosCount);




                                }
                                else if (this.ReceivedCheckEdit.Checked)
                                {

                                    item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                                    // Received counts rows where the company is the receiver but
                                    // not also the issuer, so documents a company issues to itself
                                    // count only as emitted.
                                    DataRow[] RowsRecibidos = this.TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor <>'{2}'", item.Fecha, item.Fecha.AddDays(1).AddSeconds(-1), CompaniaInfo.Rfc));
                                    item.Cantidad = RowsRecibidos != null && RowsRecibidos.Length > 0 ? RowsRecibidos.Length : 0;
                                    item.MasQuinientos = true;
                                    RecibidosCount += item.Cantidad;
                                    SatCfdiDiarioBAL.Save(item);
                                    this.ReceivedLabelControl.Text = string.Format("Recibidos: {0}", RecibidosCount);

                                }
                                // Half a second pause after each saved day, which also holds up
                                // the UI thread.
                                Thread.Sleep(500);
                            }
                        }
                        else
                        {
                            CLS_SatCfdiDiarioInfo sc = new CLS_SatCfdiDiarioInfo();
                            if (this.InvoicesCheckEdit.Checked)
                            {
                                sc.Fecha = FechaInicialRankComparador;
                                sc.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                                sc.Cantidad = 0;
                                sc.MasQuinientos = true;

                                SatCfdiDiarioBAL.Save(sc);
                            }
                            else if (this.ReceivedCheckEdit.Checked)
                            {
                                sc.Fecha = FechaInicialRankComparador;
                                sc.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                                sc.Cantidad = 0;
                                sc.MasQuinientos = true;

                                SatCfdiDiarioBAL.Save(sc);
                            }
                            Thread.Sleep(500);
                        }
                        FechaInicialRankComparador = FechaInicialRankComparador.Date.AddDays(1);// Incrementa indicador fecha inicial
                    }


                }


                // Runs even when no rows were loaded, showing the totals kept from earlier runs.
                this.TotalLabelControl.Text = "Total:" + (EmitidosCount + RecibidosCount);

                this.startbarButtonItem.Enabled = true;
                // The lower bar reaches 100% with the text COMPLETADO.
                this.IncrementProgress(1, "COMPLETADO", 1);

                this.CloseSplash();
            }
            catch (Exception exAS)
            {
                // Wrapped with the method name; ExecDescargarSolicitud adds its own prefix in
                // turn.
                throw new Exception(string.Format("SaveAnalysis: {0}", exAS.Message));
            }
        }

        /// <summary>
        /// Drives the lower bar: the percentage is i over total times 100, so 1 of 1 gives 100.
        /// DoEvents lets the label and bar repaint while the work stays on the UI thread.
        /// </summary>
        private void IncrementProgress(int i, string uuid, int total)
        {
            this.GralProgressBarControl.EditValue = (double)(((double)i) / ((double)total) * 100);
            this.ImportLabelControl.Text = string.Format("Progreso de Importación {0} de {1} [{2}]", i, total, uuid);
            Application.DoEvents();
        }

        /// <summary>
        /// Drives the upper bar through the steps of a request: 0, 1, 2 and 3 of 3 give 0%, 33.3%,
        /// 66.7% and 100%.
        /// </summary>
        private void IncrementProgressGeneral(int i, string msj, int total)
        {
            this.BusqProgressBarControl.EditValue = (double)(((double)i) / ((double)total) * 100);
            this.BusquedaLabelControl.Text = string.Format("Progreso de Busqueda: {0}", msj);
            Application.DoEvents();
        }

        #region SAT WebService

        /// <summary>
        /// Step 0: sends the metadata request. The call fills the request object passed by
        /// reference, which verification and download then read. A non-empty error text becomes an
        /// exception.
        /// </summary>
        private void ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                this.IncrementProgressGeneral(0, "Enviando Solicitud", 3);
                this.MessageToSplash("Enviando Solicitud..", "");
                string mMensajeError = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, TipoDescargaMasivaTerceros.Metadata);
                if (!string.IsNullOrEmpty(mMensajeError))
                    throw new Exception(mMensajeError);
            }
            catch (Exception exE)
            {
                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", exE.Message));
            }
        }

        /// <summary>
        /// Step 1: polls the request status up to 10 times. After each attempt that is not finished
        /// and not rejected it waits 60 seconds, even after the tenth, so a request that never
        /// finishes blocks for about ten minutes. It may return null or a request that has not
        /// finished; the caller checks the status before downloading.
        /// </summary>
        private CLS_VerificacionInfo ExecVerificarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                this.IncrementProgressGeneral(1, "Verificando Solicitud", 3);

                CLS_VerificacionInfo SATWSVerificacionInfo = null;
                intentos = 0;
                do
                {

                    this.MessageToSplash("Verificando..", "");
                    SATWSVerificacionInfo = CLS_SATWSProcess.VerifyRequestWSSAT(ref SATWSSolicitudInfo);
                    intentos++;
                    if (SATWSVerificacionInfo == null || SATWSSolicitudInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada)
                    {
                        // A rejected request ends the polling at once, with no wait.
                        if (SATWSSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Rechazada)
                            break;
                        this.MessageToSplash("Verificando Solicitud", string.Format("Reintento [{0}], espere un minuto.", intentos));
                        Thread.Sleep(60000);
                    }
                } while (intentos < 10 && (SATWSVerificacionInfo == null || (SATWSVerificacionInfo != null && SATWSSolicitudInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada)));
                return SATWSVerificacionInfo;

            }
            catch (Exception exE)
            {
                // The wait form is closed here before rethrowing; SendSATWS closes it again, which
                // does nothing once it is gone.
                CloseSplash();
                throw new Exception(string.Format("ExecVerificarSolicitud: {0}", exE.Message));
            }
        }

        /// <summary>
        /// Step 2: downloads only the first package listed by the verification into a folder under
        /// the current directory, renames it and runs SaveAnalysis on it. No package list, or an
        /// empty one, is an error.
        /// </summary>
        private void ExecDescargarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo, CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                this.IncrementProgressGeneral(2, "Descargando...", 3);
                this.MessageToSplash("Descargando..", "");
                string rutaDescarga = string.Format(@"{0}\Importacion xml\DescargasZip\Metadatos\", Environment.CurrentDirectory);
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    string EstatusError = string.Empty;
                    CLS_DescargaInfo DescargaInfo = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref SATWSSolicitudInfo, rutaDescarga, ref EstatusError, iVerificacion.Paquetes[0]);
                    if (!string.IsNullOrEmpty(EstatusError))
                        throw new Exception(EstatusError);
                    // A download that returns no info and no error is skipped without saving
                    // anything.
                    if (DescargaInfo != null)
                    {
                        this.renameZip(ref DescargaInfo, SATWSSolicitudInfo);
                        this.SaveAnalysis(DescargaInfo.RutaZip, DescargaInfo.NombreZip);
                    }
                }
                else
                    throw new Exception("Se esperaba la informacion de los paquetes a descargar");

            }
            catch (Exception exE)
            {
                throw new Exception(string.Format("ExecDescargarSolicitud: {0}", exE.Message));
            }
        }

        /// <summary>
        /// Renames the zip to the requester RFC, the request's start date as ddMMyy and E or R from
        /// the emitted box. That start date is the day before the chosen initial date, as set in
        /// SendSATWS, so the name carries that earlier day.
        /// </summary>
        private void renameZip(ref CLS_DescargaInfo DescargaInfo, CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (DescargaInfo != null && !string.IsNullOrEmpty(DescargaInfo.RutaZip) && !string.IsNullOrEmpty(DescargaInfo.NombreZip))
                {
                    string tempNombreZip = string.Format("{0}_{1}_{2}.zip", SolicitudInfo.RFCSolicitante, SolicitudInfo.FechaInicial.ToString("ddMMyy"), this.InvoicesCheckEdit.Checked ? "E" : "R");
                    string oldName = DescargaInfo.RutaZip;
                    DescargaInfo.RutaZip = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, tempNombreZip);
                    DescargaInfo.NombreZip = tempNombreZip;
                    // A zip left with the new name by an earlier run is replaced. Any exception
                    // comes back wrapped with the "renameZip" prefix.
                    if (!string.Equals(oldName, DescargaInfo.RutaZip, StringComparison.OrdinalIgnoreCase) && File.Exists(DescargaInfo.RutaZip))
                        File.Delete(DescargaInfo.RutaZip);
                    // File.Move fails if the old file is missing, and the failure comes back as a
                    // renameZip exception.
                    File.Move(oldName, DescargaInfo.RutaZip);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("renameZip: {0}", ex.Message));
            }
        }

        #endregion

        /// <summary>
        /// Checks that company data and a general config with a positive Id and a SAT password
        /// exist; otherwise the form closes, with a message only when showMessages is set. It then
        /// puts the company RFC and name into the header label.
        /// </summary>
        private void xANC610010_Load(object sender, EventArgs e)
        {
            try
            {
                this.FormNameBarStaticItem.Caption = this.Name;
                #region REQUISITOS
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                CLS_SATProcess.CompanyInfo = CompaniaBAL.GetCompaniaInfo();

                bool exito = true;
                if (CLS_SATProcess.CompanyInfo == null)
                    exito = false;

                if (!exito)
                {
                    if (this.showMessages)
                        MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    this.Close();
                    return;
                }

                CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                CLS_SATProcess.GeneralConfig = GeneralConfigBAL.GetGeneralConfigInfo();
                bool exitoGeneral = true;
                if (CLS_SATProcess.GeneralConfig == null)
                    exitoGeneral = false;
                // Id and the password are read only when a config was found.
                else if (CLS_SATProcess.GeneralConfig.Id <= 0)
                    exitoGeneral = false;
                else if (string.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT))
                    exitoGeneral = false;

                if (!exitoGeneral)
                {
                    if (this.showMessages)
                        MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    this.Close();
                    return;
                }

                // The designer text holds the {0} and {1} placeholders; once they are filled, a
                // second format call would find none.
                CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, CLS_SATProcess.CompanyInfo.Rfc, CLS_SATProcess.CompanyInfo.RazonSocial);
                #endregion
                InitialDateEdit.EditValue = DateTime.Today;
                FinalDateEdit.EditValue = DateTime.Today;
                // Server mode shows the form, takes the types and dates from the shared current
                // settings and runs the whole process inside Load.
                if (this.IsServerZero)
                {
                    Show();
                    InvoicesCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveInvoice;
                    ReceivedCheckEdit.Checked = CLS_SATProcess.CurrentSettings.SaveReceived;
                    InitialDateEdit.DateTime = CLS_SATProcess.CurrentSettings.InitialDate;
                    FinalDateEdit.DateTime = CLS_SATProcess.CurrentSettings.FinalDate;

                    this.startbarButtonItem.PerformClick();
                }
                if (this.IsAuto)
                {
                    // For example, DiasAtras 3 starts the range three days before the end date.
                    // Tipo 2 checks both boxes.
                    this.FechaFin = IsMetadato ? this.Fecha : DateTime.Today;
                    this.FechaIni = this.FechaFin.AddDays(this.DiasAtras * -1);
                    this.InvoicesCheckEdit.Checked = Tipo == 0 || Tipo == 2;
                    this.ReceivedCheckEdit.Checked = Tipo == 1 || Tipo == 2;
                    this.InitialDateEdit.DateTime = this.FechaIni;
                    this.FinalDateEdit.DateTime = this.FechaFin;
                    this.startbarButtonItem.PerformClick();
                }
            }
            catch (Exception)
            {
                this.Close();
            }
        }
        private void xANC400010_FormClosing(object sender, FormClosingEventArgs e)
        {

        }

        /// <summary>
        /// Runs emitted first and then received, each as its own request, and closes the form in
        /// every case when done.
        /// </summary>
        private void startbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
            CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();
            this.ErrorEnEnvio = false;
            #region Emitidos
            if (this.InvoicesCheckEdit.Checked)
                this.SendSATWS(CompaniaInfo.Rfc, null, CompaniaInfo);
            #endregion

            #region Recibidos
            if (this.ReceivedCheckEdit.Checked)
            {
                // Unchecking emitted makes SaveAnalysis and renameZip, which test that box first,
                // treat the second run as received.
                this.InvoicesCheckEdit.Checked = false;
                this.SendSATWS(null, CompaniaInfo.Rfc, CompaniaInfo);
            }
            #endregion 
            if (!this.IsAuto && !this.IsServerZero && !this.ErrorEnEnvio)
                MessageBox.Show("Proceso finalizado correctamente.", "Finalizado", MessageBoxButtons.OK, MessageBoxIcon.Information);
            this.Close();
        }

        /// <summary>
        /// Builds a request for one type, sends it, verifies it and downloads it when it is
        /// finished. An emitted request gives only the issuer RFC and a received request only the
        /// receiver RFC. Errors from any step are caught here, so a failed emitted run does not
        /// stop the received run.
        /// </summary>
        private void SendSATWS(string RFCEmisor, string RFCReceptor, CLS_CompaniaInfo CompanyInfo)
        {
            try
            {
                #region Steps

                this.startbarButtonItem.Enabled = false;

                // The request covers one day before the initial date up to the last second of the
                // final date: with the final editor at midnight, FechaFinal becomes 23:59:59 of
                // that day.
                CLS_SolicitudInfo SolicitudInfo = new CLS_SolicitudInfo()
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = this.InitialDateEdit.DateTime.AddDays(-1),
                    FechaFinal = this.FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                    RFCSolicitante = CompanyInfo.Rfc,
                    RFCEmisor = RFCEmisor,
                    RFCReceptor = RFCReceptor,
                };

                this.ExecEnviarSolicitud(ref SolicitudInfo);
                // Only in automatic mode does a CodEstatus other than "5000" stop the run before
                // verification; interactive runs go on to verify.
                if (SolicitudInfo.CodEstatus != "5000" && this.IsAuto)
                {
                    throw new Exception(string.Format("\nRespuesta del SAT\nCodEstatus: {0}\nMensaje: {1}", SolicitudInfo.CodEstatus, SolicitudInfo.Mensaje));
                }
                CLS_VerificacionInfo Verificacion = this.ExecVerificarSolicitud(ref SolicitudInfo);
                // Download happens only for a finished request; a rejected or timed-out one ends
                // without an error or a saved count.
                if (SolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                {
                    this.ExecDescargarSolicitud(ref SolicitudInfo, Verificacion);
                }

                #endregion
            }
            catch (Exception exSend)
            {
                // Errors are shown only when showMessages is set. In every case the failure is
                // recorded and the splash is closed.
                this.ErrorEnEnvio = true;
                this.CloseSplash();
                if (this.showMessages)
                    MessageBox.Show(string.Format("startbarButtonItem_ItemClick: {0}", exSend.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

    }
}
