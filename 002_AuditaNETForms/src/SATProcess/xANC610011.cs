/*
 * Sends one metadata request to the SAT web service for a chosen day range and records how many
 * entries fall on each emission date. The start button, or Load when IsAuto is set, builds the
 * request, sends it, polls until it is finished or rejected, downloads the first package, renames
 * the zip and passes it to SaveAnalysis. SaveAnalysis extracts the text files into one table,
 * groups consecutive rows by emission date into fechaSolicitud, and saves the daily records for
 * each date and each checked type. All work runs on the UI thread, kept repainting only by
 * Application.DoEvents in the progress helpers, and the form closes itself after a run.
 */
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraSplashScreen;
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
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;

namespace AuditaNET.Forms.SATProcess
{
    /// <summary>
    /// Form that drives the whole request, verify, download and count cycle; its checkboxes decide
    /// both the request filter and how rows are counted.
    /// </summary>
    public class xANC610011 : eBookGeneralRibbonForm
    {
        public AuditaNET.Controls.ctrlProgress SATProgress;
        /// <summary>
        /// Cursor for date grouping: holds the date of the group being counted while rows are
        /// scanned. ExecDescargar seeds it with the request start date; on the button path it keeps
        /// its default until the first row sets it.
        /// </summary>
        public DateTime fechaInicial;

        /// <summary>
        /// Per-date counts built by the grouping loops, keyed by the group's first timestamp.
        /// Nothing clears it, so it holds one run's data; the form closes after each run.
        /// </summary>
        IDictionary<DateTime, int> fechaSolicitud = new Dictionary<DateTime, int>();

        /// <summary>
        /// When true, Load copies Tipo and Fecha into the controls and starts the process without
        /// user input.
        /// </summary>
        public bool IsAuto { get; set; }
        public DateTime Fecha { get; set; }
        /// <summary>
        /// 0 checks Emitidos, 1 checks Recibidos; any other value leaves both unchecked.
        /// </summary>
        public Int32 Tipo { get; set; }
        /// <summary>
        /// Gates every MessageBox, so an automatic run can finish or fail without dialogs.
        /// </summary>
        public Boolean showMessages { get; set; }

        private SplashScreenManager splash;

        /// <summary>
        /// Shared result table. FileToTable fills it by column position, and SaveAnalysis replaces
        /// it with the merged table from the zip.
        /// </summary>
        DataTable TablaTemporal = new DataTable();

        public xANC610011()
        {
            InitializeComponent();
            this.FormNameBarStaticItem.Caption = this.Name;
        }

        /// <summary>
        /// Creates the wait form on first use and shows it again if hidden, so callers can update
        /// the caption at any step without checking state.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
                splash = new SplashScreenManager(this, typeof(WaitForm1), false, false);

