/*
 * Imports metadata text files into the dbMetaDatos table and saves per-day counts of emitted and
 * received records for the configured company. A run starts in the Iniciar handler, which takes
 * Ruta (from its own dialog, the path editor or the caller) and hands it to SaveAnalysis.
 * SaveAnalysis reads every .txt in that folder through FileToTable into the shared TablaTemporal,
 * bulk-copies each emission day into a scratch table, and swaps those rows into dbMetaDatos by
 * UUID. It then counts the stored rows per day and saves the counts through the business layer,
 * while progress goes to two bars, a wait form and a daily log file, all on the UI thread. Three
 * Exec methods send, poll and download a web-service request, and the download one ends in the
 * same SaveAnalysis; in automatic mode the Load handler sets the type and date and clicks Iniciar
 * itself.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using AuditaNET.Classes;
using AuditaNET.Controls;
using LORVAVEX.MINETRA.CoreFoundation;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using DevExpress.Utils;
using DevExpress.XtraTreeList;

namespace AuditaNET.Forms.SATProcess
{
    public partial class xANC610013 : eBookGeneralRibbonForm
    {
        public ctrlProgress SATProgress;

        /// <summary>
        /// Shared buffer: FileToTable appends rows here and returns this same instance,
        /// SaveAnalysis reads it, and the Iniciar handler clears its rows before each run. Its
        /// columns are added lazily on the first read and survive Clear, so the column check in
        /// FileToTable runs only once.
        /// </summary>
        private System.Data.DataTable TablaTemporal = new DataTable();

        /// <summary>
        /// Created on demand by MessageToSplash and disposed by CloseSplash. CloseSplash leaves the
        /// reference set, so the Iniciar handler sets it to null in its finally block and the next
        /// message builds a fresh manager.
        /// </summary>
        private DevExpress.XtraSplashScreen.SplashScreenManager splash = null;
        /// <summary>
        /// Holds the date of the run of rows now being counted in FileToTable. It keeps its value
        /// between calls and between files.
        /// </summary>
        public DateTime fechaInicial;
        /// <summary>
        /// Maps a DateTime key to the number of rows counted for it. AddFechaSolicitud is the only
        /// writer.
        /// </summary>
        IDictionary<DateTime, int> fechaSolicitud = new Dictionary<DateTime, int>();

        public bool IsAuto { get; set; }
        /// <summary>
        /// When the caller sets Ruta before the Iniciar click, the handler skips its file dialog
        /// and uses this path. SaveAnalysis then scans the folder that holds it.
        /// </summary>
        public string Ruta { get; set; }
        /// <summary>
        /// Removed from Ruta to find the folder to scan, so it must be set together with Ruta:
        /// string.Replace throws on a null or empty search value.
        /// </summary>
        public string FileZipName { get; set; }


        public DateTime Fecha { get; set; }

        /// <summary>
        /// Used only in automatic mode: 0 checks Emitidos, 1 checks Recibidos, and any other value
        /// leaves both unchecked.
        /// </summary>
        public int Tipo { get; set; }

        /// <summary>
        /// When false, the Load handler and the Iniciar handler close or fail without a message
        /// box. SaveAnalysis sets it to true on success and shows its own error box either way.
        /// </summary>
        public bool showMessages { get; set; }

        public xANC610013()
        {
            InitializeComponent();
            // FormNameBarStaticItem belongs to the base ribbon form. Load sets the same caption
            // again.
            FormNameBarStaticItem.Caption = this.Name;
        }

        /// <summary>
        /// Returns every dbmetadatos row whose emission date, with the time stripped by
        /// Convert(date, …), equals the given day, ordered by UUID. Both ends of the BETWEEN are
        /// the same day, so exactly one calendar day matches. The '/' in the format is the current
        /// culture's date separator, so the literal depends on the machine culture.
        /// </summary>
        System.Data.DataTable GetMetadatos(DateTime time)
        {
            string query = "select *  from dbmetadatos M where (Convert(date,M.FechaEmision)) between '" + time.ToString("yyyy/MM/dd") + "' and '" + time.ToString("yyyy/MM/dd") + "' order by UUID";
            return LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
        }

        /// <summary>
        /// Can be called many times in a row: the manager is built once, shown only if hidden, and
        /// later calls just replace the caption and description of the visible wait form.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
                splash = new DevExpress.XtraSplashScreen.SplashScreenManager(this, typeof(WaitForm1), false, false);
            if (!splash.IsSplashFormVisible)
                splash.ShowWaitForm();

            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Disposes the manager but keeps the reference. A MessageToSplash call after this needs
        /// splash to be set to null first, as the Iniciar handler's finally block does.
        /// </summary>
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible)
                    splash.CloseWaitForm();
                splash.Dispose();
            }
        }

        /// <summary>
        /// Thirteen columns in a fixed order. FileToTable writes by index 0 to 12, so the order
        /// here must match it. No is an int running number and FechaEmision is typed DateTime; the
        /// other columns hold strings.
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

        /// <summary>
        /// Parses one tilde-separated file into TablaTemporal, one row per record of 11 or 12
        /// fields, and counts rows per emission date into fechaSolicitud. Rows are numbered from 1
        /// again in each file.
        /// </summary>
        private DataTable FileToTable(string path)
        {
            StreamReader sr = null; DataRow row; string line; String[] strArray;
            string linerror;
            try
            {
                if (TablaTemporal.Columns.Count < 1)
                    CargarEstructuraTabla();

                // Before reading, every LF that is not preceded by CR is removed, and the file is
                // rewritten in place. A record broken by a bare line feed therefore becomes one
                // physical line, and the source file on disk is changed for good. A file with LF
                // endings only is read as it is.
                string contenido = System.IO.File.ReadAllText(path);
                if (contenido.Contains("\r\n"))
                    System.IO.File.WriteAllText(path, System.Text.RegularExpressions.Regex.Replace(contenido, @"(?<!\r)\n", ""));
                sr = new StreamReader(path);
                line = string.Empty;
                int i = 1;
                int j = 0;
                string merger = "";

                // The first line is discarded as a header.
                sr.ReadLine();
                while ((line = sr.ReadLine()) != null)
                {
                    // The tilde is the field separator, so a name that holds a tilde would split
                    // into an extra field. Each known fragment is rewritten without its tilde
                    // before the split.
                    if (line.Contains("ENSEN~ANZA"))
                    {
                        line = line.Replace("ENSEN~ANZA", "ENSENANZA");
                    }
                    if (line.Contains("DISEN~O"))
                    {
                        line = line.Replace("DISEN~O", "DISENO");
                    }
                    if (line.Contains("DFARIN~A"))
                    {
                        line = line.Replace("FARIN~A", "FARINA");
                    }
                    if (line.Contains("IN~IGUEZ"))
                    {
                        line = line.Replace("IN~IGUEZ", "INIGUEZ");
                    }
                    if (line.Contains("MONTAN~O"))
                    {
                        line = line.Replace("MONTAN~O", "MONTANO");
                    }
                    if (line.Contains("FARIN~A"))
                    {
                        line = line.Replace("FARIN~A", "FARINA");
                    }

                    strArray = line.Split('~');
                    // Joins a record broken across lines. The earlier part is kept in merger, and
                    // a following line with 10 or fewer fields is appended to it directly. For
                    // example, "A~B~C~D~E" (5 fields) followed by "F~G~H~I~J~K~L" (7 fields)
                    // becomes "A~B~C~D~EF~G~H~I~J~K~L". The two pieces touching at the join form
                    // one field, so 5 + 7 - 1 = 11 fields.
                    if (!string.IsNullOrEmpty(merger) && !string.IsNullOrEmpty(line) && strArray.Length <= 10)
                    {
                        line = merger + line;
                        strArray = line.Split('~');
                    }

                    // Only 11 or 12 fields make a row. The 12th field, FechaCancelacion, is filled
                    // only when present.
                    if (strArray.Length == 12 || strArray.Length == 11)
                    {
                        merger = "";
                        row = TablaTemporal.NewRow();
                        row[0] = i++;
                        // A blank or whitespace-only field leaves its cell DBNull. Field 6 is
                        // still parsed again below with no blank check, so an empty or unparsable
                        // emission date throws and aborts the whole file.
                        if (strArray[0] != null) if (!string.IsNullOrEmpty(strArray[0].ToString().Trim())) { row[1] = strArray[0].ToString(); }
                        if (strArray[1] != null) if (!string.IsNullOrEmpty(strArray[1].ToString().Trim())) { row[2] = strArray[1].ToString(); }
                        if (strArray[2] != null) if (!string.IsNullOrEmpty(strArray[2].ToString().Trim())) { row[3] = strArray[2].ToString(); }
                        if (strArray[3] != null) if (!string.IsNullOrEmpty(strArray[3].ToString().Trim())) { row[4] = strArray[3].ToString(); }
                        if (strArray[4] != null) if (!string.IsNullOrEmpty(strArray[4].ToString().Trim())) { row[5] = strArray[4].ToString(); }
                        if (strArray[5] != null) if (!string.IsNullOrEmpty(strArray[5].ToString().Trim())) { row[6] = strArray[5].ToString(); }
                        if (strArray[6] != null) if (!string.IsNullOrEmpty(strArray[6].ToString().Trim())) { row[7] = strArray[6].ToString(); }
                        // Field 7 is parsed with the current culture before it is stored. A value
                        // that does not parse throws, which ends the file through the catch.
                        if (strArray[7] != null) if (!string.IsNullOrEmpty(strArray[7].ToString().Trim())) { row[8] = Convert.ToDateTime(strArray[7].ToString()); }
                        if (strArray[8] != null) if (!string.IsNullOrEmpty(strArray[8].ToString().Trim())) { row[9] = strArray[8].ToString(); }
                        if (strArray[9] != null) if (!string.IsNullOrEmpty(strArray[9].ToString().Trim())) { row[10] = strArray[9].ToString(); }
                        if (strArray[10] != null) if (!string.IsNullOrEmpty(strArray[10].ToString().Trim())) { row[11] = strArray[10].ToString(); }
                        if (strArray.Length == 12) if (strArray[11] != null) if (!string.IsNullOrEmpty(strArray[11].ToString().Trim())) { row[12] = strArray[11].ToString(); }
                        // Daily counting assumes the file is ordered by FechaEmision. Each time
                        // the date of field 6 changes, the count for the previous date is stored
                        // in fechaSolicitud and counting restarts at 1. If the file is not
                        // ordered, the counts of a repeated date are added together.
                        if (fechaInicial.Date != Convert.ToDateTime(strArray[6].ToString()).Date)
                        {
                            // j is 0 only before the first date change of this call. That first
                            // change just starts the run, and there is no count yet to store.
                            if (j == 0)
                            {
                                fechaInicial = Convert.ToDateTime(strArray[6].ToString());
                                j = 1;
                            }
                            else
                            {
                                // fechaSolicitud is a field that is never cleared, so a date seen
                                // in an earlier file, or in an earlier run, adds to the stored
                                // count.
                                AddFechaSolicitud(fechaInicial, j);
                                j = 1;
                                fechaInicial = Convert.ToDateTime(strArray[6].ToString());
                            }
                        }
                        else
                        {
                            // Within the same date, Emitidos counts every row, and Recibidos adds
                            // one more for each row whose emitter and receiver RFC differ. With
                            // both boxes checked, such a row adds 2. The row that starts a new
                            // date counts as 1 without looking at the boxes.
                            if (InvoicesCheckEdit.Checked) { j++; }
                            if (ReceivedCheckEdit.Checked)
                            {
                                // row[2] is RFCEmisor and row[4] is RfcReceptor. A DBNull cell
                                // becomes "", so a blank RFC on one side only still counts as
                                // different.
                                var rfcE = row[2].ToString().Trim().ToUpper();
                                var rfcR = row[4].ToString().Trim().ToUpper();
                                if (rfcE != rfcR) { j++; }
                            }
                        }

                        TablaTemporal.Rows.Add(row);
                    }
                    else
                    {
                        // A line that does not form a record is logged as an error. If it is not
                        // empty it is kept for joining with the next line, and an empty line drops
                        // any pending piece.
                        if (!string.IsNullOrEmpty(line))
                        {
                            merger = line;
                        }
                        else { merger = ""; }
                        saveLog(line ?? "", "Error");
                    }

                }
                // Stores the count of the last run, which no later date change would flush.
                if (j != 0)
                {
                    AddFechaSolicitud(fechaInicial, j);
                }
                sr.Close();

                return TablaTemporal;
            }
            catch (Exception ex)
            {


                // Only the message is kept and the stack trace is lost. The StreamReader is
                // closed on this path as well.
                if (sr != null) sr.Dispose();
                throw new Exception(string.Format("TextToRow: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Adds to the count already stored for the key or creates it. For example, runs of 3 and
        /// then 2 rows under the same key give 5. The key is matched exactly, time of day included,
        /// and callers pass the full emission time of the first row of the run.
        /// </summary>
        private void AddFechaSolicitud(DateTime fecha, int cantidad)
        {
            int previo;
            if (fechaSolicitud.TryGetValue(fecha, out previo))
                fechaSolicitud[fecha] = previo + cantidad;
            else
                fechaSolicitud.Add(fecha, cantidad);
        }

        /// <summary>
        /// Appends one line, "{now} [type]:message", to a log file under a relative Temp folder.
        /// The folder is resolved against the current working directory, and there is one file per
        /// project code and day. Any failure here is swallowed so logging never stops an import.
        /// </summary>
        public void saveLog(String Message, String type)
        {
            try
            {
                var path = string.Format("Temp/LogMetaDatos-{1}-{0}.txt", DateTime.Now.ToString("yyyyMMdd"), LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                if (!System.IO.Directory.Exists("Temp"))
                    System.IO.Directory.CreateDirectory("Temp");

                if (!File.Exists(path))
                {
                    File.Create(path).Dispose();
                }

                StreamWriter sw = File.AppendText(path);
                sw.Write(string.Format("{0} [{1}]:{2}", DateTime.Now, type, Message));
                sw.WriteLine();
                sw.Flush();

                sw.Close();
            }
            catch (Exception)
            {


            }
        }

        /// <summary>
        /// Creates dbMetaDatos only when no object of that name exists, so an existing table keeps
        /// its data and layout. The scratch table built in CreateDataTableTemp has the same
        /// columns, and insertNewMetadatos relies on that match.
        /// </summary>
        private void CreateTable()
        {
            string stringCon = @"IF NOT EXISTS(SELECT 1 FROM sys.objects WHERE name = 'dbMetaDatos' ) ";
            stringCon += @"BEGIN ";
            stringCon += @"CREATE TABLE dbMetaDatos( ";
            stringCon += @"ID_NUM_DOC INT identity (1,1) PRIMARY KEY, ";

            stringCon += @"UUID nvarchar(40), ";
            stringCon += @"RFCEmisor nvarchar(30) , ";
            stringCon += @"NombreEmisor nvarchar(max) , ";
            stringCon += @"RfcReceptor nvarchar(30) , ";
            stringCon += @"NombreReceptor nvarchar(max) , ";
            stringCon += @"RfcPac nvarchar(30) , ";
            stringCon += @"FechaEmision datetime , ";
            stringCon += @"FechaCertificacionSat nvarchar(30) , ";
            stringCon += @"Monto Float, ";
            stringCon += @"EfectoComprobante nvarchar(30) , ";
            stringCon += @"Estatus int , ";
            stringCon += @"FechaCancelacion nvarchar(30) , ";

            stringCon += @") ";
            stringCon += @"end ";

            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(stringCon, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

        }



        public void SaveAnalysis(string pathZip, string filename)
        {
            try
            {
                CreateTable();
                // The search bar is set to 3 of 3 at the start of saving.
                IncrementProgressGeneral(3, "Finalizado.", 3);

                MessageToSplash("Guardando...", "");
                // The folder is Ruta with the file name removed, for example "dir\meta.txt" minus
                // "meta.txt" gives "dir\". Replace removes every occurrence, so a folder whose
                // name contains the file name is cut as well.
                var pathDirectory = pathZip.Replace(filename, "");

                System.IO.Directory.CreateDirectory(pathDirectory);
                var obj = new CLS_AnalisisMetadatos();
                // Every .txt file in the folder is loaded, not only the chosen one.
                foreach (var file in System.IO.Directory.GetFiles(pathDirectory, "*.txt"))
                {
                    // The case-insensitive match comes from ToUpper, so any file whose path
                    // contains "tercero" in any case is skipped.
                    if (file.ToUpper().Contains("TERCERO")) continue;
                    MessageToSplash("Guardando...", "Leyendo TXT");
                    if (TablaTemporal == null || !(TablaTemporal.Rows.Count > 0))
                    {
                        TablaTemporal = FileToTable(file);
                    }
                    else
                    {
                        TablaTemporal.Merge(FileToTable(file));
                    }

                }
                // Distinct emission days as "yyyy-MM-dd" text. Field<DateTime> throws if any row
                // has a DBNull FechaEmision. The query is lazy, so each of the two loops below
                // runs it again over the current rows.
                var dates = TablaTemporal
                     .AsEnumerable()
                     .Select(row => row.Field<DateTime>("FechaEmision").ToString("yyyy-MM-dd"))
                     .Distinct();
                foreach (var date in dates)
                {

                    MessageToSplash("Guardando...", "Procesando Fecha" + date.ToString());
                    // Each day is replaced in dbMetaDatos separately, with its own scratch-table
                    // cycle.
                    InsertBulk(TablaTemporal, Convert.ToDateTime(date));

                }

                foreach (var date in dates)
                {
                    if (TablaTemporal != null)
                    {
                        if (TablaTemporal.Rows.Count > 0)
                        {
                            DateTime FilterDate = Convert.ToDateTime(date);
                            DateTime dtInitial = new DateTime(FilterDate.Year, FilterDate.Month, FilterDate.Day);



                            // Asks the business layer for the daily records of this single day,
                            // using the same date as both ends of the range. Each returned item
                            // gets an emitted count and a received count below.
                            List<CLS_SatCfdiDiarioInfo> forInvoice = CLS_SatCfdiDiario_BAL.GetDaysFromRank(dtInitial, dtInitial);
                            CLS_SatCfdiDiario_BAL sat = new CLS_SatCfdiDiario_BAL();
                            CLS_CompaniaBAL companys = new CLS_CompaniaBAL();
                            CLS_CompaniaInfo companyinfo = companys.GetCompaniaInfo();
                            foreach (CLS_SatCfdiDiarioInfo item in forInvoice)
                            {
                                InvoicesCheckEdit.Checked = false;
                                // The Emitidos box is reused as a flag: it ends up checked only
                                // when the loaded rows hold at least one row of that day with the
                                // company as emitter.
                                DataRow[] rows = TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", item.Fecha, item.Fecha.AddDays(1).AddSeconds(-1), companyinfo.Rfc));
                                if (rows != null && rows.Length > 0)
                                {
                                    InvoicesCheckEdit.Checked = true;
                                }

                                if (InvoicesCheckEdit.Checked)
                                {
                                    // The count comes from the database, not from the loaded rows,
                                    // so UUIDs stored by earlier imports of the same day are
                                    // included, and each UUID counts once.
                                    var query = "select Count(distinct(M.uuid)) as Total from dbmetadatos M where (Convert(date,M.FechaEmision)) between '" + item.Fecha.ToString("yyyy/MM/dd") + "' and '" + item.Fecha.ToString("yyyy/MM/dd") + "' AND RFCEmisor ='" + (companyinfo.Rfc ?? "").Replace("'", "''") + "'   ";
                                    DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

                                    foreach (DataRow row in dt.Rows)
                                    {
                                        // COUNT always returns exactly one row, so this loop
                                        // assigns Cantidad once.
                                        item.Cantidad = int.Parse(row["Total"].ToString());
                                    }
                                    item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Invoices;
                                    item.MasQuinientos = true;
                                    // A zero count is not saved, so a day with no emitted records
                                    // leaves no emitted entry.
                                    if (item.Cantidad > 0)
                                        sat.Save(item);
                                }


                                ReceivedCheckEdit.Checked = true;
                                DataRow[] _rows = TablaTemporal.Select(string.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{2}'", item.Fecha, item.Fecha.AddDays(1).AddSeconds(-1), companyinfo.Rfc));
                                if (_rows != null && _rows.Length > 0)
                                {
                                    ReceivedCheckEdit.Checked = true;
                                }

                                if (ReceivedCheckEdit.Checked)
                                {
                                    // Counts distinct UUIDs of the day where the company is the
                                    // receiver but not the emitter, so records the company sent to
                                    // itself are left out.
                                    var query = "select Count(distinct(M.uuid))  as Total from dbmetadatos M where (Convert(date,M.FechaEmision)) between '" + item.Fecha.ToString("yyyy/MM/dd") + "' and '" + item.Fecha.ToString("yyyy/MM/dd") + "' AND RFCEmisor <>'" + (companyinfo.Rfc ?? "").Replace("'", "''") + "' AND RFCReceptor like '" + (companyinfo.Rfc ?? "").Replace("'", "''") + "'  ";
                                    DataTable dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);
                                    foreach (DataRow row in dt.Rows)
                                    {
                                        item.Cantidad = int.Parse(row["Total"].ToString());
                                    }
                                    item.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Receive;
                                    item.MasQuinientos = true;
                                    if (item.Cantidad > 0)
                                        sat.Save(item);
                                }
                            }


                        }
                    }

                }




                startbarButtonItem.Enabled = true;
                IncrementProgress(1, "COMPLETADO", 1);
                CloseSplash();

                // Any later run by this instance will show its messages.
                showMessages = true;

                MessageBox.Show("Proceso finalizado correctamente", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);

                // Closes the form after the success message. The Iniciar handler's finally calls
                // Close again.
                Close();
            }
            catch (Exception ex)
            {

                // This box appears even when showMessages is false. The caller then gets the
                // message again, wrapped.
                MessageBox.Show(ex.Message);
                throw new Exception(string.Format("SaveAnalysis: {0}", ex.Message));

            }


        }

        public void BulkIns(string tableName, System.Data.DataTable dt)
        {


            try
            {
                // The copy goes through CONN_STRING_BOOK, while the scratch table is created, read
                // and dropped through SystemConnectionString. Both must reach the same database
                // for insertNewMetadatos to see the rows.
                using (SqlBulkCopy cp = new SqlBulkCopy(LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK))
                {

                    // Columns are mapped by name, so renaming a column in CargarEstructuraTabla
                    // requires the same change here.
                    cp.ColumnMappings.Add("UUID", "UUID");
                    cp.ColumnMappings.Add("RFCEmisor", "RFCEmisor");
                    cp.ColumnMappings.Add("NombreEmisor", "NombreEmisor");
                    cp.ColumnMappings.Add("RfcReceptor", "RfcReceptor");
                    cp.ColumnMappings.Add("NombreReceptor", "NombreReceptor");
                    cp.ColumnMappings.Add("RfcPac", "RfcPac");
                    cp.ColumnMappings.Add("FechaEmision", "FechaEmision");
                    cp.ColumnMappings.Add("FechaCertificacionSat", "FechaCertificacionSat");
                    cp.ColumnMappings.Add("Monto", "Monto");
                    cp.ColumnMappings.Add("EfectoComprobante", "EfectoComprobante");
                    cp.ColumnMappings.Add("Estatus", "Estatus");
                    cp.ColumnMappings.Add("FechaCancelacion", "FechaCancelacion");
                    cp.DestinationTableName = tableName;


                    // One batch holds the whole day's rows.
                    cp.BatchSize = dt.Rows.Count;
                    // The timeout is in seconds, about 2.8 hours.
                    cp.BulkCopyTimeout = 9999;
                    cp.WriteToServer(dt);
                    cp.Close();
                }
            }
            catch (Exception ex)
            {
                saveLog(ex.Message, "Error");

                throw new Exception("BULK():" + ex.Message);
            }

        }

        /// <summary>
        /// Moves one day's rows into dbMetaDatos: rebuild the scratch table, bulk copy into it,
        /// swap the rows in by UUID, then drop it. On an error the drop is skipped, and the next
        /// call's CreateDataTableTemp drops the leftover table first.
        /// </summary>
        private void InsertBulk(DataTable tablaTemporal, DateTime FilterDate)
        {
            // The name is fixed, so every call drops and rebuilds the same table.
            string nameTable = "dbMetadatosTemp";
            try
            {


                CreateDataTableTemp(nameTable);

                string FilterMetaDatos = "FechaEmision  >= #" + FilterDate.ToString("MM/dd/yyyy 00:00:00", System.Globalization.CultureInfo.InvariantCulture) + "# AND FechaEmision <= #" + FilterDate.ToString("MM/dd/yyyy 23:59:59", System.Globalization.CultureInfo.InvariantCulture) + "#";
                // DataTable expressions read #…# date literals in invariant month/day/year form,
                // so a day-first machine culture cannot swap day and month. The upper bound is
                // 23:59:59 of the same day.
                DataRow[] rows = tablaTemporal.Select("FechaEmision  >= #" + FilterDate.ToString("MM/dd/yyyy 00:00:00", System.Globalization.CultureInfo.InvariantCulture) + "# AND FechaEmision <= #" + FilterDate.ToString("MM/dd/yyyy 23:59:59", System.Globalization.CultureInfo.InvariantCulture) + "#");
                // CopyToDataTable throws InvalidOperationException when no row matches.
                var dt = rows.CopyToDataTable();
                // The running number has no column in the scratch table.
                dt.Columns.Remove("No");
                MessageToSplash("Guardando...", "Bulk()");
                BulkIns(nameTable, dt);
                MessageToSplash("Guardando...", "Insertando nuevos Metadatos");
                insertNewMetadatos(nameTable, FilterDate);

                DropTableTemp(nameTable);
            }
            catch (Exception ex)
            {

                throw new Exception("InsertBulk(): " + ex.Message);
            }


        }

        /// <summary>
        /// Runs one batch in a transaction. Every dbMetaDatos row whose UUID is in the scratch
        /// table is deleted, then all scratch rows are inserted. Re-importing a day therefore
        /// replaces its records instead of duplicating them: a UUID stored once and loaded once is
        /// still stored once. A UUID repeated in the file is stored as many times as it appears.
        /// </summary>
        private void insertNewMetadatos(string nameTable, DateTime FilterDate)
        {
            try
            {
                string query = "BEGIN TRANSACTION [Tran1]";
                query += " ";
                query += " BEGIN TRY ";
                query += " ";
                query += " delete  dbMetaDatos  WHERE UUID IN (SELECT UUID FROM " + nameTable + ")";
                query += "insert into dbMetaDatos (UUID,RFCEmisor,NombreEmisor,RfcReceptor,NombreReceptor,RfcPac,FechaEmision,FechaCertificacionSat,Monto,EfectoComprobante,Estatus,fechacancelacion) ";
                query += "select Tm.UUID,Tm.RFCEmisor,Tm.NombreEmisor,Tm.RfcReceptor,Tm.NombreReceptor,Tm.RfcPac,Tm.FechaEmision,Tm.FechaCertificacionSat,Tm.Monto,Tm.EfectoComprobante,Tm.Estatus,Tm.fechacancelacion from " + nameTable + " Tm ";
                query += " ";
                query += " COMMIT TRANSACTION [Tran1] ";
                query += " ";
                query += " END TRY ";
                query += " ";
                query += " BEGIN CATCH ";
                query += " ";
                query += " ROLLBACK TRANSACTION [Tran1] ";
                query += " drop table dbMDTemp ";
                query += " drop table " + nameTable + " ";
                query += " ";
                query += " END CATCH   ";
                query += " ";

                LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString, 999);

            }
            catch (Exception ex)
            {

                throw new Exception("insertNewMetadatos(): " + ex.Message);
            }

        }

        /// <summary>
        /// Drops the table if it exists, then creates it. After the drop the IF NOT EXISTS test
        /// always passes, so the table always starts empty with the dbMetaDatos layout.
        /// </summary>
        private void CreateDataTableTemp(string NameTableTemp)
        {

            string stringCon = @"IF EXISTS(SELECT 1 FROM sys.objects WHERE name = '" + NameTableTemp + "' ) ";
            stringCon += @" BEGIN ";
            stringCon += @" drop table " + NameTableTemp + " ";
            stringCon += @" end ";
            stringCon += @"IF NOT EXISTS(SELECT 1 FROM sys.objects WHERE name = '" + NameTableTemp + "' ) ";
            stringCon += @"BEGIN ";
            stringCon += @"CREATE TABLE " + NameTableTemp + "( ";
            stringCon += @"ID_NUM_DOC INT identity (1,1) PRIMARY KEY, ";

            stringCon += @"UUID nvarchar(40), ";
            stringCon += @"RFCEmisor nvarchar(30) , ";
            stringCon += @"NombreEmisor nvarchar(max) , ";
            stringCon += @"RfcReceptor nvarchar(30) , ";
            stringCon += @"NombreReceptor nvarchar(max) , ";
            stringCon += @"RfcPac nvarchar(30) , ";
            stringCon += @"FechaEmision datetime , ";
            stringCon += @"FechaCertificacionSat nvarchar(30) , ";
            stringCon += @"Monto Float, ";
            stringCon += @"EfectoComprobante nvarchar(30) , ";
            stringCon += @"Estatus int , ";
            stringCon += @"FechaCancelacion nvarchar(30) , ";

            stringCon += @") ";
            stringCon += @"end ";

            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(stringCon, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

        }


        public void DropTableTemp(string NameTableTemp)
        {
            // Fails if the table does not exist.
            string stringCon = " drop table " + NameTableTemp;
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(stringCon, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

        }

        /// <summary>
        /// Deletes from dbmetadatos each loaded row of the day whose UUID is already stored for
        /// that day. The lookup is against the day's rows fetched once by GetMetadatos. There is
        /// one DELETE per match, and when the day has no stored rows nothing is checked.
        /// </summary>
        private void DeleteMetaDatosDuplicados(DataTable tablaTemporal, DateTime FilterDate)
        {
            DataTable dtMetadatos = GetMetadatos(FilterDate);

            string FilterMetaDatos = "FechaEmision  >= #" + FilterDate.ToString("MM/dd/yyyy 00:00:00", System.Globalization.CultureInfo.InvariantCulture) + "# AND FechaEmision <= #" + FilterDate.ToString("MM/dd/yyyy 23:59:59", System.Globalization.CultureInfo.InvariantCulture) + "#";
            DataRow[] rows = tablaTemporal.Select("FechaEmision  >= #" + FilterDate.ToString("MM/dd/yyyy 00:00:00", System.Globalization.CultureInfo.InvariantCulture) + "# AND FechaEmision <= #" + FilterDate.ToString("MM/dd/yyyy 23:59:59", System.Globalization.CultureInfo.InvariantCulture) + "#");
            if (dtMetadatos.Rows.Count > 0)
            {
                foreach (DataRow row in rows)
                {
                    DataRow[] dtrow = dtMetadatos.Select("UUID = '" + row["UUID"].ToString() + "'");
                    if (dtrow.Count() > 0)
                    {
                        DeleteMeta(dtrow[0]["UUID"].ToString());
                    }
                }
            }
        }

        /// <summary>
        /// The argument is a UUID value. Quotes are doubled before it is placed in the pattern.
        /// </summary>
        private void DeleteMeta(string Id_Num_Doc)
        {
            string query = "delete dbmetadatos where UUID LIKE '" + (Id_Num_Doc ?? "").Replace("'", "''") + "'";
            LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteNonQuery(query, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString);

        }

        private void IncrementProgress(int i, string uuid, int total)
        {
            // Drives the lower bar and its label. For example, i = 1 and total = 3 give 33.3. The
            // division is done in double, so total 0 gives NaN rather than an exception. DoEvents
            // lets the bar repaint during the long work on the UI thread, and it also lets other
            // UI events run in between.
            GralProgressBarControl.EditValue = ((double)i / total) * 100;
            ImportLabelControl.Text = string.Format("Progreso de Importación {0} de {1} [{2}]", i, total, uuid);
            Application.DoEvents();
        }

        private void IncrementProgressGeneral(int i, string msj, int total)
        {
            // Same calculation for the upper bar and the search label, which the Exec methods step
            // through 0, 1, 2 of 3 and SaveAnalysis sets to 3 of 3.
            BusqProgressBarControl.EditValue = ((double)i / total) * 100;
            BusquedaLabelControl.Text = string.Format("Progreso de Busqueda: {0}", msj);
            Application.DoEvents();
        }

        private DateTime GetFechaInicial()
        {
            DateTime time;
            time = new DateTime();
            // Combines the day of the date editor with the three spin values. For example, hour
            // 13, minute 5 and second 0 give 13:05:00 on that day. A null EditValue converts to 0,
            // and the spin MaxValue limits of 23 and 59 keep the constructor in range.
            time = new DateTime(InitialDateEdit.DateTime.Year, InitialDateEdit.DateTime.Month, InitialDateEdit.DateTime.Day, Convert.ToInt32(HoraInicialSpinEdit.EditValue), Convert.ToInt32(MinutoInicialSpinEdit.EditValue), Convert.ToInt32(SegundoInicialSpinEdit.EditValue));

            return Convert.ToDateTime(time.ToString("s"));
        }

        private DateTime GetFechaFinal()
        {
            DateTime time;
            time = new DateTime();
            time = new DateTime(FinalDateEdit.DateTime.Year, FinalDateEdit.DateTime.Month, FinalDateEdit.DateTime.Day, Convert.ToInt32(HoraFinalSpinEdit.EditValue), Convert.ToInt32(MinutoFinalSpinEdit.EditValue), Convert.ToInt32(SegundoFinalSpinEdit.EditValue));

            return Convert.ToDateTime(time.ToString("s"));
        }

        private void CargarHoraInicial(DateTime time)
        {
            // The time of day passed in is ignored: the start is always 00:00:00.
            time = new DateTime(time.Year, time.Month, time.Day, 0, 0, 0);
            HoraInicialSpinEdit.EditValue = time.Hour;
            MinutoInicialSpinEdit.EditValue = time.Minute;
            SegundoInicialSpinEdit.EditValue = time.Second;
        }

        private void CargarHoraFinal(DateTime time)
        {
            // The end is always 23:59:59, so the two loaders together cover one full day.
            time = new DateTime(time.Year, time.Month, time.Day, 23, 59, 59);
            HoraFinalSpinEdit.EditValue = time.Hour;
            MinutoFinalSpinEdit.EditValue = time.Minute;
            SegundoFinalSpinEdit.EditValue = time.Second;
        }

        private void ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                IncrementProgressGeneral(0, "Enviando Solicitud", 3);
                MessageToSplash("Enviando Solicitud..", "");
                // The request asks for metadata. The helper fills the request info through the ref
                // parameter, and a non-empty returned string is turned into an exception.
                string error = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, Requester.TipoDescargaMasivaTerceros.Metadata);

                if (!string.IsNullOrEmpty(error))
                    throw new Exception(error);
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", ex.Message));
            }
        }

        private CLS_VerificacionInfo ExecVerificarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                IncrementProgressGeneral(1, "Verificando Solicitud", 3);

                CLS_VerificacionInfo SATWSVerificacionInfo = null;
                // Counts verification attempts, up to 10.
                var contador = 0;
                do
                {
                    MessageToSplash("Verificando..", "");
                    SATWSVerificacionInfo = CLS_SATWSProcess.VerifyRequestWSSAT(ref SATWSSolicitudInfo);
                    contador++;

                    // Finished only when a verification result came back and the status is
                    // Terminada. A Rechazada status stops the polling as well.
                    if (SATWSVerificacionInfo != null && SATWSSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Terminada) { break; }

                    if (SATWSSolicitudInfo.EstatusAuditaNET == SolicitudSAT.Status.Rechazada)
                    {
                        break;
                    }
                    else
                    {
                        MessageToSplash("Verificando Solicitud", string.Format("Reintento [{0}], espere un minuto.", contador));
                        // The wait is one minute on the UI thread. The sleep runs before the loop
                        // test, so ten unfinished attempts take ten calls and about ten minutes in
                        // all. The last result is returned even when it is unfinished or rejected.
                        System.Threading.Thread.Sleep(1 * 60 * 1000);
                    }

                }
                while (contador < 10 && (SATWSVerificacionInfo == null || (SATWSVerificacionInfo != null && SATWSSolicitudInfo.EstatusAuditaNET != SolicitudSAT.Status.Terminada)));

                return SATWSVerificacionInfo;
            }
            catch (Exception ex)
            {
                CloseSplash();
                throw new Exception(string.Format("ExecVerificarSolicitud: {0}", ex.Message));
            }

        }

        private void ExecDescargarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo, CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                IncrementProgressGeneral(2, "Descargando...", 3);
                MessageToSplash("Descargando..", "");
                // Downloads are kept under the application folder, in Importacion
                // xml\DescargasZip\Metadatos.
                var rutaZip = string.Format("{0}\\Importacion xml\\DescargasZip\\Metadatos\\", Application.StartupPath);
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    var error = string.Empty;
                    // Only the first package listed by the verification is downloaded.
                    CLS_DescargaInfo descargaInfo = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref SATWSSolicitudInfo, rutaZip, ref error, iVerificacion.Paquetes[0]);

                    if (!string.IsNullOrEmpty(error))
                        throw new Exception(error);
                    if (descargaInfo != null)
                    {

                        // Renames the zip before SaveAnalysis, which then scans the folder of the
                        // new path.
                        renameZip(ref descargaInfo, SATWSSolicitudInfo);
                        SaveAnalysis(descargaInfo.RutaZip, descargaInfo.NombreZip);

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

        private void renameZip(ref CLS_DescargaInfo DescargaInfo, CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (DescargaInfo != null && !string.IsNullOrEmpty(DescargaInfo.RutaZip) && !string.IsNullOrEmpty(DescargaInfo.NombreZip))
                {
                    // The new name is built as requester RFC, initial date as ddMMyy, then E when
                    // the Emitidos box is checked and R otherwise, for example "ABC_ddMMyy_E.zip".
                    var name = string.Format("{0}_{1}_{2}.zip", SolicitudInfo.RFCSolicitante, SolicitudInfo.FechaInicial.ToString("ddMMyy"), InvoicesCheckEdit.Checked ? "E" : "R");
                    var pathOld = DescargaInfo.RutaZip;
                    // Replace swaps every occurrence of the old name in the path, not only the
                    // file part.
                    DescargaInfo.RutaZip = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, name);
                    DescargaInfo.NombreZip = name;

                    // File.Move throws if a file with the new name already exists, for example
                    // when the same day and type are downloaded twice.
                    File.Move(pathOld, DescargaInfo.RutaZip);


                }
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("renameZip: {0}", ex.Message));
            }

        }

        #region "FormEvents"

        private void xANC610013_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;

                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                // Company data is kept in a static shared with the rest of the web-service
                // process. The form closes when it is missing.
                CLS_SATProcess.CompanyInfo = CompaniaBAL.GetCompaniaInfo();

                bool valida = true;

                if (CLS_SATProcess.CompanyInfo == null)
                    valida = false;

                if (!valida)
                {
                    if (showMessages)
                        MessageBox.Show("Falta configurar datos de la Empresa", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                    return;
                }

                CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
                CLS_SATProcess.GeneralConfig = generalConfigBAL.GetGeneralConfigInfo();

                bool valida2 = true;

                if (CLS_SATProcess.GeneralConfig == null)
                    valida2 = false;

                // These checks apply only when GeneralConfig exists.
                if (CLS_SATProcess.GeneralConfig != null && !(CLS_SATProcess.GeneralConfig.Id > 0))
                    valida2 = false;

                // The general config must also have an Id above 0 and a non-empty ContrasenaSAT,
                // or the form closes.
                if (CLS_SATProcess.GeneralConfig != null && string.IsNullOrEmpty(CLS_SATProcess.GeneralConfig.ContrasenaSAT))
                    valida2 = false;

                if (!valida2)
                {
                    if (showMessages)
                        MessageBox.Show("Falta guardar la configuración general", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                    return;
                }

                // Fills the {0} and {1} placeholders of the designer text with RFC and company
                // name. After this the placeholders are gone, so a second call would change
                // nothing.
                CompanyLabelControl.Text = string.Format(CompanyLabelControl.Text, CLS_SATProcess.CompanyInfo.Rfc, CLS_SATProcess.CompanyInfo.RazonSocial);

                InitialDateEdit.EditValue = DateTime.Today;
                FinalDateEdit.EditValue = DateTime.Today;

                // Both editors start today, spanning 00:00:00 to 23:59:59.
                CargarHoraInicial(InitialDateEdit.DateTime);
                CargarHoraFinal(FinalDateEdit.DateTime);

                if (IsAuto)
                {
                    // Fecha replaces the date of both editors, while the full-day hours set above
                    // stay.
                    InvoicesCheckEdit.Checked = Tipo == 0;
                    ReceivedCheckEdit.Checked = Tipo == 1;

                    InitialDateEdit.DateTime = Fecha;
                    FinalDateEdit.DateTime = Fecha;

                    // Runs the Iniciar handler synchronously inside Load. That handler closes the
                    // form when it ends.
                    startbarButtonItem.PerformClick();
                }
            }
            catch (Exception)
            {

                // Any failure during load closes the form without a message.
                Close();
            }
        }

        private void xANC400010_FormClosing(object sender, FormClosingEventArgs e)
        {

        }
        #endregion
        #region "EventSender"

        /// <summary>
        /// Runs one import and then closes the form, whatever the outcome.
        /// </summary>
        private void startbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                // When Ruta is already set, as in automatic mode, no dialog opens. If the dialog
                // is cancelled, nothing is saved.
                if (string.IsNullOrEmpty(Ruta))
                {
                    using (OpenFileDialog openFileDialog = new OpenFileDialog())
                    {
                        openFileDialog.InitialDirectory = "c:\\";
                        openFileDialog.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*";
                        openFileDialog.FilterIndex = 2;
                        openFileDialog.RestoreDirectory = true;

                        if (openFileDialog.ShowDialog() == DialogResult.OK)
                        {
                            Ruta = openFileDialog.FileName;
                            FileZipName = openFileDialog.SafeFileName;
                        }
                        else return;
                    }

                }



                string nombreArchivo = null;
                nombreArchivo = System.IO.Path.GetFileName(Ruta);
                // Removes the rows but keeps the columns, so FileToTable does not add them again.
                TablaTemporal.Clear();
                SaveAnalysis(Ruta, FileZipName);
                startbarButtonItem.Enabled = false;
            }
            catch (Exception ex)
            {

                if (showMessages)
                    MessageBox.Show(string.Format("startbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {

                // The finally also runs on the early return of a cancelled dialog. It resets the
                // dates, hours, bars and check boxes, and the form is closed in every case.
                CloseSplash();
                InitialDateEdit.EditValue = DateTime.Today;
                FinalDateEdit.EditValue = DateTime.Today;

                CargarHoraInicial(InitialDateEdit.DateTime);
                CargarHoraFinal(FinalDateEdit.DateTime);
                startbarButtonItem.Enabled = true;
                IncrementProgress(0, "", 0);
                IncrementProgressGeneral(0, "", 0);
                ImportLabelControl.Text = "Progreso de Análisis Por Día";

                ReceivedCheckEdit.Checked = false;
                InvoicesCheckEdit.Checked = false;
                // CloseSplash disposed the manager, so dropping the reference makes the next
                // MessageToSplash create a new one.
                splash = null;
                Close();
            }


        }

        /// <summary>
        /// True when at least one of the two type boxes is checked.
        /// </summary>
        private bool ValidarCheck()
        {
            if (ReceivedCheckEdit.Checked)
                return true;

            if (InvoicesCheckEdit.Checked)
                return true;

            return false;
        }
        #endregion
        private void RibbonControl_Click(object sender, EventArgs e)
        {

        }

        private void DirectoriobuttonEdit_EditValueChanged(object sender, EventArgs e)
        {

        }

        private void DirectoriobuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {

        }

        /// <summary>
        /// Opens the designer's openFileDialog1 with a filter built from the extension. For
        /// example, "txt" gives "txt files (*.txt)|*.txt|All files (*.*)|*.*". On OK it sets Ruta
        /// and FileZipName, so a later Iniciar click skips its own dialog. Cancel and errors return
        /// an empty string, and errors also show their stack trace.
        /// </summary>
        private string GetPath(string filter)
        {
            try
            {
                OpenFileDialog openFileDialog = new OpenFileDialog();
                openFileDialog1.Filter = filter + " files (*." + filter + ")|*." + filter + "|All files (*.*)|*.*";
                openFileDialog = openFileDialog1;

                if (openFileDialog.ShowDialog() == DialogResult.OK)
                {
                    Ruta = openFileDialog.FileName;
                    FileZipName = openFileDialog.SafeFileName;
                    return openFileDialog.FileName;
                }
                else return string.Empty;
            }
            catch (Exception ex)
            {

                MessageBox.Show(ex.Message + Environment.NewLine + ex.StackTrace, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

            return string.Empty;
        }

        private void DirectoriobuttonEdit_ButtonClick_1(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {

        }

        private void DirectoriobuttonEdit_ButtonPressed(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {

            // An empty result, from cancel or an error, leaves the editor text unchanged.
            var pathfFile = GetPath("txt");
            if (!string.IsNullOrEmpty(pathfFile))
            {
                DirectoriobuttonEdit.Text = pathfFile;
            }
        }
    }
}
