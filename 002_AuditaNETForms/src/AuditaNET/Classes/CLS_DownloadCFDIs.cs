/*
 * Downloads the XML files of invoices (CFDIs) found for one SAT process, batch by batch, into
 * per-process folders, and records each result in the SATProcessCFDI and SATProcess tables.
 * Construction runs the whole job: it loads or creates today's download-lock record and, unless
 * that record is blocked, calls DownloadCFDIs. That method polls the database for pending rows and
 * hands each batch to TryToDownload, which retries ParallelDownload. ParallelDownload fetches the
 * files in parallel and then checks each file one at a time with WaitToReady and IsXmlValid.
 * Shared fields carry the retry count, the per-day download total, the failed-check history and a
 * marker message that tells the outer layers a new process was launched to continue.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using System.Windows.Forms;
using System.IO;
using System.Net;
using LORVAVEX.EVRERA;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATProcess;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;

namespace AuditaNET.Classes
{
    /// <summary>
    /// Work starts in the constructor, so a caller only builds an instance with a process id;
    /// status and errors are reported through database updates, not return values.
    /// </summary>
    class CLS_DownloadCFDIs
    {
        #region Atributos
        /// <summary>
        /// Set by DownloadCFDIs to the configured folder plus the process id, e.g. folder
        /// C:\CFDI\Emitidas and process 42 give C:\CFDI\Emitidas\42; empty until then.
        /// </summary>
        private string RutaFactEmitidas = String.Empty;
        private string RutaFactRecibidas = String.Empty;
        private CLS_GeneralConfig_BAL GeneralConfigBAL;
        private CLS_GeneralConfig_Info GeneralConfigInfo;
        /// <summary>
        /// Per-day record holding the day's download total and whether downloading is blocked with
        /// a message; reloaded by id before each update so increments build on the stored value.
        /// </summary>
        private CLS_BloqueoDescargas_Info BloqueoDescargasInfo = null;
        private CLS_BloqueoDescargas_BAL BloqueoDescargasBAL = null;
        /// <summary>
        /// Holds one entry per failed readiness or parse check of a UUID, so a UUID can appear up
        /// to three times; it survives across batches because failed rows come back in later
        /// batches.
        /// </summary>
        private List<string> NoValidCFDIList = new List<string>();

        /// <summary>
        /// Rows requested per database poll in DownloadCFDIs.
        /// </summary>
        int BatchSize = 100;
        int BatchNumber = 1;
        /// <summary>
        /// Counts consecutive failed batch attempts in TryToDownload; reset to zero only after a
        /// batch succeeds.
        /// </summary>
        int IntentosDescarga = 0;
        /// <summary>
        /// Once this many fetched rows have been counted, DownloadCFDIs starts a fresh download
        /// process and stops this one.
        /// </summary>
        int MaxFilesForProcess = 1000;
        private int ProcessId = 0;
        public string ConnectionString { get; set; }
        /// <summary>
        /// Exception message used as a marker: when it is seen, the constructor and the finally
        /// block in DownloadCFDIs skip their error comment and finishing steps, because a new
        /// process carries on.
        /// </summary>
        string MssgProcessNew = "ProcesoDescargaNuevo";
        string ErrorMssg = String.Empty;

        /// <summary>
        /// Values match both the CFDIType column of SATProcessCFDI and the number
        /// GetDownloadCFDITypes returns; only Emitidos and Recibidos map to a folder for a single
        /// row.
        /// </summary>
        private enum TipoComprobante
        { 
            Emitidos = 0
            , Recibidos = 1
            , Ambos = 2
        }
        private TipoComprobante ProcessingCFDIType;

        /// <summary>
        /// Suffix counter shared by the table and relation renaming handlers while IsXmlValid reads
        /// a file; reset to zero at the start of each read.
        /// </summary>
        int DataSetCounter = 0;
        /// <summary>
        /// Sum of row counts of the batches fetched after the first one; compared with
        /// MaxFilesForProcess.
        /// </summary>
        int ContFilesProcessed = 0;
        int IDBloqueoDescargaActual;

        /// <summary>
        /// Text searched for in a downloaded file; its presence means the portal returned its
        /// daily-limit page instead of an XML.
        /// </summary>
        string Limit2000Mssg = "Ya no puedes descargar más documentos. Por seguridad únicamente se permite descargar un máximo de 2,000 archivos por día.";
        /// <summary>
        /// Exception message that ParallelDownload throws after recording the block, and that
        /// TryToDownload looks for to stop retrying.
        /// </summary>
        string Limit2000Code = "Limite2000";
        /// <summary>
        /// Message text cut from the limit page; non-empty only after a limit page was found in the
        /// current batch.
        /// </summary>
        string LimitGralMssg = string.Empty;
        /// <summary>
        /// Read from the SATProcess row; when true, files are downloaded even if the UUID already
        /// exists in the master store.
        /// </summary>
        bool Overwrite = false;
        /// <summary>
        /// Set by GetFoundedCFDIs when its query throws, which keeps the polling loop in
        /// DownloadCFDIs running so the query is tried again.
        /// </summary>
        bool FoundedCFDIsFailed = false;

        #endregion Atributos

        #region Constructor
        /// <summary>
        /// At construction ConnectionString has not been assigned yet, so the global system
        /// connection string is used for every query this instance makes.
        /// </summary>
        public CLS_DownloadCFDIs(int ProcessId)
        {
            try
            {
                if (string.IsNullOrEmpty(ConnectionString))
                {
                    ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
                }
                this.ProcessId = ProcessId;

                BloqueoDescargasBAL = new CLS_BloqueoDescargas_BAL("");
                // Looks up the lock record for today; downloads stop for the rest of the day once
                // a record is marked blocked.
                BloqueoDescargasInfo = BloqueoDescargasBAL.GetEntityObjectByDay(DateTime.Today);
                
                if (BloqueoDescargasInfo == null)
                {
                    BloqueoDescargasInfo = new CLS_BloqueoDescargas_Info();
                    BloqueoDescargasInfo.Dia = DateTime.Today;
                    BloqueoDescargasInfo.Bloqueado = false;
                    BloqueoDescargasInfo.Mensaje = String.Empty;
                    BloqueoDescargasInfo.TotalDescargados = 0;
                    // A new day starts unblocked with a zero total; the id returned by Save is
                    // kept so later updates reload the same record.
                    IDBloqueoDescargaActual = BloqueoDescargasBAL.Save(BloqueoDescargasInfo);
                    DownloadCFDIs();
                }
                else
                {
                    IDBloqueoDescargaActual = BloqueoDescargasInfo.ID;
                    if (!BloqueoDescargasInfo.Bloqueado)
                    {
                        //descargar XMLs
                        DownloadCFDIs();
                    }
                }
            }
            catch (Exception ex)
            {
                // ErrorMssg holds the inner message saved by DownloadCFDIs; when it is the
                // new-process marker the job moved on and no error comment is written.
                if (!ErrorMssg.Contains(MssgProcessNew))
                {
                    // Overwrites the process comment with the message prefixed by Descarga: and
                    // cut to 399 characters.
                    SetSatProcessComment(ProcessId, LORVAVEX.EVRERA.Funciones.StringLimit(String.Format("Descarga:{0}", ex.Message), 399, "..."));
                }
            }
        }
        #endregion Constructor

        #region Métodos

        /// <summary>
        /// Handler shaped for file-system Created events: the created file's name without extension
        /// is taken as the UUID and marked downloaded with status OK.
        /// </summary>
        private void onCreated(object sender, FileSystemEventArgs e)
        {
            try
            {
                string FileName = Path.GetFileNameWithoutExtension(e.Name).ToString();

                SetCFDIDownloadStatus(ProcessId, FileName, true, "OK");
            }
            catch (Exception ex)
            {
                try
                {
                    DirectoryInfo dirInfo = new DirectoryInfo(Path.GetDirectoryName(e.FullPath));

                    // The log file goes into the parent of the folder holding the file, e.g. a
                    // file in ...\Emitidas\42 logs to ...\Emitidas\LOG.txt, one line per failure
                    // with the path and the message.
                    string LogPath = Path.Combine(dirInfo.Parent.FullName, "LOG.txt");

                    if (!File.Exists(LogPath))
                    {
                        File.Create(LogPath).Close();
                    }
                    File.AppendAllLines(LogPath, new string[] { string.Format("{0} - {1}", e.FullPath, ex.Message) });
                }
                catch { }
            }
        }

        /// <summary>
        /// Runs as each relation is added while a DataSet reads XML; appends the counter to the
        /// child table and relation names so repeated element names inferred from the file do not
        /// collide.
        /// </summary>
        private void Relations_CollectionChanged(object sender, EventArgs e)
        {
            DataRelation dr = (DataRelation)((System.ComponentModel.CollectionChangeEventArgs)e).Element;
            dr.ChildTable.TableName = dr.ChildTable.TableName + DataSetCounter.ToString();
            dr.RelationName = dr.RelationName + DataSetCounter.ToString();
            DataSetCounter++;
        }

        private void DownloadCFDIs()
        {
            try
            {
                // GetDownloadCFDITypes returns 0, 1 or 2, which selects which folders are prepared
                // below.
                ProcessingCFDIType = (TipoComprobante)GetDownloadCFDITypes(ProcessId);

                GeneralConfigBAL = new CLS_GeneralConfig_BAL();
                GeneralConfigInfo = new CLS_GeneralConfig_Info();

                GeneralConfigInfo = GeneralConfigBAL.GetGeneralConfigInfo();

                // Each process writes into its own subfolder so files from different processes
                // never share a folder.
                RutaFactEmitidas = Path.Combine(Path.GetFullPath(GeneralConfigInfo.FolderFacturasEmitidas), ProcessId.ToString());
                RutaFactRecibidas = Path.Combine(Path.GetFullPath(GeneralConfigInfo.FolderFacturasRecibidas), ProcessId.ToString());

                if (ProcessingCFDIType == TipoComprobante.Emitidos || ProcessingCFDIType == TipoComprobante.Ambos)
                {
                    if (!Directory.Exists(RutaFactEmitidas))
                    {
                        Directory.CreateDirectory(RutaFactEmitidas);
                    }
                }

                if (ProcessingCFDIType == TipoComprobante.Recibidos || ProcessingCFDIType == TipoComprobante.Ambos)
                {
                    if (!Directory.Exists(RutaFactRecibidas))
                    {
                        Directory.CreateDirectory(RutaFactRecibidas);
                    }
                }

                // A process with no SATProcess row skips the loop but still goes through the
                // finishing steps in the finally block.
                DataTable SATProcess = GetSATProcess(ProcessId);

                bool SearchFinished = false;
                string Cookie = string.Empty;
                DataTable TableCFDIs = null;

                if (SATProcess.Rows.Count > 0)
                {
                    SearchFinished = Convert.ToBoolean(SATProcess.Rows[0]["SearchFinished"]);
                    Cookie = Convert.ToString(SATProcess.Rows[0]["Cookie"]);
                    Overwrite = Convert.ToBoolean(SATProcess.Rows[0]["Overwrite"]);
                    TableCFDIs = GetFoundedCFDIs(ProcessId, BatchSize, String.Empty);

                    if (TableCFDIs != null)
                    {
                        // Keeps polling while the search is still filling the table, while rows
                        // are pending, or while the last pending-row query failed; it ends only
                        // when the search is finished and a successful query returns no rows.
                        while (!SearchFinished || (TableCFDIs.Rows.Count > 0) || FoundedCFDIsFailed)
                        {
                            TryToDownload(TableCFDIs, Cookie);

                            // The process row is read again on each pass so a cookie replaced
                            // during the run is used for the next batch.
                            SATProcess = GetSATProcess(ProcessId);

                            if (SATProcess.Rows.Count > 0)
                            {
                                SearchFinished = Convert.ToBoolean(SATProcess.Rows[0]["SearchFinished"]);
                                Cookie = Convert.ToString(SATProcess.Rows[0]["Cookie"]);
                            }

                            TableCFDIs = GetFoundedCFDIs(ProcessId, BatchSize, String.Empty);
                            if (TableCFDIs == null)
                            {
                                // Pauses before re-polling when a query returned nothing or failed,
                                // or when the search is still running and no rows are pending yet.
                                System.Threading.Thread.Sleep(5000);
                            }
                            else if ((!SearchFinished || FoundedCFDIsFailed) && TableCFDIs.Rows.Count <= 0)
                            {
                                System.Threading.Thread.Sleep(5000);
                            }
                            
                            // Only batches fetched after the first are counted; with full batches
                            // of 100, the tenth refetch brings the count to 1000, so ten batches
                            // are downloaded here and the rest go to the new process.
                            ContFilesProcessed += TableCFDIs.Rows.Count;
                            if (ContFilesProcessed >= MaxFilesForProcess)
                            {
                                // Starts the new download process for the same id, then throws the
                                // marker so the finally block does not finish the process this
                                // instance leaves behind.
                                CLS_SATProcess.CurrentSettings = new CLS_SATProcess_Info();
                                CLS_SATProcess.CurrentSettings.Id = ProcessId;
                                CLS_SATProcess.LaunchDownload();

                                throw new Exception(MssgProcessNew);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The inner message is kept so both the finally block and the constructor can
                // recognise the marker even though the rethrown text gets a DownloadCFDIs: prefix.
                ErrorMssg = ex.Message;
                throw new Exception(String.Format("DownloadCFDIs: {0}", ex.Message));
            }
            finally
            {
                // Runs after a normal end and after errors alike: cancelled received rows are
                // closed as having no XML, the process is flagged as download-finished and its
                // amounts are recalculated.
                if (!ErrorMssg.Contains(MssgProcessNew))
                {
                    SetCFDIStatusCancelled(ProcessId, String.Empty);
                    SetProccesAsDownloadFinished(ProcessId);
                    CLS_ResultSATProcess_BAL.UpdateAmounts(ProcessId);
                }
            }
        }

        /// <summary>
        /// A batch gets the first attempt plus up to ten retries six seconds apart; the count goes
        /// 1 to 10 on retried failures and the failure that makes it 11 ends the retries.
        /// </summary>
        private void TryToDownload(DataTable TableCFDIs, string Cookie)
        {
            try
            {
                if (!CLS_Internet.isConnectedtoInternet())
                {
                    throw new Exception("Error en la conexión a Internet");
                }
                ParallelDownload(TableCFDIs, Cookie);
                IntentosDescarga = 0;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                IntentosDescarga++;

                // A daily-limit stop is not retried; the portal's own message becomes the
                // exception text that reaches the constructor's comment.
                if (ex.Message.Contains(Limit2000Code))
                {
                    throw new Exception(LimitGralMssg);
                }
                else if (IntentosDescarga <= 10)
                {
                    System.Threading.Thread.Sleep(6000);
                    // The retry is a recursive call with the same batch and cookie; a success
                    // inside it resets the counter and the outer call then returns normally.
                    TryToDownload(TableCFDIs, Cookie);
                }
                else
                {
                    // With an empty UUID the error status is written to every not-yet-downloaded
                    // row of the session, which also takes them out of the pending-row query.
                    SetCFDIDownloadErrorStatus(ProcessId, string.Empty, LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 100, "..."));
                    throw new Exception(ex.Message);
                }
            }
        }

        /// <summary>
        /// Returns true whenever it does not throw; callers use exceptions, not the result, to
        /// learn about failures.
        /// </summary>
        private bool ParallelDownload(DataTable TableCFDIs, String Cookie)
        {
            string RutaFactEmitidasBatch;
            string RutaFactRecibidasBatch;
            
            List<string> XMLsExists;

            try
            {
                #region Configura directorios

                // A missing folder only matters for a type this process downloads, e.g. an empty
                // received-invoices path is accepted when only issued invoices are processed.
                if (string.IsNullOrEmpty(RutaFactEmitidas))
                {
                    if (ProcessingCFDIType == TipoComprobante.Emitidos || ProcessingCFDIType == TipoComprobante.Ambos)
                    {
                        throw new Exception("Ruta de descarga no especificada");
                    }
                }

                if (string.IsNullOrEmpty(RutaFactRecibidas))
                {
                    if (ProcessingCFDIType == TipoComprobante.Recibidos || ProcessingCFDIType == TipoComprobante.Ambos)
                    {
                        throw new Exception("Ruta de descarga no especificada");
                    }
                }

                // Folders are checked again before each batch so one removed between batches is
                // recreated before files are written.
                RutaFactEmitidasBatch = RutaFactEmitidas;
                if (ProcessingCFDIType == TipoComprobante.Emitidos || ProcessingCFDIType == TipoComprobante.Ambos)
                {
                    if (!Directory.Exists(RutaFactEmitidasBatch))
                    {
                        Directory.CreateDirectory(RutaFactEmitidasBatch);
                    }
                }

                RutaFactRecibidasBatch = RutaFactRecibidas;
                if (ProcessingCFDIType == TipoComprobante.Recibidos || ProcessingCFDIType == TipoComprobante.Ambos)
                {
                    if (!Directory.Exists(RutaFactRecibidasBatch))
                    {
                        Directory.CreateDirectory(RutaFactRecibidasBatch);
                    }
                }

                #endregion Configura directorios

                // Collects UUIDs skipped because they already exist, so the sequential pass below
                // does not look for their files; shared by the parallel iterations, hence the lock
                // when adding.
                XMLsExists = new List<string>();

                // Each row is handled on its own iteration with its own WebClient; rows with an
                // empty URL are not fetched here but still reach the check below.
                Parallel.For(0, TableCFDIs.Rows.Count, (index, loopState) =>
                {
                    if (!String.IsNullOrEmpty(TableCFDIs.Rows[index]["URL"].ToString()))
                    {
                        // This is a process-wide setting, assigned again by every iteration, that
                        // allows TLS 1.1 and 1.2 for the downloads.
                        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls11 | SecurityProtocolType.Tls12;
                        var clients = new WebClient();
                        // The session cookie read from SATProcess authenticates each request to
                        // the portal.
                        clients.Headers.Add(HttpRequestHeader.Cookie, Cookie);

                        try
                        {
                            TipoComprobante CFDIType = (TipoComprobante)TableCFDIs.Rows[index]["CFDIType"];
                            string ruta = string.Empty;
                            switch (CFDIType)
                            {
                                case TipoComprobante.Emitidos:
                                    ruta = RutaFactEmitidasBatch;
                                    break;
                                case TipoComprobante.Recibidos:
                                    ruta = RutaFactRecibidasBatch;
                                    break;
                            }

                            // Any CFDIType other than 0 or 1 leaves the path empty and fails the
                            // batch; that exception is not a WebException, so it leaves the loop
                            // wrapped by Parallel.For.
                            if (string.IsNullOrEmpty(ruta))
                            {
                                throw new Exception("No se pudo identificar el tipo de CFD (Emitido, Recibido)");
                            }

                            string RutaXML = Path.Combine(ruta, TableCFDIs.Rows[index]["UUID"].ToString() + ".xml");
                            // An older copy is removed first so the readiness and parse checks
                            // only ever see the file of this attempt.
                            if (File.Exists(RutaXML))
                            {
                                File.Delete(RutaXML);
                            }

                            if (Overwrite)
                            {
                                clients.DownloadFile(TableCFDIs.Rows[index]["URL"].ToString(), RutaXML);
                            }
                            else
                            {
                                // Without Overwrite, a UUID already in the master store is not
                                // downloaded again; it is marked not downloaded with an
                                // already-exists status, which removes it from later batches.
                                if (!CLS_SATProcess_DAL.ExistXMLgMaestraSAT(TableCFDIs.Rows[index]["UUID"].ToString()))
                                {
                                    clients.DownloadFile(TableCFDIs.Rows[index]["URL"].ToString(), RutaXML);
                                }
                                else
                                {
                                    lock (XMLsExists) XMLsExists.Add(TableCFDIs.Rows[index]["UUID"].ToString());
                                    SetCFDIDownloadStatus(ProcessId, TableCFDIs.Rows[index]["UUID"].ToString(), false, "El comprobante ya existe");
                                }
                            }
                        }
                        catch (System.Net.WebException ex)
                        {
                            Console.WriteLine("WebException: " + ex.Message);
                            SetCFDIDownloadErrorStatus(ProcessId, TableCFDIs.Rows[index]["UUID"].ToString(), LORVAVEX.EVRERA.Funciones.StringLimit(ex.Message, 100, "..."));
                            // Stops starting new iterations; the thrown exception reaches the
                            // general catch below wrapped in the AggregateException that
                            // Parallel.For raises.
                            loopState.Stop();
                            
                            throw new Exception(string.Format("La descarga se detuvo por problemas con el Internet"));
                        }
                        finally
                        {
                            clients.Dispose();
                        }
                    }
                });

                string UUIDList = String.Empty;
                bool ShowCFDIsDownload = false;

                // Sequential pass over the batch: each file is waited for, read, checked for the
                // limit page, counted against the daily total and parsed.
                foreach (DataRow row in TableCFDIs.Rows)
                {
                    string UUID = row["UUID"].ToString();
                    
                    if (!XMLsExists.Contains(UUID))
                    {
                        TipoComprobante CFDIType = (TipoComprobante)row["CFDIType"];
                        string ruta = string.Empty;
                        switch (CFDIType)
                        {
                            case TipoComprobante.Emitidos:
                                ruta = RutaFactEmitidasBatch;
                                break;
                            case TipoComprobante.Recibidos:
                                ruta = RutaFactRecibidasBatch;
                                break;
                        }

                        string RutaXMLImport = Path.Combine(ruta, row["UUID"].ToString() + ".xml");
                        
                        // Empty when the file exists and can be opened; otherwise a fixed error
                        // text, which sends the row to the failure branch below.
                        string XMLFile = WaitToReady(RutaXMLImport);

                        CLS_IoXMLBAL oXml = new CLS_IoXMLBAL();
                        string XMLStr = oXml.ReadTextFile(RutaXMLImport, null).ToString();

                        if (XMLStr.Contains(Limit2000Mssg)){
                            // The start offset is the index of the opening span tag plus its 22
                            // characters, e.g. <span id="lblMensaje">Texto</span> yields Texto;
                            // the end is the first </span> in the whole text.
                            string Mensaje = XMLStr.Substring(XMLStr.IndexOf("<span id=\"lblMensaje\">") + 22, XMLStr.IndexOf("</span>") - (XMLStr.IndexOf("<span id=\"lblMensaje\">") + 22));
                            LimitGralMssg = Mensaje;
                        }
                        else {
                            //actualiza cuenta
                            //guarda el bloqueo

                            BloqueoDescargasInfo = BloqueoDescargasBAL.GetEntityObject(IDBloqueoDescargaActual);
                            BloqueoDescargasInfo.Bloqueado = false;
                            BloqueoDescargasInfo.Mensaje = null;
                            // The day's total grows for every file that is not the limit page,
                            // whether or not it parses afterwards.
                            BloqueoDescargasInfo.TotalDescargados += 1;
                            BloqueoDescargasBAL.Save(BloqueoDescargasInfo);

                            if (string.IsNullOrEmpty(XMLFile) && IsXmlValid(RutaXMLImport))
                            {
                                // Builds a quoted, comma-separated list for one bulk update, e.g.
                                // 'A','B''C' for UUIDs A and B'C.
                                UUIDList += (String.IsNullOrEmpty(UUIDList) ? string.Format("'{0}'", SqlText(UUID)) : string.Format(",'{0}'", SqlText(UUID)));
                                NoValidCFDIList.RemoveAll(x => x.ToString() == UUID);
                            }
                            else{
                                ShowCFDIsDownload = true;
                                // The failure history lets a UUID fail three checks in different
                                // batches and stay pending; the fourth failed check marks it with
                                // a portal error and clears its history.
                                if (NoValidCFDIList.Count(value => value == UUID) < 3)
                                {
                                    NoValidCFDIList.Add(UUID);
                                }
                                else
                                {
                                    SetCFDIDownloadStatus(ProcessId, UUID, false, "Error en el portal del SAT");

                                    NoValidCFDIList.RemoveAll(x => x.ToString() == UUID);
                                }
                            }
                        }
                    }                    
                }
                if (!String.IsNullOrEmpty(UUIDList))
                {
                    // One update marks every valid file of the batch as downloaded with status OK.
                    SetCFDIsDownloadStatus(ProcessId, UUIDList, true, "OK");
                }

                if (ShowCFDIsDownload)
                {
                    // Pauses three seconds after a batch with failed checks before the caller
                    // polls again.
                    System.Threading.Thread.Sleep(3000);
                }
                
                // The limit page stops the job only after the whole batch was processed: the day
                // is marked blocked with the limit message and the code thrown here tells
                // TryToDownload not to retry.
                if (!String.IsNullOrEmpty(LimitGralMssg))
                {
                    BloqueoDescargasInfo = BloqueoDescargasBAL.GetEntityObject(IDBloqueoDescargaActual);
                    BloqueoDescargasInfo.TotalDescargados += 1;
                    BloqueoDescargasInfo.Bloqueado = true;
                    BloqueoDescargasInfo.Mensaje = Limit2000Mssg;
                    BloqueoDescargasBAL.Save(BloqueoDescargasInfo);
                    
                    throw new Exception(Limit2000Code);
                }
            }
            catch (TimeoutException ex)
            {
                Console.WriteLine(string.Format("ParallelDownload: {0}", ex.Message));
            }
            catch (System.Net.WebException ex)
            {
                Console.WriteLine(string.Format("ParallelDownload: {0}", ex.Message));
            }
            catch (Exception ex)
            {
                string Mensaje = string.Format("ParallelDownload: {0}", ex.Message);
                Console.WriteLine(Mensaje);
                throw new Exception(Mensaje);
            }
            return true;
        }

        /// <summary>
        /// Counts a file as valid when a DataSet can read it with the renaming handlers attached; a
        /// missing or unreadable file returns false.
        /// </summary>
        public bool IsXmlValid(string XmlFullPath)
        {
            try
            {
                DataSet myDS = new DataSet();

                DataSetCounter = 0;

                myDS.Tables.CollectionChanging += new System.ComponentModel.CollectionChangeEventHandler(Tables_CollectionChanging);
                myDS.Relations.CollectionChanged += new System.ComponentModel.CollectionChangeEventHandler(Relations_CollectionChanged);
                myDS.ReadXml(XmlFullPath);

                myDS.Dispose();

                return true;
            }
            catch (Exception ex)
            {
                // A read that fails with a duplicate-column error, or with an error mentioning
                // InformacionAduanera in any letter case, is still treated as valid; every other
                // error returns false.
                if (ex.Message.ToString().ToLower().Contains("cannot add a column named"))
                {
                    return true;
                }
                else if (ex.Message.ToString().ToLower().Contains("informacionaduanera"))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Runs before each table is added while the DataSet reads XML and appends the shared
        /// counter to the table name, e.g. the first added table named Concepto becomes Concepto0.
        /// </summary>
        private void Tables_CollectionChanging(object sender, System.ComponentModel.CollectionChangeEventArgs e)
        {
            ((DataTable)e.Element).TableName = ((DataTable)e.Element).TableName + DataSetCounter.ToString();
            DataSetCounter++;
        }

        /// <summary>
        /// Set only by the timer's Tick handler; WaitToReady clears it before each wait.
        /// </summary>
        bool ExpiredTime = false;
        /// <summary>
        /// Waits for the file to become readable: a missing file or a passed deadline returns the
        /// error text, a successful open returns an empty string, and an open that throws, e.g. on
        /// a locked file, is tried again at once.
        /// </summary>
        string WaitToReady(string FileName)
        {
            ExpiredTime = false;
            // A Windows Forms timer only ticks through the message loop. No Tick handler is
            // attached here, and this loop blocks the thread, so the loop also stops once the
            // five seconds have passed.
            ReadyTimer.Interval = 5000;
            ReadyTimer.Start();
            DateTime deadline = DateTime.Now.AddMilliseconds(ReadyTimer.Interval);

            bool waiting = true;

            while (waiting)
            {
                try
                {
                    if (ExpiredTime || DateTime.Now >= deadline)
                    {
                        return "Por error del SAT, el archivo no se descargó.";
                    }
                    else
                    {
                        if (!File.Exists(FileName))
                        {
                            return "Por error del SAT, el archivo no se descargó.";
                        }
                        else
                        {   //open file as read only
                            FileStream openFile = File.OpenRead(FileName);
                            waiting = false;
                            //close the file after open
                            openFile.Close();
                        }
                    }
                }
                catch
                {
                }
            }
            ReadyTimer.Stop();
            return String.Empty;
        }

        /// <summary>
        /// Windows Forms timer used by WaitToReady; its interval is set to five seconds before each
        /// wait.
        /// </summary>
        System.Windows.Forms.Timer ReadyTimer = new System.Windows.Forms.Timer();
        private void ReadyTimer_Tick(object sender, EventArgs e)
        {
            ExpiredTime = true;
            ReadyTimer.Stop();
        }

        /// <summary>
        /// Starts AuditaNET.exe from the application folder, hidden and without waiting; arguments
        /// are the quoted current login and password, ANBN, the process id, 0 for issued invoices,
        /// the batch number and the last batch number.
        /// </summary>
        public static void LaunchImport(int ProcessId, int BatchNumer, int LastBatch)
        {
            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = Path.Combine(Application.StartupPath, @"AuditaNET.exe");
            string Args = string.Format(@"""{0}"" ""{1}"" {2} {3} {4} {5} {6}"
                , LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password
                , @"ANBN", ProcessId.ToString()
                , @"0" //emitidas
                , BatchNumer.ToString(), LastBatch.ToString());
            process.StartInfo.Arguments = Args;

            process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
            process.Start();
        }

        /// <summary>
        /// Same launch as LaunchImport, but the type argument is 1, for received invoices.
        /// </summary>
        public static void LaunchImportReceived(int ProcessId, int BatchNumer, int LastBatch)
        {
            System.Diagnostics.Process process = new System.Diagnostics.Process();
            process.StartInfo.FileName = Path.Combine(Application.StartupPath, @"AuditaNET.exe");
            string Args = string.Format(@"""{0}"" ""{1}"" {2} {3} {4} {5} {6}"
                , LORVAVEX.EVRERA.GLOBAL.gUsuario.Login, LORVAVEX.EVRERA.GLOBAL.gUsuario.Password
                , @"ANBN", ProcessId.ToString()
                , @"1" //recibidas
                , BatchNumer.ToString(), LastBatch.ToString());
            process.StartInfo.Arguments = Args;

            process.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            process.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
            process.Start();
        }

        /// <summary>
        /// Turns UUIDs into a quoted, comma-separated list with quotes escaped, e.g. A and B'C give
        /// 'A','B''C'; an empty list gives an empty string, the form GetFoundedCFDIs accepts as
        /// SkipUUID.
        /// </summary>
        public string SkipDownloadList(List<string> UUIDList)
        {
            try
            {
                string UUIDs = string.Empty;
                foreach (string Value in UUIDList)
                {
                    if (string.IsNullOrEmpty(UUIDs))
                    {
                        UUIDs += string.Format("'{0}'", SqlText(Value));
                    }
                    else
                    {
                        UUIDs += string.Format(",'{0}'", SqlText(Value));
                    }
                }
                return UUIDs;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SkipDownloadList: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Doubles single quotes so a value can sit inside a quoted SQL literal, e.g. O'Neil
        /// becomes O''Neil; null is returned as null.
        /// </summary>
        private static string SqlText(string Value)
        {
            return Value == null ? null : Value.Replace("'", "''");
        }

        /// <summary>
        /// Returns at most one row with the search-finished flag, the portal cookie and the
        /// overwrite flag of the process; a query error is rethrown with a GetSATProcess: prefix.
        /// </summary>
        public DataTable GetSATProcess(int ProcessId)
        {
            try
            {
                string consulta = string.Format(@"select top 1 SearchFinished, Cookie, Overwrite from {0} where ProcessId = {1}"
                    , "SATProcess", ProcessId);

                return SqlHelper.ExecuteDatatable(consulta, ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetSATProcess: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Pending rows are those not yet marked downloaded whose URL does not start with
        /// Descargado:; cancelled rows are skipped unless they are issued invoices (CFDIType 0).
        /// </summary>
        public DataTable GetFoundedCFDIs(int SessionId, int Top, string SkipUUID)
        {
            try
            {
                string NotDownloaded = string.Empty;

                if (!string.IsNullOrEmpty(SkipUUID))
                {
                    // SkipUUID is inserted into the query as is, so it must already be a quoted
                    // list such as the one SkipDownloadList builds.
                    NotDownloaded = string.Format("and UUID not in ({0})", SkipUUID);
                }

                string consulta = string.Format(@"select top {2} UUID, URL, CFDIType from {0} where SessionId = {1} and URL not like 'Descargado:%' and Downloaded = 0 and (Cancelled = 0 or CFDIType = 0) {3}"
                    , "SATProcessCFDI", SessionId, Top, NotDownloaded);

                // The failure flag is cleared before the query and set again only if the query
                // throws.
                FoundedCFDIsFailed = false;
                return SqlHelper.ExecuteDatatable(consulta, ConnectionString);
            }
            catch (Exception)
            {
                FoundedCFDIsFailed = true;
                // On failure an empty table with the same columns is returned, so callers see zero
                // rows instead of an error and the polling loop keeps going.
                return new DataTable
                {
                    Columns =
                    {
                        { "UUID", typeof(string) },
                        { "URL", typeof(string) },
                        { "CFDIType", typeof(int) },
                    }
                };
            }
        }

        /// <summary>
        /// Updates one row's downloaded flag and writes the status into URL with a Descargado:
        /// prefix, which excludes the row from the pending-row query whatever the flag is.
        /// </summary>
        public Boolean SetCFDIDownloadStatus(int SessionId, string UUID, bool Downloaded, string Status)
        {
            try
            {
                // The update runs inside a T-SQL TRY block and transaction; an error inside it is
                // rolled back by the CATCH block in the same batch and is not raised to the
                // caller.
                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set Downloaded = {4}, URL = 'Descargado:{5}' where SessionId = {2} and UUID = '{3}' {0}", Environment.NewLine, "SATProcessCFDI", SessionId, SqlText(UUID), Downloaded ? 1 : 0, SqlText(Status))
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                // True when the helper's result is non-zero; any exception is written to the
                // console and gives false.
                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIAsDownloaded: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Same update as SetCFDIDownloadStatus for several rows; UUIDs must be a ready, quoted and
        /// escaped list because it is inserted as is, and an empty list returns false without a
        /// query.
        /// </summary>
        public Boolean SetCFDIsDownloadStatus(int SessionId, string UUIDs, bool Downloaded, string Status)
        {
            try
            {
                if (String.IsNullOrEmpty(UUIDs))
                {
                    return false;
                }

                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set Downloaded = {4}, URL = 'Descargado:{5}' where SessionId = {2} and UUID in ({3}) {0}", Environment.NewLine, "SATProcessCFDI", SessionId, UUIDs, Downloaded ? 1 : 0, SqlText(Status))
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIAsDownloaded: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Changes only the downloaded flag and leaves URL as it is, so a row set back to 0 becomes
        /// pending again.
        /// </summary>
        public Boolean SetCFDIDownload(int SessionId, string UUID, bool Downloaded)
        {
            try
            {
                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set Downloaded = {4} where SessionId = {2} and UUID = '{3}' {0}", Environment.NewLine, "SATProcessCFDI", SessionId, SqlText(UUID), Downloaded ? 1 : 0)
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIAsDownloaded: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Writes an error status into URL for rows not marked downloaded; an empty UUID applies it
        /// to every such row of the session.
        /// </summary>
        public Boolean SetCFDIDownloadErrorStatus(int SessionId, string UUID, string Status)
        {
            try
            {
                string UUIDWhere = string.Empty;

                if (!string.IsNullOrEmpty(UUID))
                {
                    UUIDWhere = string.Format("and UUID = '{0}'", SqlText(UUID));
                }

                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set URL = 'Descargado:{4}' where SessionId = {2} and Downloaded <> 1 {3} {0}", Environment.NewLine, "SATProcessCFDI", SessionId, UUIDWhere, SqlText(Status))
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIStatus: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Like SetCFDIDownloadErrorStatus but without the downloaded filter, so already downloaded
        /// rows get the new status too.
        /// </summary>
        public Boolean SetCFDIStatus(int SessionId, string UUID, string Status)
        {
            try
            {
                string UUIDWhere = string.Empty;

                if (!string.IsNullOrEmpty(UUID))
                {
                    UUIDWhere = string.Format("and UUID = '{0}'", SqlText(UUID));
                }

                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set URL = 'Descargado:{4}' where SessionId = {2} {3} {0}", Environment.NewLine, "SATProcessCFDI", SessionId, UUIDWhere, SqlText(Status))
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                return Convert.ToBoolean(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIStatus: {0}", ex.Message));
                return false;
            }
        }

        /// <summary>
        /// Closes cancelled received invoices (CFDIType 1) that were not downloaded, the rows the
        /// pending-row query never returns, by setting their status to no XML; an empty UUID covers
        /// the whole session.
        /// </summary>
        public Int32 SetCFDIStatusCancelled(int SessionId, string UUID)
        {
            try
            {
                string UUIDWhere = string.Empty;

                if (!string.IsNullOrEmpty(UUID))
                {
                    UUIDWhere = string.Format("and UUID = '{0}'", SqlText(UUID));
                }

                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set URL = 'Descargado:No tiene XML' where SessionId = {2} and Downloaded <> 1 and Cancelled = 1 and CFDIType = 1 {3} {0}", Environment.NewLine, "SATProcessCFDI", SessionId, UUIDWhere)
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetCFDIStatusCancelled: {0}", ex.Message));
                return 0;
            }
        }

        /// <summary>
        /// Sets the process's DownloadFinished flag; errors are written to the console and give 0.
        /// </summary>
        public Int32 SetProccesAsDownloadFinished(int ProcessId)
        {
            try
            {
                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set DownloadFinished = 1 where ProcessId = {2} {0}", Environment.NewLine, "SATProcess", ProcessId)
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetProccesAsDownloadFinished: {0}", ex.Message));
                return 0;
            }
        }

        /// <summary>
        /// Replaces the process's Comments with a leading bar and the given text, e.g.
        /// Descarga:error becomes |Descarga:error; earlier comments are overwritten.
        /// </summary>
        public Int32 SetSatProcessComment(int ProcessId, string Comment)
        {
            try
            {
                string consulta =
                    string.Empty
                      + string.Format("BEGIN TRY {0}", Environment.NewLine)
                      + string.Format("  BEGIN TRANSACTION {0}", Environment.NewLine)
                      + string.Format("    update {1} set Comments = '|{3}' where ProcessId = {2} {0}", Environment.NewLine, "SATProcess", ProcessId, SqlText(Comment))
                      + string.Format("  COMMIT TRANSACTION {0}", Environment.NewLine)
                      + string.Format("END TRY {0}", Environment.NewLine)
                      + string.Format("BEGIN CATCH {0}", Environment.NewLine)
                      + string.Format("  IF @@TRANCOUNT>0 ROLLBACK {0}", Environment.NewLine)
                      + string.Format("END CATCH {0}", Environment.NewLine)
                ;

                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("SetSatProcessComment: {0}", ex.Message));
                return 0;
            }
        }

        /// <summary>
        /// Both save flags set give 2 (Ambos); otherwise SaveReceived decides, 1 for Recibidos and
        /// 0 for Emitidos, so a process with neither flag set is treated as Emitidos.
        /// </summary>
        public int GetDownloadCFDITypes(int ProcessId)
        {
            try
            {
                string consulta = string.Format(@"select cast(case when SaveInvoice=1 and SaveReceived=1 then 2 else SaveReceived end as int) as [DownloadType] from {0} where ProcessId = {1}"
                    , "SATProcess", ProcessId);

                // With no matching process row the scalar is null and Convert.ToInt32 turns it
                // into 0, which means Emitidos.
                return Convert.ToInt32(SqlHelper.ExecuteScalar(consulta, ConnectionString));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetDownloadCFDITypes: {0}", ex.Message));
            }
        }

        #endregion Métodos
    }
}