            if (!(splash.IsSplashFormVisible))
                splash.ShowWaitForm();

            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Closes the wait form only if visible, then disposes the manager. The catch in
        /// ExecVerificarSolicitud and the finally of the button handler both reach it.
        /// </summary>
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible) splash.CloseWaitForm();
                splash.Dispose();
            }
        }

        /// <summary>
        /// Column order must match the index writes in FileToTable: index 0 is a running number, so
        /// file field n lands in column n + 1.
        /// </summary>
        private void CargarEstructuraTabla()
        {
            TablaTemporal.Columns.Add("No", typeof(int));
            TablaTemporal.Columns.Add("UUID");
            TablaTemporal.Columns.Add("RFCEmisor");
            TablaTemporal.Columns.Add("NombreEmisor");
            TablaTemporal.Columns.Add("RfcReceptor");
            TablaTemporal.Columns.Add("NombreReceptor");
            TablaTemporal.Columns.Add("RfcPac");
            TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));
            TablaTemporal.Columns.Add("FechaCertificacionSat");
            TablaTemporal.Columns.Add("Monto");
            TablaTemporal.Columns.Add("EfectoComprobante");
            TablaTemporal.Columns.Add("Estatus");
            TablaTemporal.Columns.Add("FechaCancelacion");
        }

        private DataTable FileToTable(string path)
        {
            try
            {
                // The schema is added only once, so repeated calls append rows to the same table.
                if (TablaTemporal.Columns.Count < 1)
                {
                    CargarEstructuraTabla();
                }

                // Rewrites the file in place before reading it. The pattern matches a line feed
                // not preceded by a carriage return and removes it. This leaves CRLF as the only
                // line break the reader splits records on. A file with LF endings only is read as
                // it is.
                string contenido = File.ReadAllText(path);
                // The rewrite happens only when the text has CRLF; a file with LF only is left as
                // is.
                if (contenido.Contains("\r\n"))
                    File.WriteAllText(path, Regex.Replace(contenido, @"(?<!\r)\n", ""));
                using (StreamReader objReader = new StreamReader(path))
                {
                DataRow newRow;
                string strLine;

                string[] objCampos;
                int fila = 1;
                int aux = 0;

                // The first line is a header and is skipped.
                objReader.ReadLine();

                while ((strLine = objReader.ReadLine()) != null)
                {
                    objCampos = strLine.Split('~');



                    // Lines with 12 fields carry a cancellation date, lines with 11 do not; lines
                    // with any other count are skipped without error and take no row number.
                    if (objCampos.Length == 12 || objCampos.Length == 11)
                    {
                        newRow = TablaTemporal.NewRow();
                        newRow[0] = fila++;
                        // Blank or whitespace-only fields are left unset, so the column stays
                        // DBNull instead of holding an empty string.
                        if (objCampos[0] != null && !string.IsNullOrEmpty(objCampos[0].ToString().Trim()))
                            newRow[1] = objCampos[0].ToString();
                        if (objCampos[1] != null && !string.IsNullOrEmpty(objCampos[1].ToString().Trim()))
                            newRow[2] = objCampos[1].ToString();
                        if (objCampos[2] != null && !string.IsNullOrEmpty(objCampos[2].ToString().Trim()))
                            newRow[3] = objCampos[2].ToString();
                        if (objCampos[3] != null && !string.IsNullOrEmpty(objCampos[3].ToString().Trim()))
                            newRow[4] = objCampos[3].ToString();
                        if (objCampos[4] != null && !string.IsNullOrEmpty(objCampos[4].ToString().Trim()))
                            newRow[5] = objCampos[4].ToString();
                        if (objCampos[5] != null && !string.IsNullOrEmpty(objCampos[5].ToString().Trim()))
                            newRow[6] = objCampos[5].ToString();
                        if (objCampos[6] != null && !string.IsNullOrEmpty(objCampos[6].ToString().Trim()))
                            newRow[7] = objCampos[6].ToString();
                        if (objCampos[7] != null && !string.IsNullOrEmpty(objCampos[7].ToString().Trim()))
                            newRow[8] = Convert.ToDateTime(objCampos[7].ToString());
                        if (objCampos[8] != null && !string.IsNullOrEmpty(objCampos[8].ToString().Trim()))
                            newRow[9] = objCampos[8].ToString();
                        if (objCampos[9] != null && !string.IsNullOrEmpty(objCampos[9].ToString().Trim()))
                            newRow[10] = objCampos[9].ToString();
                        if (objCampos[10] != null && !string.IsNullOrEmpty(objCampos[10].ToString().Trim()))
                            newRow[11] = objCampos[10].ToString();
                        if (objCampos.Length == 12 && objCampos[11] != null && !string.IsNullOrEmpty(objCampos[11].ToString().Trim()))
                            newRow[12] = objCampos[11].ToString();

                        // Grouping needs rows ordered by emission date. A parse failure of field 6
                        // here throws FormatException, which surfaces through the catch below.
                        if (fechaInicial.Date != Convert.ToDateTime(objCampos[6].ToString()).Date)
                        {
                            // aux is 0 only before the first date change, so the first differing
                            // row starts the first group instead of closing an empty one.
                            if (aux == 0)
                            {
                                fechaInicial = Convert.ToDateTime(objCampos[6].ToString());
                                aux = 1;
                            }
                            else
                            {
                                // Closes the previous group. A date seen again after a different
                                // date is a duplicate key, and Add throws.
                                fechaSolicitud.Add(new KeyValuePair<DateTime, int>(fechaInicial, aux));
                                aux = 1;
                                fechaInicial = Convert.ToDateTime(objCampos[6].ToString());
                            }
                        }
                        else
                        {
                            // Same-day rows count one each for Emitidos; for Recibidos they count
                            // only when emitter and receiver RFC differ, compared trimmed and
                            // upper-cased.
                            if (InvoicesCheckEdit.Checked)
                            {
                                aux++;
                            }

                            if (ReceivedCheckEdit.Checked)
                            {
                                if (newRow[2].ToString().Trim().ToUpper() != newRow[4].ToString().Trim().ToUpper())
                                {
                                    aux++;
                                }
                            }
                        }

                        TablaTemporal.Rows.Add(newRow);
                    }
                }

                // Flushes the last open group, which no later date change would close.
                if (aux != 0)
                {
                    fechaSolicitud.Add(new KeyValuePair<DateTime, int>(fechaInicial, aux));
                }

                return TablaTemporal;
                }
            }
            catch (Exception oEx)
            {
                // Only the message is kept; the original exception type and stack trace are not
                // passed on.
                throw new Exception(string.Format("TextToRow: {0}", oEx.Message));
            }
        }

        /// <summary>
        /// Final stage after download: fills TablaTemporal from the zip's text files, rebuilds the
        /// per-date counts and saves them, then closes the form. Progress step 3 of 3 shows 100%.
        /// </summary>
        public void SaveAnalysis(string pathZip, string filename)
        {
            try
            {
                IncrementProgressGeneral(3, "Finalizado.", 3);
                MessageToSplash("Guardando...", "");

                // Removing the file name from the zip path leaves its folder, with the trailing
                // separator; Replace removes every occurrence of that name in the path.
                string pathSource = pathZip.Replace(filename, "");

                Directory.CreateDirectory(pathSource);

                List<string> archivosTxt = new List<string>();
                using (ZipFile zip = Ionic.Zip.ZipFile.Read(pathZip))
                {
                    // Extraction overwrites files left by earlier runs, so reprocessing the same
                    // package does not fail on existing files.
                    zip.ExtractAll(pathSource, ExtractExistingFileAction.OverwriteSilently);
                    foreach (ZipEntry entrada in zip)
                    {
                        // Entry names may include subfolders; Path.Combine keeps them, matching
                        // where ExtractAll wrote the file.
                        if (!entrada.IsDirectory && entrada.FileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase))
                            archivosTxt.Add(Path.Combine(pathSource, entrada.FileName));
                    }
                    zip.Dispose();
                }

                CLS_AnalisisMetadatos solicitudBussines = new CLS_AnalisisMetadatos("");

                // The first file that yields rows becomes the base table and later files are
                // merged into it, so the result spans every text file in the package. A file that
                // yields no rows while the table is still empty is replaced by the next one.
                TablaTemporal = new DataTable();
                foreach (string varFileName in archivosTxt)
                {
                    if (TablaTemporal == null || TablaTemporal.Rows.Count <= 0)
                    {
                        TablaTemporal = solicitudBussines.FileToTable(varFileName);
                    }
                    else
                    {
                        TablaTemporal.Merge(solicitudBussines.FileToTable(varFileName));
                    }
                }


                // Same grouping as in FileToTable, applied to the merged table in row order.
                // Example with only Emitidos checked and dates d1, d1, d1, d2 on the button path:
                // row 1 differs from the default cursor, so fechaInicial = d1 and aux = 1; rows 2
                // and 3 bring aux to 3; row 4 adds (d1, 3) and restarts with aux = 1; the flush
                // after the loop adds (d2, 1).
                int aux = 0;

                foreach (DataRow item in TablaTemporal.Rows)
                {
                    // Needs the merged table to have FechaEmision, RFCEmisor and RfcReceptor
                    // columns with these names; a missing column or an unparsable date throws and
                    // ends the run.
                    if (fechaInicial.Date != Convert.ToDateTime(item["FechaEmision"].ToString()).Date)
                    {
                        // On the ExecDescargar path the cursor starts at the request date, so when
                        // the first row shares it, that row goes to the counting branch and starts
                        // aux from 0 instead of 1.
                        if (aux == 0)
                        {
                            fechaInicial = Convert.ToDateTime(item["FechaEmision"].ToString());
                            aux = 1;
                        }
                        else
                        {
                            fechaSolicitud.Add(new KeyValuePair<DateTime, int>(fechaInicial, aux));
                            aux = 1;
                            fechaInicial = Convert.ToDateTime(item["FechaEmision"].ToString());
                        }
                    }
                    else
                    {
                        if (InvoicesCheckEdit.Checked)
                        {
                            aux++;
                        }

                        if (ReceivedCheckEdit.Checked)
                        {
                            if (item["RFCEmisor"].ToString().Trim().ToUpper() != item["RfcReceptor"].ToString().Trim().ToUpper())
                            {
                                aux++;
                            }
                        }
                    }
                }

                if (aux != 0)
                {
                    fechaSolicitud.Add(new KeyValuePair<DateTime, int>(fechaInicial, aux));
                }


                // One pass per grouped date; each date is looked up as a one-day range, with the
                // time removed, in the daily records.
                for (int i = 0; i < fechaSolicitud.Count; i++)
                {
                    if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                    {
                        DateTime dt = fechaSolicitud.ElementAt(i).Key;

                        DateTime initialDate = new DateTime(dt.Year, dt.Month, dt.Day);
                        DateTime finalDate = new DateTime(dt.Year, dt.Month, dt.Day);

                        List<CLS_SatCfdiDiarioInfo> satcfdidiariolist = CLS_SatCfdiDiario_BAL.GetDaysFromRank(initialDate, finalDate);
                        CLS_SatCfdiDiario_BAL ctrl = new CLS_SatCfdiDiario_BAL();
                        CLS_CompaniaBAL companiaBal = new CLS_CompaniaBAL();
                        // Company info is reloaded for every date; its Rfc fills the filters
                        // below.
                        CLS_CompaniaInfo companiaInfo = companiaBal.GetCompaniaInfo();

                        foreach (CLS_SatCfdiDiarioInfo satcfdidariodiario in satcfdidiariolist)
                        {
                            if (InvoicesCheckEdit.Checked == true)
                            {
                                // The same record object is saved once for each checked type, with
                                // TipoComprobante switched between saves, so both saves carry the
                                // same per-date count.
                                satcfdidariodiario.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emisor;

                                TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", satcfdidariodiario.Fecha, satcfdidariodiario.Fecha.AddDays(1).AddSeconds(-1), companiaInfo.Rfc));

                                // The count comes from fechaSolicitud for this date; a zero count
                                // saves nothing.
                                satcfdidariodiario.Cantidad = fechaSolicitud.ElementAt(i).Value;
                                satcfdidariodiario.MasQuinientos = true;
                                if (satcfdidariodiario.Cantidad > 0)
                                {
                                    ctrl.Save(satcfdidariodiario);
                                    // Each save is followed by a half-second pause on the UI
                                    // thread, so a run of n saves blocks for at least n/2 seconds.
                                    Thread.Sleep(500);
                                }
                            }

                            if (ReceivedCheckEdit.Checked == true)
                            {
                                satcfdidariodiario.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Receptor;

                                TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{2}'", satcfdidariodiario.Fecha, satcfdidariodiario.Fecha.AddDays(1).AddSeconds(-1), companiaInfo.Rfc));

                                satcfdidariodiario.Cantidad = fechaSolicitud.ElementAt(i).Value;
                                satcfdidariodiario.MasQuinientos = true;
                                if (satcfdidariodiario.Cantidad > 0)
                                {
                                    ctrl.Save(satcfdidariodiario);
                                    Thread.Sleep(500);
                                }
                            }

                        }

                    }

                }

                // The button is re-enabled before closing, and the dialog shows only when
                // showMessages is set.
                this.startbarButtonItem.Enabled = true;
                IncrementProgress(1, "COMPLETADO", 1);
                this.CloseSplash();

                if (showMessages)
                    MessageBox.Show("Proceso finalizado correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);

                this.Close();
            }
            catch (Exception ex)
            {
                // Errors are wrapped with the method name and passed to the caller; the splash is
                // not closed here, which the caller's finally covers.
                throw new Exception(string.Format("SaveAnalysis: {0}", ex.Message));
            }
        }

        /// <summary>
        /// The cast to double keeps the division from truncating: 1 of 3 gives 33.33 instead of 0.
        /// DoEvents lets the label and bar repaint while the UI thread is busy.
        /// </summary>
        private void IncrementProgress(int i, string uuid, int total)
        {
            GralProgressBarControl.EditValue = (double)i / total * 100;
            ImportLabelControl.Text = string.Format("Progreso de Importación {0} de {1} [{2}]", i, total, uuid);
            Application.DoEvents();
        }

        private void IncrementProgressGeneral(int i, string msj, int total)
        {
            BusqProgressBarControl.EditValue = (double)i / total * 100;
            BusquedaLabelControl.Text = string.Format("Progreso de Busqueda: {0}", msj);
            Application.DoEvents();
        }

        /// <summary>
        /// Sends the request and fills SATWSSolicitudInfo by reference; a non-empty error text from
        /// the service call becomes an exception.
        /// </summary>
        private void ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                IncrementProgressGeneral(0, "Enviando Solicitud", 3);
                MessageToSplash("Enviando Solicitud..", "");

                string msgError = AuditaNET.Classes.CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, Requester.TipoDescargaMasivaTerceros.Metadata);

                if (!string.IsNullOrEmpty(msgError))
                    throw new Exception(msgError);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Polls the request up to ten times, one minute apart, until it reaches Terminada. It
        /// returns the last result even when it is null or not finished, so callers must check
        /// EstatusAuditaNET.
        /// </summary>
        private CLS_VerificacionInfo ExecVerificarSolicitud(ref LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                IncrementProgressGeneral(1, "Verificando Solicitud", 3);
                CLS_VerificacionInfo VerificacionInfo = null;
                int intent = 0;
                do
                {
                    MessageToSplash("Verificando..", "");
                    VerificacionInfo = AuditaNET.Classes.CLS_SATWSProcess.VerifyRequestWSSAT(ref SATWSSolicitudInfo);

                    intent++;

                    // Rejected requests stop at once. Otherwise every unfinished attempt sleeps 60
                    // s, including the tenth, so the worst case blocks the UI for about ten
                    // minutes.
                    if (VerificacionInfo == null || SATWSSolicitudInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada)
                    {
                        if (SATWSSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Rechazada)
                        {
                            break;
                        }

                        MessageToSplash("Verificando Solicitud", string.Format("Reintento [{0}], espere un minuto.", intent));
                        Thread.Sleep(60000);
                    }
                }
                while (intent < 10 &&
                    (VerificacionInfo == null || (VerificacionInfo != null && SATWSSolicitudInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada)));

                return VerificacionInfo;
            }
            catch (Exception ex)
            {
                this.CloseSplash();
                throw new Exception(string.Format("ExecVerificarSolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Downloads an already verified request. It seeds the date cursor with the request start
        /// date and sets the checkbox that matches the request filter. A request not in Terminada
        /// returns without doing anything.
        /// </summary>
        public void ExecDescargar(ref LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo SATWSSolicitudInfo, LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                fechaInicial = SATWSSolicitudInfo.FechaInicial;

                // A non-empty RFCEmisor selects Emitidos; any other request is treated as
                // Recibidos. The checkbox then drives the zip suffix and the counting rules.
                if (!string.IsNullOrEmpty(SATWSSolicitudInfo.RFCEmisor))
                {
                    InvoicesCheckEdit.Checked = true;
                }
                else
                {
                    ReceivedCheckEdit.Checked = true;
                }

                if (SATWSSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                {
                    ExecDescargarSolicitud(ref SATWSSolicitudInfo, iVerificacion);
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        /// <summary>
        /// Only the first package listed by the verification is downloaded. A missing verification
        /// or an empty package list throws, while a null download result ends without saving.
        /// </summary>
        private void ExecDescargarSolicitud(ref LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo SATWSSolicitudInfo, LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                IncrementProgressGeneral(2, "Descargando...", 3);
                MessageToSplash("Descargando..", "");

                // Packages go to a fixed folder under the process's current directory, so the
                // location depends on where the program was started.
                string pathSource = string.Format(@"{0}\Importacion xml\DescargasZip\Metadatos\", Environment.CurrentDirectory);
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    string msgError = string.Empty;
                    CLS_DescargaInfo DescargaInfo = AuditaNET.Classes.CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref SATWSSolicitudInfo, pathSource, ref msgError, iVerificacion.Paquetes[0]);

                    if (!string.IsNullOrEmpty(msgError))
                        throw new Exception(msgError);

                    if (DescargaInfo != null)
                    {
                        this.renameZip(ref DescargaInfo, SATWSSolicitudInfo);
                        SaveAnalysis(DescargaInfo.RutaZip, DescargaInfo.NombreZip);
                    }
                }
                else
                {
                    throw new Exception("Se esperaba la informacion de los paquetes a descargar");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecDescargarSolicitud: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Renames the zip to RFC_ddMMyy_E.zip or RFC_ddMMyy_R.zip, using the request start date
        /// and the Emitidos checkbox. The path in DescargaInfo is updated before the move, so a
        /// failed move leaves it pointing at a file that does not exist. A zip left with the
        /// target name by an earlier run is replaced.
        /// </summary>
        private void renameZip(ref CLS_DescargaInfo DescargaInfo, CLS_SolicitudInfo SolicitudInfo)
        {
            // Example: solicitor RFC X and a request starting on some day, with Emitidos checked,
            // gives X_ddMMyy_E.zip, with the date as two-digit day, month and year.
            try
            {
                if (DescargaInfo != null
                    && !string.IsNullOrEmpty(DescargaInfo.RutaZip) && !string.IsNullOrEmpty(DescargaInfo.NombreZip))
                {
                    string newName = string.Format("{0}_{1}_{2}.zip", SolicitudInfo.RFCSolicitante, SolicitudInfo.FechaInicial.ToString("ddMMyy"),
                        this.InvoicesCheckEdit.Checked == true ? "E" : "R");
                    string pathZip = DescargaInfo.RutaZip;
                    // Replace swaps every occurrence of the old file name in the full path, not
                    // only the last segment.
                    DescargaInfo.RutaZip = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, newName);
                    DescargaInfo.NombreZip = newName;
                    // The comparison ignores case, so when the name is unchanged the existing file
                    // is not deleted before it is moved onto itself.
                    if (!string.Equals(pathZip, DescargaInfo.RutaZip, StringComparison.OrdinalIgnoreCase) && System.IO.File.Exists(DescargaInfo.RutaZip))
                        System.IO.File.Delete(DescargaInfo.RutaZip);
                    System.IO.File.Move(pathZip, DescargaInfo.RutaZip);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("renameZip: {0}", ex.Message));
            }
        }


        #region "EventosForm"

        /// <summary>
        /// Stores company info and general settings in CLS_SATProcess static fields before anything
        /// runs. The form closes if either is missing, if the config Id is not positive or if the
        /// SAT password is empty.
        /// </summary>
        private void xANC610011_Load(object sender, EventArgs e)
        {
            try
            {
                this.FormNameBarStaticItem.Caption = this.Name;

                CLS_CompaniaBAL companiaBal = new CLS_CompaniaBAL();
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.CompanyInfo = companiaBal.GetCompaniaInfo();
                bool result = true;
                if (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.CompanyInfo == null)
                    result = false;

                if (!result)
                {
                    if (showMessages)
                        MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }

                CLS_GeneralConfig_BAL generalConfigBal = new CLS_GeneralConfig_BAL();
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.GeneralConfig = generalConfigBal.GetGeneralConfigInfo();
                result = true;
                if (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.GeneralConfig == null) result = false;
                else if (LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.GeneralConfig.Id <= 0) result = false;
                else if (string.IsNullOrEmpty(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.GeneralConfig.ContrasenaSAT)) result = false;

                if (!result)
                {
                    if (showMessages)
                        MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    this.Close();
                    return;
                }


                // The label's design-time text holds {0} and {1} placeholders, filled here with
                // the RFC and the company name.
                this.CompanyLabelControl.Text = string.Format(this.CompanyLabelControl.Text,
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.CompanyInfo.Rfc, LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.CLS_SATProcess.CompanyInfo.RazonSocial);

                this.InitialDateEdit.EditValue = DateTime.Today;
                this.FinalDateEdit.EditValue = DateTime.Today;

                if (IsAuto == true)
                {
                    InvoicesCheckEdit.Checked = Tipo == 0;
                    ReceivedCheckEdit.Checked = Tipo == 1;
                    InitialDateEdit.DateTime = Fecha;
                    FinalDateEdit.DateTime = Fecha;
                    // PerformClick runs the whole request, download and save cycle inside Load,
                    // and that handler closes the form when done.
                    startbarButtonItem.PerformClick();
                }
            }
            catch (Exception)
            {
                this.Close();
            }
        }

        private void xANC400010_FormClosing(Object sender, FormClosingEventArgs e)
        {
        }

        /// <summary>
        /// Builds the request from the controls, then sends, verifies and downloads it in order;
        /// each step needs the fields filled in by the one before.
        /// </summary>
        private void startbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Disabled for the whole run; on success SaveAnalysis re-enables it just before
                // the form closes.
                this.startbarButtonItem.Enabled = false;
                CLS_CompaniaBAL companiaBal = new CLS_CompaniaBAL();
                CLS_CompaniaInfo companiaInfo = companiaBal.GetCompaniaInfo();

                // FechaFinal is the end of the final day: adding one day and subtracting one
                // second turns midnight into 23:59:59 of the same date. With both boxes checked,
                // both RFC filters carry the company RFC.
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo SATWSSolicitudInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo()
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = this.InitialDateEdit.DateTime,
                    FechaFinal = this.FinalDateEdit.DateTime.AddDays(1).AddSeconds(-1),
                    RFCSolicitante = companiaInfo.Rfc,
                    RFCEmisor = (this.InvoicesCheckEdit.Checked == true ? companiaInfo.Rfc : ""),
                    RFCReceptor = (this.ReceivedCheckEdit.Checked == true ? companiaInfo.Rfc : "")
                };
                ExecEnviarSolicitud(ref SATWSSolicitudInfo);
                // Any status code other than the one compared here is treated as not accepted, and
                // the run stops before polling.
                if (SATWSSolicitudInfo.CodEstatus != "5000")
                    throw new Exception("Solicitud no aceptada.");

                CLS_VerificacionInfo VerificacionInfo = ExecVerificarSolicitud(ref SATWSSolicitudInfo);
                if (SATWSSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                {
                    ExecDescargarSolicitud(ref SATWSSolicitudInfo, VerificacionInfo);
                }
                else
                {
                    throw new Exception("Se termino el proceso de validacion sin un estatus valido para la descarga o fue rechazada.");
                }
            }
            catch (Exception ex)
            {
                if (showMessages)
                    MessageBox.Show(string.Format("startbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                this.CloseSplash();
                this.Close();
            }
        }

        #endregion

        #region Extras
        /// <summary>
        /// Releases the designer container's components, then the base form's resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer setup: builds the ribbon with one start button wired to
        /// startbarButtonItem_ItemClick, the date and type controls, two progress bars with labels,
        /// and hooks Load and FormClosing.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANC610010));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem1 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem2 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem3 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip4 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem7 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem4 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem4 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem8 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip5 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem9 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem5 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem5 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem10 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip6 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem11 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem6 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipSeparatorItem toolTipSeparatorItem6 = new DevExpress.Utils.ToolTipSeparatorItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem12 = new DevExpress.Utils.ToolTipTitleItem();
            this.panelControl1 = new DevExpress.XtraEditors.PanelControl();
            this.panelControl7 = new DevExpress.XtraEditors.PanelControl();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.ParamsNavigationPane = new DevExpress.XtraBars.Navigation.NavigationPane();
            this.navigationPage1 = new DevExpress.XtraBars.Navigation.NavigationPage();
            this.groupControl4 = new DevExpress.XtraEditors.GroupControl();
            this.labelControl2 = new DevExpress.XtraEditors.LabelControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.InitialDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.FinalDateEdit = new DevExpress.XtraEditors.DateEdit();
            this.groupControl3 = new DevExpress.XtraEditors.GroupControl();
            this.InvoicesCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ReceivedCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ProgresoGroupControl = new DevExpress.XtraEditors.GroupControl();
            this.TotalLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ReceivedLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.InvoicesLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ImportLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.BusquedaLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.GralProgressBarControl = new DevExpress.XtraEditors.ProgressBarControl();
            this.BusqProgressBarControl = new DevExpress.XtraEditors.ProgressBarControl();
            this.layoutControlGroup1 = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.panelControl6 = new DevExpress.XtraEditors.PanelControl();
            this.CompanyLabelControl = new DevExpress.XtraEditors.LabelControl();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.startbarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).BeginInit();
            this.panelControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl7)).BeginInit();
            this.panelControl7.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ParamsNavigationPane)).BeginInit();
            this.ParamsNavigationPane.SuspendLayout();
            this.navigationPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl4)).BeginInit();
            this.groupControl4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl3)).BeginInit();
            this.groupControl3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InvoicesCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceivedCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProgresoGroupControl)).BeginInit();
            this.ProgresoGroupControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GralProgressBarControl.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.BusqProgressBarControl.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl6)).BeginInit();
            this.panelControl6.SuspendLayout();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.startbarButtonItem});
            this.RibbonControl.MaxItemId = 10;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.Size = new System.Drawing.Size(790, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.panelControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(790, 438);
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
            // panelControl1
            // 
            this.panelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl1.Controls.Add(this.panelControl7);
            this.panelControl1.Controls.Add(this.panelControl6);
            this.panelControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl1.Location = new System.Drawing.Point(0, 0);
            this.panelControl1.Name = "panelControl1";
            this.panelControl1.Size = new System.Drawing.Size(790, 438);
            this.panelControl1.TabIndex = 1;
            // 
            // panelControl7
            // 
            this.panelControl7.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl7.Controls.Add(this.layoutControl1);
            this.panelControl7.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelControl7.Location = new System.Drawing.Point(0, 24);
            this.panelControl7.Name = "panelControl7";
            this.panelControl7.Size = new System.Drawing.Size(790, 414);
            this.panelControl7.TabIndex = 1;
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.ParamsNavigationPane);
            this.layoutControl1.Controls.Add(this.ProgresoGroupControl);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = new System.Drawing.Rectangle(1008, 203, 250, 350);
            this.layoutControl1.OptionsFocus.EnableAutoTabOrder = false;
            this.layoutControl1.OptionsView.UseDefaultDragAndDropRendering = false;
            this.layoutControl1.Root = this.layoutControlGroup1;
            this.layoutControl1.Size = new System.Drawing.Size(790, 414);
            this.layoutControl1.TabIndex = 0;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // ParamsNavigationPane
            // 
            this.ParamsNavigationPane.Controls.Add(this.navigationPage1);
            this.ParamsNavigationPane.Location = new System.Drawing.Point(12, 12);
            this.ParamsNavigationPane.Name = "ParamsNavigationPane";
            this.ParamsNavigationPane.Pages.AddRange(new DevExpress.XtraBars.Navigation.NavigationPageBase[] {
            this.navigationPage1});
            this.ParamsNavigationPane.RegularSize = new System.Drawing.Size(766, 189);
            this.ParamsNavigationPane.SelectedPage = this.navigationPage1;
            this.ParamsNavigationPane.Size = new System.Drawing.Size(766, 189);
            this.ParamsNavigationPane.TabIndex = 9;
            this.ParamsNavigationPane.Text = "navigationPane1";
            // 
            // navigationPage1
            // 
            this.navigationPage1.Caption = "Básico";
            this.navigationPage1.Controls.Add(this.groupControl4);
            this.navigationPage1.Controls.Add(this.groupControl3);
            this.navigationPage1.Name = "navigationPage1";
            this.navigationPage1.Size = new System.Drawing.Size(702, 129);
            toolTipTitleItem1.Text = "Básico";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Parámetros para la búsqueda de comprobantes.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipSeparatorItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.navigationPage1.SuperTip = superToolTip1;
            // 
            // groupControl4
            // 
            this.groupControl4.Controls.Add(this.labelControl2);
            this.groupControl4.Controls.Add(this.labelControl1);
            this.groupControl4.Controls.Add(this.InitialDateEdit);
            this.groupControl4.Controls.Add(this.FinalDateEdit);
            this.groupControl4.Location = new System.Drawing.Point(337, 3);
            this.groupControl4.Name = "groupControl4";
            this.groupControl4.Size = new System.Drawing.Size(328, 103);
            this.groupControl4.TabIndex = 1;
            this.groupControl4.Text = "Período";
            // 
            // labelControl2
            // 
            this.labelControl2.Location = new System.Drawing.Point(5, 51);
            this.labelControl2.Name = "labelControl2";
            this.labelControl2.Size = new System.Drawing.Size(58, 13);
            this.labelControl2.TabIndex = 5;
            this.labelControl2.Text = "Fecha Final:";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(5, 23);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(63, 13);
            this.labelControl1.TabIndex = 4;
            this.labelControl1.Text = "Fecha Inicial:";
            // 
            // InitialDateEdit
            // 
            this.InitialDateEdit.EditValue = null;
            this.InitialDateEdit.Location = new System.Drawing.Point(80, 22);
            this.InitialDateEdit.Name = "InitialDateEdit";
            this.InitialDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.InitialDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.InitialDateEdit.Size = new System.Drawing.Size(177, 20);
            toolTipTitleItem3.Text = "Fecha Inicial";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Establezca la fecha inicial a buscar.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipSeparatorItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.InitialDateEdit.SuperTip = superToolTip2;
            this.InitialDateEdit.TabIndex = 2;
            // 
            // FinalDateEdit
            // 
            this.FinalDateEdit.EditValue = null;
            this.FinalDateEdit.Location = new System.Drawing.Point(80, 48);
            this.FinalDateEdit.Name = "FinalDateEdit";
            this.FinalDateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.FinalDateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton()});
            this.FinalDateEdit.Size = new System.Drawing.Size(177, 20);
            toolTipTitleItem5.Text = "Fecha Final";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Establezca la fecha final a buscar.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipSeparatorItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.FinalDateEdit.SuperTip = superToolTip3;
            this.FinalDateEdit.TabIndex = 3;
            // 
            // groupControl3
            // 
            this.groupControl3.Controls.Add(this.InvoicesCheckEdit);
            this.groupControl3.Controls.Add(this.ReceivedCheckEdit);
            this.groupControl3.Location = new System.Drawing.Point(3, 3);
            this.groupControl3.Name = "groupControl3";
            this.groupControl3.Size = new System.Drawing.Size(328, 103);
            this.groupControl3.TabIndex = 0;
            this.groupControl3.Text = "Tipo de Comprobante";
            // 
            // InvoicesCheckEdit
            // 
            this.InvoicesCheckEdit.Location = new System.Drawing.Point(14, 23);
            this.InvoicesCheckEdit.Name = "InvoicesCheckEdit";
            this.InvoicesCheckEdit.Properties.Caption = "Emitidos";
            this.InvoicesCheckEdit.Size = new System.Drawing.Size(75, 19);
            toolTipTitleItem7.Text = "Emitidos";
            toolTipItem4.LeftIndent = 6;
            toolTipItem4.Text = "Seleccione esta opción para buscar comprobantes emitidos.";
            toolTipTitleItem8.LeftIndent = 6;
            toolTipTitleItem8.Text = "RalleNia";
            superToolTip4.Items.Add(toolTipTitleItem7);
            superToolTip4.Items.Add(toolTipItem4);
            superToolTip4.Items.Add(toolTipSeparatorItem4);
            superToolTip4.Items.Add(toolTipTitleItem8);
            this.InvoicesCheckEdit.SuperTip = superToolTip4;
            this.InvoicesCheckEdit.TabIndex = 0;
            // 
            // ReceivedCheckEdit
            // 
            this.ReceivedCheckEdit.Location = new System.Drawing.Point(95, 23);
            this.ReceivedCheckEdit.Name = "ReceivedCheckEdit";
            this.ReceivedCheckEdit.Properties.Caption = "Recibidos";
            this.ReceivedCheckEdit.Size = new System.Drawing.Size(75, 19);
            toolTipTitleItem9.Text = "Recibidos";
            toolTipItem5.LeftIndent = 6;
            toolTipItem5.Text = "Seleccione esta opción para buscar comprobantes recibidos.";
            toolTipTitleItem10.LeftIndent = 6;
            toolTipTitleItem10.Text = "RalleNia";
            superToolTip5.Items.Add(toolTipTitleItem9);
            superToolTip5.Items.Add(toolTipItem5);
            superToolTip5.Items.Add(toolTipSeparatorItem5);
            superToolTip5.Items.Add(toolTipTitleItem10);
            this.ReceivedCheckEdit.SuperTip = superToolTip5;
            this.ReceivedCheckEdit.TabIndex = 1;
            // 
            // ProgresoGroupControl
            // 
            this.ProgresoGroupControl.Controls.Add(this.TotalLabelControl);
            this.ProgresoGroupControl.Controls.Add(this.ReceivedLabelControl);
            this.ProgresoGroupControl.Controls.Add(this.InvoicesLabelControl);
            this.ProgresoGroupControl.Controls.Add(this.ImportLabelControl);
            this.ProgresoGroupControl.Controls.Add(this.BusquedaLabelControl);
            this.ProgresoGroupControl.Controls.Add(this.GralProgressBarControl);
            this.ProgresoGroupControl.Controls.Add(this.BusqProgressBarControl);
            this.ProgresoGroupControl.Location = new System.Drawing.Point(12, 205);
            this.ProgresoGroupControl.Name = "ProgresoGroupControl";
            this.ProgresoGroupControl.Size = new System.Drawing.Size(766, 197);
            this.ProgresoGroupControl.TabIndex = 2;
            this.ProgresoGroupControl.Text = "Progreso";
            // 
            // TotalLabelControl
            // 
            this.TotalLabelControl.Location = new System.Drawing.Point(16, 90);
            this.TotalLabelControl.Name = "TotalLabelControl";
            this.TotalLabelControl.Size = new System.Drawing.Size(37, 13);
            this.TotalLabelControl.TabIndex = 6;
            this.TotalLabelControl.Text = "Total: 0";
            // 
            // ReceivedLabelControl
            // 
            this.ReceivedLabelControl.Location = new System.Drawing.Point(16, 71);
            this.ReceivedLabelControl.Name = "ReceivedLabelControl";
            this.ReceivedLabelControl.Size = new System.Drawing.Size(61, 13);
            this.ReceivedLabelControl.TabIndex = 5;
            this.ReceivedLabelControl.Text = "Recibidos : 0";
            // 
            // InvoicesLabelControl
            // 
            this.InvoicesLabelControl.Location = new System.Drawing.Point(16, 52);
            this.InvoicesLabelControl.Name = "InvoicesLabelControl";
            this.InvoicesLabelControl.Size = new System.Drawing.Size(52, 13);
            this.InvoicesLabelControl.TabIndex = 4;
            this.InvoicesLabelControl.Text = "Emitidos: 0";
            // 
            // ImportLabelControl
            // 
            this.ImportLabelControl.Location = new System.Drawing.Point(5, 144);
            this.ImportLabelControl.Name = "ImportLabelControl";
            this.ImportLabelControl.Size = new System.Drawing.Size(133, 13);
            this.ImportLabelControl.TabIndex = 3;
            this.ImportLabelControl.Text = "Progreso de Análisis Por Día";
            // 
            // BusquedaLabelControl
            // 
            this.BusquedaLabelControl.Location = new System.Drawing.Point(7, 33);
            this.BusquedaLabelControl.Name = "BusquedaLabelControl";
            this.BusquedaLabelControl.Size = new System.Drawing.Size(108, 13);
            this.BusquedaLabelControl.TabIndex = 2;
            this.BusquedaLabelControl.Text = "Progreso de Búsqueda";
            // 
            // GralProgressBarControl
            // 
            this.GralProgressBarControl.Location = new System.Drawing.Point(5, 163);
            this.GralProgressBarControl.Name = "GralProgressBarControl";
            this.GralProgressBarControl.Properties.ShowTitle = true;
            this.GralProgressBarControl.Size = new System.Drawing.Size(732, 18);
            this.GralProgressBarControl.TabIndex = 0;
            // 
            // BusqProgressBarControl
            // 
            this.BusqProgressBarControl.Location = new System.Drawing.Point(5, 109);
            this.BusqProgressBarControl.Name = "BusqProgressBarControl";
            this.BusqProgressBarControl.Properties.ShowTitle = true;
            this.BusqProgressBarControl.Size = new System.Drawing.Size(732, 18);
            this.BusqProgressBarControl.TabIndex = 1;
            // 
            // layoutControlGroup1
            // 
            this.layoutControlGroup1.CustomizationFormText = "Root";
            this.layoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.layoutControlGroup1.GroupBordersVisible = false;
            this.layoutControlGroup1.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem3,
            this.layoutControlItem4});
            this.layoutControlGroup1.Name = "Root";
            this.layoutControlGroup1.Size = new System.Drawing.Size(790, 414);
            this.layoutControlGroup1.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.ProgresoGroupControl;
            this.layoutControlItem3.CustomizationFormText = "layoutControlItem3";
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 193);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(770, 201);
            this.layoutControlItem3.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem3.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.ParamsNavigationPane;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(770, 193);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // panelControl6
            // 
            this.panelControl6.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder;
            this.panelControl6.Controls.Add(this.CompanyLabelControl);
            this.panelControl6.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelControl6.Location = new System.Drawing.Point(0, 0);
            this.panelControl6.Name = "panelControl6";
            this.panelControl6.Size = new System.Drawing.Size(790, 24);
            this.panelControl6.TabIndex = 0;
            // 
            // CompanyLabelControl
            // 
            this.CompanyLabelControl.Appearance.Font = new System.Drawing.Font("Tahoma", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.CompanyLabelControl.Appearance.Options.UseFont = true;
            this.CompanyLabelControl.Location = new System.Drawing.Point(19, 6);
            this.CompanyLabelControl.Name = "CompanyLabelControl";
            this.CompanyLabelControl.Size = new System.Drawing.Size(207, 16);
            this.CompanyLabelControl.TabIndex = 0;
            this.CompanyLabelControl.Text = "Datos de la Empresa:   {0} - {1}";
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
            this.ribbonPageGroup1.ItemLinks.Add(this.startbarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Proceso";
            // 
            // startbarButtonItem
            // 
            this.startbarButtonItem.Caption = "Iniciar";
            this.startbarButtonItem.Id = 9;
            this.startbarButtonItem.ImageOptions.LargeImage = global::AuditaNET.Properties.Resources.StartProcess;
            this.startbarButtonItem.Name = "startbarButtonItem";
            toolTipTitleItem11.Text = "Iniciar";
            toolTipItem6.LeftIndent = 6;
            toolTipItem6.Text = "Inicia proceso de búsqueda de comprobantes.";
            toolTipTitleItem12.LeftIndent = 6;
            toolTipTitleItem12.Text = "RalleNia";
            superToolTip6.Items.Add(toolTipTitleItem11);
            superToolTip6.Items.Add(toolTipItem6);
            superToolTip6.Items.Add(toolTipSeparatorItem6);
            superToolTip6.Items.Add(toolTipTitleItem12);
            this.startbarButtonItem.SuperTip = superToolTip6;
            this.startbarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.startbarButtonItem_ItemClick);
            // 
            // xANC610011
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(790, 599);
            this.DescripcionFormulario = "Formulario para el Análisis de Metadatos por WS, permite realizar el conteo de los metadatos de un día al realizar una petición por webService. ";
            this.FechaCreacionFormulario = new System.DateTime(2019, 9, 6, 0, 0, 0, 0);
            this.Name = "xANC610011";
            this.ProgramadorAutor = "Ing. Mario Ejemplo";
            this.ProgramadorUltimaModificación = "";
            this.Text = "Análisis Mediante Metadatos SAT [WS]";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.xANC400010_FormClosing);
            this.Load += new System.EventHandler(this.xANC610011_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl1)).EndInit();
            this.panelControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.panelControl7)).EndInit();
            this.panelControl7.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ParamsNavigationPane)).EndInit();
            this.ParamsNavigationPane.ResumeLayout(false);
            this.navigationPage1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupControl4)).EndInit();
            this.groupControl4.ResumeLayout(false);
            this.groupControl4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InitialDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.FinalDateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.groupControl3)).EndInit();
            this.groupControl3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.InvoicesCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReceivedCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ProgresoGroupControl)).EndInit();
            this.ProgresoGroupControl.ResumeLayout(false);
            this.ProgresoGroupControl.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GralProgressBarControl.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.BusqProgressBarControl.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlGroup1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.panelControl6)).EndInit();
            this.panelControl6.ResumeLayout(false);
            this.panelControl6.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        /// <summary>
        /// Container disposed in Dispose when it has been created.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraEditors.PanelControl panelControl1;
        private DevExpress.XtraEditors.PanelControl panelControl7;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraEditors.GroupControl ProgresoGroupControl;
        private DevExpress.XtraEditors.LabelControl TotalLabelControl;
        private DevExpress.XtraEditors.LabelControl ReceivedLabelControl;
        private DevExpress.XtraEditors.LabelControl InvoicesLabelControl;
        private DevExpress.XtraEditors.LabelControl ImportLabelControl;
        private DevExpress.XtraEditors.LabelControl BusquedaLabelControl;
        private DevExpress.XtraEditors.ProgressBarControl GralProgressBarControl;
        private DevExpress.XtraEditors.ProgressBarControl BusqProgressBarControl;
        private DevExpress.XtraEditors.LabelControl labelControl2;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraEditors.DateEdit FinalDateEdit;
        private DevExpress.XtraEditors.DateEdit InitialDateEdit;
        private DevExpress.XtraEditors.CheckEdit ReceivedCheckEdit;
        private DevExpress.XtraEditors.CheckEdit InvoicesCheckEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraEditors.PanelControl panelControl6;
        private DevExpress.XtraEditors.LabelControl CompanyLabelControl;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem startbarButtonItem;
        private DevExpress.XtraBars.Navigation.NavigationPane ParamsNavigationPane;
        private DevExpress.XtraBars.Navigation.NavigationPage navigationPage1;
        private DevExpress.XtraEditors.GroupControl groupControl4;
        private DevExpress.XtraEditors.GroupControl groupControl3;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;

    }
}
