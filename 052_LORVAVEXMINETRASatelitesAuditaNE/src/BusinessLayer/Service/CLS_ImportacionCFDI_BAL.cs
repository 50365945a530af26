/*
 * Imports one download request: it reads company and general settings, decides whether the
 * request's zip packages are backed up locally, centrally or both, and then backs up, extracts and
 * imports them in that order. StartProcess is the entry point and has to run first, because it
 * sets the request id, the backup flags and the timer that the later steps depend on. Progress for
 * each stage is kept in StepProgressList, whose positions shift with the backup flags, so every
 * step works out its own index. Stage changes are saved through ChangeEstatus, and when a failure
 * occurs the current stage is switched to its failed status before the exception propagates.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.FileStructure;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BusinessLayer;
using Ionic.Zip;

using System;
using System.Collections.Generic;
using System.ComponentModel;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using System.IO;
using System.Xml.Linq;
using System.Timers;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Keeps the state of one run in instance fields, so each call to StartProcess overwrites the
    /// request id, the backup flags, the step list and the timer.
    /// </summary>
    public class CLS_ImportacionCFDI_BAL
    {
        /// <summary>
        /// If set, this text is added to the log file name so that separate runs for the same
        /// request and day write to separate files.
        /// </summary>
        public string LogIdentifier { get; set; }

        /// <summary>
        /// Runs on each Elapsed event of ImportTimer, every 100 ms. It copies the import object's
        /// progress and message into the import row of the step list.
        /// </summary>
        private void ImportTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                // The import row's position is 3 minus one for each backup row that is missing.
                // For example, with only local backup the list is [local, extract, import] and the
                // index is 2.
                int StepIndex = 3;
                if (!RLocal)
                    StepIndex--;
                if (!RCentral)
                    StepIndex--;

                ChangeStatusProgress(StepIndex, ImportBAL.ProgressImport, null, ImportBAL.Message.Content);

                // The timer stops itself when the import reports 100. Any exception inside the
                // tick, such as a message not being set yet, is swallowed so the timer thread is
                // not affected.
                if (ImportBAL.Message.Progress == 100)
                    ImportTimer.Stop();
            }
            catch { }
        }

        /// <summary>
        /// Entry point for one request. It validates the id and the configuration, works out the
        /// backup mode and then runs the whole pipeline synchronously. Any exception is logged and
        /// thrown again to the caller.
        /// </summary>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                // Set before the first Log call because the log file name includes the request id.
                NumDoc_Solicitud = SolicitudId;

                Log("===|INICIA IMPORTACIÓN CFDI|============================================================================================");
                #region Verificar Id
                if (NumDoc_Solicitud <= 0)
                    throw new Exception("No se recibió el Id de la solicitud.");
                #endregion
                #region Cargar configuración
                Log("Cargando datos de la empresa...");
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception("Debe configurar los datos de la empresa.");
                if (string.IsNullOrEmpty(CompanyInfo.Rfc))
                    throw new Exception("Debe configurar el RFC de la empresa.");

                Log("Cargando configuración general...");
                GeneralInfo = GenerealBAL.GetGeneralConfigInfo();

                Log("Verificando si es necesario hacer respaldos...");
                // Ambas turns on both flags. Respaldar is true when at least one of the two is on.
                RLocal = GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Local || GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas;
                RCentral = GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Centralizada || GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas;
                Respaldar = RLocal || RCentral;
                // Central backup must be allowed on the server for the company RFC. If it is not,
                // the run stops before any package is touched.
                if (RCentral && !CLS_RequestService.CanBackupOnServer(CompanyInfo.Rfc))
                    throw new Exception("No puede usar el tipo de respaldo Centralizada o Ambas.\nContacte soporte técnico.");

                Log(string.Format("Respaldar localmente: {0}, Respaldar centralizadamente: {1}", RLocal ? "Si" : "No", RCentral ? "Si" : "No"));

                // The extraction folder is built from this path, so a blank value is rejected here
                // instead of during extraction.
                if (string.IsNullOrWhiteSpace(GeneralInfo.DownloadZipPath))
                    throw new Exception("Falta configurar la ruta de descargas .zip");
                #endregion
                #region Importación
                Log("Cargando solicitud...");
                // Loads SolicitudInfo. ImportProcessStart fails if this load returns nothing or an
                // entity with an id of 0 or less.
                LoadData();
                LoadStepDefault();

                // A new timer replaces the one from the field initializer. Its Elapsed handler is
                // attached here, so the timer polls import progress only after Execute_Importacion
                // starts it.
                ImportTimer = new Timer();
                ImportTimer.Interval = 100;
                ImportTimer.Elapsed += ImportTimer_Tick;
                // Runs synchronously. "Proceso finalizado" is logged only if backup, extraction
                // and import all return without throwing.
                ImportProcessStart();
                Log("Proceso finalizado correctamente.");
                #endregion
            }
            catch (Exception ex)
            {
                Log("Ocurrió el siguiente conflicto: " + ex.Message);
                throw ex;
            }
            finally
            {
                Log("===|FINALIZA IMPORTACIÓN CFDI|==========================================================================================" + Environment.NewLine);
            }
        }

        /// <summary>
        /// Replaces SolicitudInfo with a fresh read from the database. It does nothing while the
        /// request id is 0 or less.
        /// </summary>
        private void LoadData()
        {
            if (NumDoc_Solicitud > 0)
                SolicitudInfo = SATSolicitudBAL.GetEntityObject(NumDoc_Solicitud, CONFIG.CONN_STRING_BOOK);
        }

        /// <summary>
        /// Builds one progress row per stage that will run. Paso keeps its fixed number from 1 to 4
        /// even when backup rows are left out, so Paso does not match the list position.
        /// </summary>
        private void LoadStepDefault()
        {
            // The backup rows are added first and only when their flag is on, which is why the
            // extract and import indexes drop by one for each missing backup row.
            List<StepProcess> Steps = new List<StepProcess>();
            if (RLocal)
                Steps.Add(new StepProcess() { Paso = 1, Descripcion = Step.RespaldandoLocal, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });
            if (RCentral)
                Steps.Add(new StepProcess() { Paso = 2, Descripcion = Step.RespaldandoCentral, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });

            // Extraction and import rows are always present.
            Steps.Add(new StepProcess() { Paso = 3, Descripcion = Step.Extrayendo, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });
            Steps.Add(new StepProcess() { Paso = 4, Descripcion = Step.Importando, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });

            StepProgressList = Steps;
        }

        /// <summary>
        /// Runs backup, extraction and import one after another on the loaded request. Each stage
        /// receives the request by ref and passes its output to the next: zip paths from backup,
        /// then the extraction folder.
        /// </summary>
        private void ImportProcessStart()
        {
            Processing = true;
            if (SolicitudInfo == null || SolicitudInfo.Id <= 0)
                throw new Exception("No se ha cargado la solicitud.");

            CLS_SolicitudInfo WSSolicitud = SolicitudInfo;
            try
            {
                // Resets every row to "En espera" at 0% before the stages start.
                LoadStepDefault();
                List<string> FileNameZip = new List<string>();

                CLS_Descarga_BAL DescargasBAL = new CLS_Descarga_BAL();
                List<CLS_DescargaInfo> WSDescargas = new List<CLS_DescargaInfo>();

                // Selects the downloads whose IdSolicitud matches this request. Single quotes are
                // doubled inside the literal, so an id such as a'b becomes 'a''b'. A null id
                // becomes an empty string.
                string filtro = string.Format("{0}='{1}'", "IdSolicitud", (WSSolicitud.IdSolicitud ?? string.Empty).Replace("'", "''"));
                WSDescargas = DescargasBAL.GetEntityObjectByFilter(filtro);

                // Relative zip paths are made absolute against ExecutionPath so that the backup
                // and extraction steps open the same files.
                if (WSDescargas != null && WSDescargas.Count > 0)
                    foreach (var item in WSDescargas)
                        item.RutaZip = FixPath(item.RutaZip);

                // Returns the zip paths in the same order as the downloads. These paths are what
                // the extraction step opens.
                FileNameZip = Execute_Respaldo(ref WSSolicitud, WSDescargas);

                string finalPathZip = Execute_Extraccion(ref WSSolicitud, FileNameZip);

                Execute_Importacion(ref WSSolicitud, finalPathZip);
            }
            catch (Exception ex)
            {
                // Only a request that is still in an in-progress stage is switched to the matching
                // failed stage. CanExecuteStep later allows only that stage to run again. Any
                // other status is saved back unchanged.
                switch (WSSolicitud.EstatusAuditaNET)
                {
                    case CLS_SolicitudInfo.Estatus.Descargando:
                        WSSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.DescargaFallida;
                        ChangeStatusProgress(0, 0, "Error", ex.Message);
                        break;
                    case CLS_SolicitudInfo.Estatus.Extrayendo:
                        WSSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ExtraccionFallida;
                        break;
                    case CLS_SolicitudInfo.Estatus.Importando:
                        WSSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ImportacionFallida;
                        break;
                    case CLS_SolicitudInfo.Estatus.Recuperando:
                        WSSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.RecuperacionFallida;
                        break;
                }
                // Saves the failed status, clears the priority if the request was waiting, and
                // reloads SolicitudInfo before the exception propagates.
                ChangeEstatus(ref WSSolicitud, WSSolicitud.EstatusAuditaNET);

                // The exception is rethrown, so StartProcess logs the failure and its caller sees it.
                Processing = false;
                throw;
            }
        }

        /// <summary>
        /// Finishes the import. On success it marks the import row complete, reports "Importada" to
        /// the server, saves the final status and sends the notification email. A non-empty result
        /// is treated as an import error and thrown.
        /// </summary>
        private void ImportProcessCompleted(RunWorkerCompletedEventArgs e)
        {
            #region Notificar error
            if (e.Cancelled)
            {
                Log("La operación fué cancelada");
                Processing = false;
                return;
            }
            else if (e.Error != null)
            {
                Log(string.Format("Ha ocurrido un error: {0}", e.Error.Message));
                Processing = false;
                return;
            }
            #endregion
            Log("Guardando resultado de importación...");
            // Result holds the error text from Execute_Importacion. An empty string means success.
            MssgImport = e.Result.ToString();

            int StepIndex = 3;
            if (!RLocal)
                StepIndex--;
            if (!RCentral)
                StepIndex--;
            // On success the row is set to 100, "Completo", "OK". On failure the progress of -1
            // leaves the last percentage unchanged, and the row shows "Error" with the message.
            ChangeStatusProgress(StepIndex, string.IsNullOrWhiteSpace(MssgImport) ? 100 : -1, string.IsNullOrWhiteSpace(MssgImport) ? "Completo" : "Error", string.IsNullOrWhiteSpace(MssgImport) ? "OK" : MssgImport);

            // The timer is stopped here as well as in its own tick, because a failed import may
            // never reach 100.
            ImportTimer.Stop();
            if (!string.IsNullOrWhiteSpace(MssgImport))
                throw new Exception(MssgImport);

            // Thrown before this point on error, so the server update, status change and email
            // happen only when the import succeeds.
            CLS_SolicitudInfo WSSolicitud = SolicitudInfo;
            #region Actualizar estatus importada
            CLS_RequestService CLSService = new CLS_RequestService();
            CLSService.UpdateStatusRequestOnServer(WSSolicitud, "Importada");

            // Saves Recuperada instead of Importada when isRecovering is set. LoadData then
            // refreshes SolicitudInfo with the saved state.
            ChangeEstatus(ref WSSolicitud, isRecovering ? CLS_SolicitudInfo.Estatus.Recuperada : CLS_SolicitudInfo.Estatus.Importada);
            LoadData();
            #endregion
            #region Enviar email de importación realizada
            // The email receives the imported rows held by ImportBAL, the object the timer polls,
            // together with the request.
            CLS_ResultSATProcess_BAL.sendEmail("", WSSolicitud, ImportBAL.dtImported, false);

            #endregion

            Processing = false;
        }

        /// <summary>
        /// Backs up every download zip locally, centrally or both, according to the flags. It then
        /// reports "Descargada" to the server whatever backup mode was used, and returns the zip
        /// paths.
        /// </summary>
        private List<string> Execute_Respaldo(ref CLS_SolicitudInfo _SolicitudInfo, List<CLS_DescargaInfo> Descargas)
        {
            int StepIndex = 0;

            List<string> FilesPath = new List<string>();

            #region Respaldo local
            // Local backup always uses row 0, because the local row is first whenever it exists.
            if (RLocal)
            {
                Log("Respaldando localmente...");
                double Progress = 0;
                foreach (var descarga in Descargas)
                {
                    StepIndex = 0;
                    ChangeStatusProgress(StepIndex, (int)Progress, "En Proceso", "Subiendo localmente paquete [" + descarga.IdPaquete + "]... ");
                    UploadZip(descarga.RutaZip, descarga.IdPaquete, _SolicitudInfo.Id, _SolicitudInfo.IdSolicitud);
                    // The percentage grows by 100 divided by the package count after each package.
                    // With 4 packages the row shows 0, 25, 50 and 75 before each upload, then 100
                    // when done.
                    Progress += 100.0 / Descargas.Count;
                }
                ChangeStatusProgress(StepIndex, 100, "Completo", "Correcto!");
            }
            #endregion
            #region Respaldo centralizado
            if (RCentral)
            {
                Log("Respaldando centralizadamente...");
                double Progress = 0;
                foreach (var descarga in Descargas)
                {
                    // The central row is at index 1 after the local row, or at index 0 when there
                    // is no local backup.
                    StepIndex = 1;
                    if (!RLocal)
                        StepIndex--;
                    ChangeStatusProgress(StepIndex, (int)Progress, "En Proceso", string.Format("Subiendo centralizadamente paquete [{0}]... ", descarga.IdPaquete));
                    int i = 0;
                    // Each package is tried up to three times and stops at the first empty result.
                    // After three failed attempts the loop moves on to the next package without
                    // throwing.
                    while (i < 3)
                    {
                        if (string.IsNullOrEmpty(UploadWSZip(descarga)))
                            break;
                        else i++;
                    }
                    Progress += 100.0 / Descargas.Count;
                }
                ChangeStatusProgress(StepIndex, 100, "Completo", "Correcto!");
            }
            #endregion
            #region Actualizar estatus descargada
            // Runs after both backup blocks, and also when neither flag is on.
            CLS_RequestService CLSService = new CLS_RequestService();
            CLSService.UpdateStatusRequestOnServer(_SolicitudInfo, "Descargada");
            #endregion

            // Paths come from the downloads list in their original order, whether or not a backup
            // was made.
            foreach (var descarga in Descargas)
                FilesPath.Add(descarga.RutaZip);

            return FilesPath;
        }

        /// <summary>
        /// Extracts every zip into DownloadZipPath\IdSolicitud, overwriting existing files, and
        /// returns that folder. The import step reads its XML files from this folder.
        /// </summary>
        private string Execute_Extraccion(ref CLS_SolicitudInfo _WSSolicitud, List<string> FileNameZip)
        {
            string mainDir = GeneralInfo.DownloadZipPath;
            // FixPath makes the folder absolute against ExecutionPath when DownloadZipPath has no
            // root.
            string finalPath = FixPath(Path.Combine(mainDir, _WSSolicitud.IdSolicitud));
            int StepIndex = 2;
            if (!RLocal)
                StepIndex--;
            if (!RCentral)
                StepIndex--;

            NumeroPaquetes = FileNameZip.Count;

            #region Extraccion del archivo .zip
            Log("Extrayendo archivo .zip...");
            // Extraction is skipped, and the row is only set to 100, when the request is in a
            // failed status other than ExtraccionFallida.
            if (CanExecuteStep(_WSSolicitud.EstatusAuditaNET, CLS_SolicitudInfo.Estatus.Extrayendo))
            {
                ChangeEstatus(ref _WSSolicitud, CLS_SolicitudInfo.Estatus.Extrayendo);
                ProcesoExtraccion = 0;

                foreach (string path in FileNameZip)
                {
                    Log("Archivo: " + path);

                    ChangeStatusProgress(StepIndex, -1, "Procesando...", null);
                    // Created on demand so that ExtractAll has an existing target folder.
                    if (!Directory.Exists(finalPath))
                        Directory.CreateDirectory(finalPath);
                    Log("Ruta de extracción: " + finalPath);

                    using (ZipFile archivoZip = ZipFile.Read(path))
                    {
                        archivoZip.ExtractProgress += Zip_ExtractProgress;
                        // Each extracted entry raises Zip_ExtractProgress, which adds per-package
                        // progress to the running ProcesoExtraccion total.
                        archivoZip.ExtractAll(finalPath, ExtractExistingFileAction.OverwriteSilently);
                        archivoZip.Dispose();
                    }
                    // Each package adds 100 divided by NumeroPaquetes using integer division. With
                    // 3 packages the steps are 33 each, so the total reaches 99 until the final
                    // call below sets 100.
                    ProcesoExtraccion += 100 / NumeroPaquetes;
                }
            }
            else
                ChangeStatusProgress(StepIndex, 100, null, null);
            #endregion
            // The message shows the folder built without FixPath, which can be relative even
            // though the extraction used the absolute path.
            ChangeStatusProgress(StepIndex, 100, "Completo", Path.Combine(mainDir, _WSSolicitud.IdSolicitud));

            return finalPath;
        }

        /// <summary>
        /// Switches the request to Importando, starts the progress timer and runs the CFDI import
        /// on the extraction folder. The outcome is then passed to ImportProcessCompleted.
        /// </summary>
        private void Execute_Importacion(ref CLS_SolicitudInfo _WSSolicitud, string FinalPathZip)
        {
            Log("Importando...");
            ChangeEstatus(ref _WSSolicitud, CLS_SolicitudInfo.Estatus.Importando);
            int StepIndex = 3;
            if (!RLocal)
                StepIndex--;
            if (!RCentral)
                StepIndex--;
            ChangeStatusProgress(StepIndex, 0, "En Proceso", "Importando...");

            // ImportBAL is the object whose ProgressImport and Message the timer reads, and whose
            // dtImported the completion email sends.
            ImportBAL = new CLS_ImportarCFDISATv2("");
            ImportBAL.PathXMLs = FinalPathZip;
            ImportBAL.ProgressImport = 0;
            ImportBAL.WSSolicitudInfo = _WSSolicitud;
            // The timer is started only now, so progress polling covers only the import stage.
            ImportTimer.Enabled = true;
            ImportTimer.Start();

            String Error = string.Empty;
            try
            {
                // StartImport runs synchronously on this thread. An exception thrown by it is
                // turned into the error text below instead of propagating.
                CLS_ImportarCFDISATv2 importCFDI = new CLS_ImportarCFDISATv2("");
                importCFDI.StartImport(_WSSolicitud, FinalPathZip);
            }
            catch (Exception ex)
            {
                Error = ex.Message;
            }
            // The error text is passed as Result, not as Error. A failed import therefore ends up
            // as a non-empty MssgImport, which ImportProcessCompleted throws.
            ImportProcessCompleted(new RunWorkerCompletedEventArgs(Error,null,false));
        }

        /// <summary>
        /// Decides whether a stage may run from the current status. A failed status allows only a
        /// retry of the stage that failed, for example ExtraccionFallida allows only Extrayendo.
        /// Any other status allows every stage.
        /// </summary>
        private bool CanExecuteStep(CLS_SolicitudInfo.Estatus Current, CLS_SolicitudInfo.Estatus Next)
        {
            #region Current - Next
            switch (Current)
            {
                case CLS_SolicitudInfo.Estatus.DescargaFallida:
                    return Next == CLS_SolicitudInfo.Estatus.Descargando;
                case CLS_SolicitudInfo.Estatus.ExtraccionFallida:
                    return Next == CLS_SolicitudInfo.Estatus.Extrayendo;
                case CLS_SolicitudInfo.Estatus.ImportacionFallida:
                    return Next == CLS_SolicitudInfo.Estatus.Importando;
                case CLS_SolicitudInfo.Estatus.RecuperacionFallida:
                    return Next == CLS_SolicitudInfo.Estatus.Recuperando;
                default:
                    return true;
            }
            #endregion
        }

        /// <summary>
        /// Saves the new stage for the request and reloads SolicitudInfo. A request that was
        /// waiting for download or recovery also has its priority removed.
        /// </summary>
        private void ChangeEstatus(ref CLS_SolicitudInfo _WSSolicitud, CLS_SolicitudInfo.Estatus WsEstatus)
        {
            // Read before the status is overwritten, because afterwards the earlier waiting status
            // can no longer be seen.
            bool RemovePriority = _WSSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaDescarga || _WSSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaRecuperacion;

            _WSSolicitud.EstatusAuditaNET = WsEstatus;
            SATSolicitudBAL.Save(_WSSolicitud);

            if (RemovePriority)
                SATSolicitudBAL.RemovePriority(_WSSolicitud.Id);

            // Keeps SolicitudInfo in line with what was just saved.
            LoadData();
        }

        /// <summary>
        /// Updates one row of the step list. A negative progress value or a null state or message
        /// leaves that field as it is. A bad index or a null list is reported on the console
        /// instead of being thrown.
        /// </summary>
        private void ChangeStatusProgress(int StepIndex, int Progreso, string Estado, string Mensaje)
        {
            try
            {
                #region Indices
                // Callers pass -1 to change only the text, as the extraction loop does with
                // "Procesando...".
                if (Progreso >= 0)
                    StepProgressList[StepIndex].Progreso = Progreso;
                if (Estado != null)
                    StepProgressList[StepIndex].Estatus = Estado;
                if (Mensaje != null)
                    StepProgressList[StepIndex].Mensaje = Mensaje;
                #endregion
            }
            catch (Exception ex)
            {
                Console.WriteLine("ChangeStatusProgress: " + ex.Message);
            }
        }

        /// <summary>
        /// Appends one timestamped line to a log file for each request and day under
        /// ExecutionPath\AuditaNetTMP. Write errors go to the console, so logging does not stop the
        /// process.
        /// </summary>
        private void Log(string msg)
        {
            try
            {
                string LogDir = Path.Combine(ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(LogDir))
                    Directory.CreateDirectory(LogDir);
                string FileURL;
                // Names look like LOG_ANDB_<request>_<yyyyMMdd>.txt, or
                // LOG_<identifier>_ANDB_<request>_<yyyyMMdd>.txt when LogIdentifier is set.
                if (string.IsNullOrWhiteSpace(LogIdentifier))
                    FileURL = Path.Combine(LogDir, string.Format("LOG_ANDB_{0}_{1}.txt", NumDoc_Solicitud, DateTime.Now.ToString("yyyyMMdd")));
                else FileURL = Path.Combine(LogDir, string.Format("LOG_{0}_ANDB_{1}_{2}.txt", LogIdentifier, NumDoc_Solicitud, DateTime.Now.ToString("yyyyMMdd")));

                string message = $"{DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff")} - {msg}{Environment.NewLine}";
                File.AppendAllText(FileURL, message);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        /// <summary>
        /// One progress row shown for a stage. Progreso is 0 to 100, and Estatus and Mensaje hold
        /// the text shown for that stage.
        /// </summary>
        public class StepProcess
        {
            /// <summary>
            /// The fixed stage number from 1 to 4. Lookups go by list position, not by this value.
            /// </summary>
            public int Paso { get; set; }
            public Step Descripcion { get; set; }
            public int Progreso { get; set; }
            public string Estatus { get; set; }
            public string Mensaje { get; set; }
        }

        /// <summary>
        /// The four stages in pipeline order. The values match the Paso numbers used in
        /// LoadStepDefault.
        /// </summary>
        public enum Step
        {
            RespaldandoLocal = 1,
            RespaldandoCentral = 2,
            Extrayendo = 3,
            Importando = 4
        }

        /// <summary>
        /// Data access for the request, used to load it, save its status and remove its priority.
        /// </summary>
        private CLS_Solicitud_BAL SATSolicitudBAL = new CLS_Solicitud_BAL();
        private CLS_GeneralConfig_BAL GenerealBAL = new CLS_GeneralConfig_BAL();

        /// <summary>
        /// Loaded in StartProcess. It supplies the backup mode and the zip download path.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralInfo;
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// The last import result text. An empty value means the import succeeded.
        /// </summary>
        private string MssgImport = string.Empty;

        /// <summary>
        /// Read by the timer tick on another thread, and by the completion step for the email.
        /// </summary>
        private CLS_ImportarCFDISATv2 ImportBAL;

        /// <summary>
        /// True from the start of ImportProcessStart until completion or failure.
        /// </summary>
        private bool Processing;
        /// <summary>
        /// The base folder for log files and for resolving relative zip and download paths. It
        /// defaults to the application base directory.
        /// </summary>
        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// The number of zips in the current extraction. It is the divisor in both extraction
        /// progress formulas.
        /// </summary>
        private int NumeroPaquetes;

        /// <summary>
        /// A System.Timers.Timer, so Elapsed runs on a thread-pool thread rather than the caller's
        /// thread.
        /// </summary>
        private Timer ImportTimer = new Timer();

        /// <summary>
        /// RLocal and RCentral decide which backup rows exist, and with them every later step
        /// index.
        /// </summary>
        private bool RLocal, RCentral, Respaldar, isRecovering;

        /// <summary>
        /// Rebuilt by LoadStepDefault. Its row positions depend on RLocal and RCentral.
        /// </summary>
        private List<StepProcess> StepProgressList;

        #region Vars solicitud
        /// <summary>
        /// The current request as last read by LoadData.
        /// </summary>
        private CLS_SolicitudInfo SolicitudInfo;
        private int NumDoc_Solicitud;
        /// <summary>
        /// The extraction percentage already earned by the zips that are fully extracted.
        /// </summary>
        private int ProcesoExtraccion;
        #endregion

        /// <summary>
        /// Returns a rooted path unchanged and joins any path without a root to ExecutionPath. For
        /// example, Descargas\p.zip becomes ExecutionPath\Descargas\p.zip.
        /// </summary>
        private string FixPath(string path)
        {
            #region Fix path
            // GetPathRoot returns an empty root for a relative path, and that is the case that
            // gets combined.
            if (string.IsNullOrWhiteSpace(Path.GetPathRoot(path)))
                return Path.Combine(ExecutionPath, path);
            return path;
            #endregion
        }

        /// <summary>
        /// Updates the extraction row after each entry, scaling the current zip's share by the
        /// package count and adding the progress of the zips already finished.
        /// </summary>
        private void Zip_ExtractProgress(object sender, ExtractProgressEventArgs e)
        {
            try
            {
                if (e.EventType == ZipProgressEventType.Extracting_AfterExtractEntry)
                {
                    // Uses integer division before the conversion to double. For example, 5 of 10
                    // entries gives 50, and 2 of 3 gives 66.
                    double percent = e.EntriesExtracted * 100 / e.EntriesTotal;
                    int StepIndex = 2;
                    if (!RLocal)
                        StepIndex--;
                    if (!RCentral)
                        StepIndex--;

                    // With 2 packages, halfway through the second one this gives round(50 / 2) +
                    // 50 = 75.
                    ChangeStatusProgress(StepIndex, (int)Math.Round(percent / NumeroPaquetes) + ProcesoExtraccion, null, null);
                }
            }
            catch (Exception ex)
            { Console.WriteLine(ex.Message); }
        }

        /// <summary>
        /// Saves a zip as a file attachment linked to the request. The attachment is named after
        /// the package, the extension is used as the content type, and the whole file is read into
        /// memory.
        /// </summary>
        private void UploadZip(string FileZipURL, string NombrePaquete, int Id, string IdSolicitud)
        {
            try
            {
                // A zip that does not exist on disk is skipped without an error.
                if (File.Exists(FileZipURL))
                {
                    FileInfo fi = new FileInfo(FileZipURL);
                    // FileSize is cast from long to int.
                    CLS_FileAttachInfo FileAttach = new CLS_FileAttachInfo()
                    {
                        FileName = NombrePaquete + fi.Extension,
                        FileSize = (int)fi.Length,
                        FileData = File.ReadAllBytes(FileZipURL),
                        ContentType = fi.Extension,
                        ProgramSec = IdSolicitud,
                        IdSec = Id
                    };
                    CLS_FileAttach CLS_FA_BAL = new CLS_FileAttach();
                    CLS_FA_BAL.Save(FileAttach);
                }
            }
            catch (Exception ex)
            { throw new Exception(string.Format("UploadZip: {0}", ex.Message)); }
        }

        /// <summary>
        /// Sube respaldos de paquetes de información descargados
        /// </summary>
        private string UploadWSZip(CLS_DescargaInfo DescargaInfo)
        {
            // Sends one package to the server as a "RespaldoPaquete" call and reads Value, Message
            // and Comments from the Response/Answer/Result element.
            try
            {
                CLS_RequestService CLSService = new CLS_RequestService();

                Dictionary<string, string> OMethodParams = new Dictionary<string, string>();
                // The server identifies the package by its id, not by the local file name.
                OMethodParams.Add("IdPackageSAT", DescargaInfo.IdPaquete);

                byte[] pckgStream = PROCNASA.BusinessLayer.CLS_FileAccess.GetFileAsByteArray(DescargaInfo.RutaZip);
                XDocument CallPackage = CLSService.CreateXML_Call("RespaldoPaquete", OMethodParams);
                XDocument ResultCall = CLSService.SavePackageBackSAT(CallPackage, pckgStream);
                String ResultValue = CLSService.GetValueAttrib(ResultCall, new String[] { "Response", "Answer", "Result", "Value" });
                String ResultMessage = CLSService.GetValueAttrib(ResultCall, new String[] { "Response", "Answer", "Result", "Message" });
                String Comments = CLSService.GetValueAttrib(ResultCall, new String[] { "Response", "Answer", "Result", "Comments" });


                // Non-empty Comments count as a failure even when Value is positive.
                if (!String.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);
                // A missing Value converts to 0 and counts as a failure. A non-numeric value
                // throws, and that message is returned through the catch below.
                if (Convert.ToInt32(ResultValue) <= 0)
                    throw new Exception(ResultMessage);

                return string.Empty;
            }
            catch (Exception ex)
            {
                // Errors are returned as text instead of thrown, so the caller's retry loop can
                // try again.
                return ex.Message;
            }
        }

    }
}
