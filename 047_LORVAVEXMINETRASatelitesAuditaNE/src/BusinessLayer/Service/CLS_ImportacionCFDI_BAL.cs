/*
 * Imports the downloaded zip packages of one SAT request in stages: optional local and central
 * backup, extraction into a folder per request, then loading the extracted XMLs through
 * CLS_ImportarCFDISAT. The request's status is saved at each stage, and every step is appended to
 * a daily log file. StartProcess runs the whole path: it loads the company and the general config,
 * sets the backup flags, loads the request and builds the step list, then ImportProcessStart runs
 * Execute_Respaldo, Execute_Extraccion and Execute_Importacion in that order, each feeding the
 * next. Progress goes into StepProgressList, whose positions depend on RLocal and RCentral, and a
 * timer polls the importer while it runs. ExtractionStartProcess and ImportacionStartProcess run a
 * single stage on their own and return a status value instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using Ionic.Zip;
//***********************
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.GLOBAL;
using static SATProcessCore.EntityObjects.CLS_GeneralConfig_Info;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_EstatusInfo;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Keeps per-run state in instance fields (flags, loaded request, importer, step list), so one
    /// instance handles one run at a time and the order of calls matters: StartProcess sets
    /// everything before the Execute_ methods read it.
    /// </summary>
    public class CLS_ImportacionCFDI_BAL
    {
        /// <summary>
        /// Root for relative zip paths in FixPath, for the AuditaNetTMP log folder and for the
        /// importer's own ExecutionPath.
        /// </summary>
        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        /// <summary>
        /// PROPIEDADES PRIVADAS DE LA CLASE
        /// </summary>
        //***************************************
        //Acceso a BDD
        private string MssgImport = string.Empty;
        /// <summary>
        /// Loads and saves the request record; ChangeEstatus and LoadData go through it.
        /// </summary>
        private CLS_Solicitud_BAL SATSolicitudBAL = new CLS_Solicitud_BAL();
        /// <summary>
        /// Replaced in ExtractionStartProcess by an instance bound to the given connection string.
        /// </summary>
        private CLS_GeneralConfig_BAL GenerealBAL = new CLS_GeneralConfig_BAL();
        //***************************************
        //Necesario para importación
        private CLS_GeneralConfig_Info GeneralInfo;
        /// <summary>
        /// Set in StartProcess or ExtractionStartProcess; only its Rfc is checked, and it must be
        /// non-empty before any stage runs.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Shared between Execute_Importacion, the timer tick that reads its ProgressImport and
        /// MssgByXML, and ImportProcessCompleted, which reads dtImported.
        /// </summary>
        private CLS_ImportarCFDISAT ImportBAL;
        //***************************************
        //Competencias de importación
        private bool Processing = false;                //Duración de la importación
        /// <summary>
        /// Number of zips in the current extraction; Zip_ExtractProgress divides each package's
        /// percentage by it so that all packages together reach 100.
        /// </summary>
        private int NumeroPaquetes = 0;                 //Para proceso de extracción
        //Indica los pasos a realizar
        private bool RLocal = false;
        private bool RCentral = false;
        private bool Respaldar = false;
        //***************************************
        //Bandera para la recuperación
        private bool isRecovering = false;

        //**********************************************
        public enum Step { RespaldandoLocal = 1, RespaldandoCentral = 2, Extrayendo = 3, Importando = 4 }

        /// <summary>
        /// One row of progress for a stage; Progreso is a percentage, while Estatus and Mensaje are
        /// free text shown to the user.
        /// </summary>
        public class StepProcess
        {
            /// <summary>
            /// Fixed number 1 to 4 for the stage, which is not the row's list index once backup
            /// rows are left out.
            /// </summary>
            public int Paso { get; set; }
            public Step Descripcion { get; set; }
            public int Progreso { get; set; }
            public string Estatus { get; set; }
            public string Mensaje { get; set; }
        }

        /// <summary>
        /// Built by LoadStepDefault. Callers address it by position: with both backups, rows 0 to 3
        /// are local, central, extract and import; with none, row 0 is extract and row 1 is import.
        /// </summary>
        private List<StepProcess> StepProgressList;
        //**********************************************
        //Barras de progreso de la ventana de importación
        private CLS_SolicitudInfo SolicitudInfo;
        /// <summary>
        /// Request id passed to StartProcess; LoadData reloads by it, and it is part of the log
        /// file name.
        /// </summary>
        private int NumDoc_Solicitud = 0;
        /// <summary>
        /// Sum of the percentages already earned by fully extracted packages, used as the base for
        /// the next package's progress.
        /// </summary>
        private int ProcesoExtraccion;
        /********************************/
        public string ConnectionString { get; set; }
        /// <summary>
        /// Optional prefix in the log file name, so that separate callers write separate files.
        /// </summary>
        public string LogIdentifier { get; set; }

        /// <summary>
        /// MÉTODOS PRIVADOS
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ImportTimer_Tick(object sender, EventArgs e)
        {
            // Runs on a thread-pool thread every 100 ms while WS_Import blocks the calling thread.
            // Exceptions, such as a missing importer or step list, are swallowed so that a tick
            // never breaks the import.
            try
            {
                //Obtiene el progreso de importación y lo asigna a los pasos necesario
                int StepImport = 3;
                if (!RLocal) StepImport--;
                if (!RCentral) StepImport--;
                lock (ProgressLock)
                {
                    // Checked inside the lock because ImportProcessCompleted stops the timer under
                    // the same lock; a tick already queued then returns instead of overwriting the
                    // final status.
                    if (!ImportTimer.Enabled) return;
                    // A null state keeps the row's current status text; only the percentage and
                    // the per-XML message are updated.
                    ChangeStatusProgress(StepImport, ImportBAL.ProgressImport, null, ImportBAL.MssgByXML);
                    // The importer reporting 100 stops the polling even before
                    // ImportProcessCompleted writes the final result.
                    if (ImportBAL.ProgressImport == 100)
                        ImportTimer.Stop();
                }
            }
            catch
            {
                //Se produde porque seguramente esta accediendo antes de que se inicialice
            }
        }

        /// <summary>
        /// Recreated in StartProcess before each run, so only one handler is attached per run.
        /// </summary>
        private System.Timers.Timer ImportTimer = new System.Timers.Timer();
        /// <summary>
        /// Guards StepProgressList and the timer's Enabled check between the timer thread and the
        /// importing thread.
        /// </summary>
        private readonly object ProgressLock = new object();

        /// <summary>
        /// Runs the full pipeline synchronously for the request with this id; any failure is logged
        /// and rethrown, and the closing log line is written in every case.
        /// </summary>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                NumDoc_Solicitud = SolicitudId;
                Log("===|INICIA IMPORTACIÓN CFDI|============================================================================================");
                // Zero or a negative id is rejected before anything is loaded or logged under that
                // id.
                if (NumDoc_Solicitud <= 0)
                    throw new Exception("No se recibió el Id de la solicitud.");
                //Obteniendo Información generales
                Log("Cargando datos de la empresa...");
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception("Debe configurar los datos de la empresa.");
                if (string.IsNullOrEmpty(CompanyInfo.Rfc))
                    throw new Exception("Debe configurar el RFC de la empresa.");
                Log("Cargando configuración general...");
                GeneralInfo = GenerealBAL.GetGeneralConfigInfo();
                //Verifica si es necesaria respaldar
                Log("Verificando si es necesario hacer respaldos...");
                // TipoRespaldo.Ambas turns on both flags; Local or Centralizada turns on only its
                // own.
                RLocal = GeneralInfo.TypeBackupZip == TipoRespaldo.Local || GeneralInfo.TypeBackupZip == TipoRespaldo.Ambas;
                RCentral = GeneralInfo.TypeBackupZip == TipoRespaldo.Centralizada || GeneralInfo.TypeBackupZip == TipoRespaldo.Ambas;
                Respaldar = RLocal || RCentral;
                // Central backup must also be allowed by the server for this RFC, otherwise the
                // run stops before any file is touched.
                if (RCentral && !CLS_RequestService.CanBackupOnServer(CompanyInfo.Rfc))
                    throw new Exception("No puede usar el tipo de respaldo Centralizada o Ambas.\nContacte soporte técnico.");
                Log($"Respaldar localmente: {(RLocal ? "Si" : "No")}, Respaldar centralizadamente: {(RCentral ? "Si" : "No")}");
                if (string.IsNullOrWhiteSpace(GeneralInfo.DownloadZipPath))
                    throw new Exception("Falta configurar la ruta de descargas .zip");
                Log("Cargando solicitud...");
                // Fills SolicitudInfo, which ImportProcessStart requires; a failed load leaves it
                // null, and the next call then throws.
                LoadData();
                //Inicializando progress
                LoadStepDefault();
                // A new timer each run keeps an earlier run's Elapsed handler from firing against
                // this run's state.
                ImportTimer = new System.Timers.Timer();
                ImportTimer.Interval = 100;
                ImportTimer.Elapsed += ImportTimer_Tick;
                // Returns only after import and completion handling finish, because every stage
                // runs on this thread.
                ImportProcessStart();
                Log("Proceso finalizado correctamente.");
                return;
            }
            catch (Exception ex)
            {
                Log("Ocurrió el siguiente conflicto: " + ex.Message);
                throw ex;
            }
            finally
            {
                // Log also writes from the finally block, so the end marker appears after both
                // success and failure lines.
                Log("===|FINALIZA IMPORTACIÓN CFDI|=========================================================================================="+Environment.NewLine);
            }
        }
        /// <summary>
        /// Takes a local copy of the loaded request and passes it by reference through the three
        /// stages, so each stage sees the status set by the one before.
        /// </summary>
        private void ImportProcessStart()
        {
            Processing = true;
            //**********************************************************************
            if (SolicitudInfo == null || SolicitudInfo.Id <= 0)
                throw new Exception("No se ha cargado la solicitud.");
            CLS_SolicitudInfo SInfo = SolicitudInfo;
            //**********************************************************************
            try
            {
                //**********************************************************************
                //≤INICIA PROCESOS
                /*
                 * 1. Respaldo
                 * 2. Extracción
                 * 3. Importación
                 */
                //**********************************************************************
                //Recupera las descargas para las cuales puede hacer uso
                LoadStepDefault();
                List<string> Paquetes = new List<string>();
                CLS_Descarga_BAL BAL = new CLS_Descarga_BAL();
                List<CLS_DescargaInfo> Descargas = new List<CLS_DescargaInfo>();
                // Builds the filter by quoting the request's IdSolicitud and doubling single
                // quotes; a null IdSolicitud becomes an empty value.
                String Filter = String.Format("{0}='{1}'", "IdSolicitud", (SInfo.IdSolicitud ?? string.Empty).Replace("'", "''"));
                Descargas = BAL.GetEntityObjectByFilter(Filter);
                if (Descargas != null && Descargas.Count > 0)
                {
                    //**********************************************************************
                    foreach (CLS_DescargaInfo D in Descargas)
                        D.RutaZip = FixPath(D.RutaZip);
                }
                //**********************************************************************
                //RESPALDO
                Paquetes = Execute_Respaldo(ref SInfo, Descargas);
                // Returns the folder the zips were extracted into, which becomes the importer's
                // XML path.
                String PathExtraccion = Execute_Extraccion(ref SInfo, Paquetes);
                Execute_Importacion(ref SInfo, PathExtraccion);
            }
            catch (Exception ex)
            {
                //Se le asigna ya establece el status de error hasta la base de datos
                switch (SInfo.EstatusAuditaNET)
                {
                    case SolicitudSAT.Status.Descargando:
                        SInfo.EstatusAuditaNET = SolicitudSAT.Status.DescargaFallida;
                        // Only the download case also marks row 0 as Error with the exception
                        // text.
                        ChangeStatusProgress(0, 0, "Error", ex.Message);
                        break;
                    case SolicitudSAT.Status.Extrayendo:
                        SInfo.EstatusAuditaNET = SolicitudSAT.Status.ExtraccionFallida;
                        break;
                    case SolicitudSAT.Status.Importando:
                        SInfo.EstatusAuditaNET = SolicitudSAT.Status.ImportacionFallida;
                        break;
                    case SolicitudSAT.Status.Recuperando:
                        SInfo.EstatusAuditaNET = SolicitudSAT.Status.RecuperacionFallida;
                        break;
                }
                // Saves the failure status, and CanExecuteStep later uses it to decide which stage
                // a retry may rerun.
                ChangeEstatus(ref SInfo, SInfo.EstatusAuditaNET);
                Processing = false;
                throw;
            }
        }
        /// <summary>
        /// Execute_Importacion, its only caller, passes a null error and false for cancelled, so
        /// the outcome depends on the result string alone.
        /// </summary>
        private void ImportProcessCompleted(RunWorkerCompletedEventArgs e)
        {
            if (e.Cancelled)
            {
                Log("La operación fué cancelada");
                Processing = false;
            }
            else if (e.Error != null)
            {
                Log(string.Format("Ha ocurrido un error: {0}", e.Error.Message));
                Processing = false;
            }
            else
            {
                Log("Guardando resultado de importación...");
                MssgImport = e.Result.ToString();
                //********
                int StepImport = 3;
                if (!RLocal) StepImport--;
                if (!RCentral) StepImport--;
                lock (ProgressLock)
                {
                    // Success sets the import row to 100 and Completo; on failure, -1 leaves the
                    // percentage where the timer left it and only the status and message change.
                    ChangeStatusProgress(StepImport, String.IsNullOrWhiteSpace(MssgImport) ? 100 : -1, String.IsNullOrWhiteSpace(MssgImport) ? "Completo" : "Error", String.IsNullOrWhiteSpace(MssgImport) ? "OK" : MssgImport);
                    ImportTimer.Stop();
                }
                // Throwing here travels back through Execute_Importacion into ImportProcessStart's
                // catch, which saves the status ImportacionFallida.
                if (!String.IsNullOrWhiteSpace(MssgImport))
                    throw new Exception(MssgImport);
                //*********
                CLS_SolicitudInfo SInfo = SolicitudInfo;
                //Actualizar en el servidor el estatus
                CLS_RequestService SATWSSBAL = new CLS_RequestService();
                // The server is told Importada before the local status changes.
                SATWSSBAL.UpdateStatusRequestOnServer(SInfo, "Importada");
                //Actualizar el estatus de al solicitud
                ChangeEstatus(ref SInfo, isRecovering ? SolicitudSAT.Status.Recuperada : SolicitudSAT.Status.Importada);
                //
                LoadData();
                //Envía la información al correo únicamente de las solicitudes estáticas no de las dinámicas
                CLS_ResultSATProcess_BAL.sendEmail("", SInfo, ImportBAL.dtImported, false);
                // The mail gets the imported table from the same importer instance that ran
                // WS_Import.
                Processing = false;
            }
            return;
        }
        /// <summary>
        /// Extracts a request's packages on its own, using the given connection string for every
        /// load. Any failure, including a missing company, RFC or download path, returns
        /// ExtraccionFallida instead of throwing.
        /// </summary>
        public CLS_EstatusInfo.valEstatus ExtractionStartProcess(CLS_SolicitudInfo solicitudInfoSAT, string ConnectionString)
        {
            try
            {
                if (solicitudInfoSAT == null || solicitudInfoSAT.Id <= 0)
                    throw new Exception();
                //Obteniendo Información generales
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL() { ConnectionString = ConnectionString };
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception();
                if (string.IsNullOrEmpty(CompanyInfo.Rfc))
                    throw new Exception();
                GenerealBAL = new CLS_GeneralConfig_BAL() { ConnectionString = ConnectionString };
                GeneralInfo = GenerealBAL.GetGeneralConfigInfo();
                if (string.IsNullOrWhiteSpace(GeneralInfo.DownloadZipPath))
                    throw new Exception();
                //**********************************************************************
                //≤INICIA PROCESOS
                /*
                 * 1. Respaldo
                 * 2. Extracción
                 * 3. Importación
                 */
                //**********************************************************************
                //Recupera las descargas para las cuales puede hacer uso
                List<string> Paquetes = new List<string>();
                CLS_Descarga_BAL BAL = new CLS_Descarga_BAL() { ConnectionString = ConnectionString };
                List<CLS_DescargaInfo> Descargas = new List<CLS_DescargaInfo>();
                String Filter = String.Format("{0}='{1}'", "IdSolicitud", (solicitudInfoSAT.IdSolicitud ?? string.Empty).Replace("'", "''"));
                Descargas = BAL.GetEntityObjectByFilter(Filter);
                // Each assignment both saves the absolute path back into the download and adds it
                // to the package list.
                if (Descargas != null && Descargas.Count > 0)
                    foreach (CLS_DescargaInfo D in Descargas)
                        Paquetes.Add(D.RutaZip = FixPath(D.RutaZip));
                //**********************************************************************
                //EXTRACCIÓN
                if (ExecuteExtraccionAutomatica(ref solicitudInfoSAT, Paquetes) == null)
                    return CLS_EstatusInfo.valEstatus.ExtraccionFallida;
                // Reached only when ExecuteExtraccionAutomatica returned a folder, which happens
                // only when every package extracted.
                return CLS_EstatusInfo.valEstatus.Extraido;
            }
            catch
            {
                return CLS_EstatusInfo.valEstatus.ExtraccionFallida;
            }
        }
        /// <summary>
        /// Unlike Execute_Extraccion, it neither checks nor saves the request status. An empty
        /// list, a null request or any extraction error returns null.
        /// </summary>
        private string ExecuteExtraccionAutomatica(ref CLS_SolicitudInfo WSSolicitud, List<string> FilesNameZip)
        {
            try
            {
                //Valida si hay paquetes para extraer
                if (FilesNameZip.Count <= 0)
                    throw new Exception();
                else if (WSSolicitud == null)
                    throw new Exception();
                string RootPath = GeneralInfo.DownloadZipPath;
                // Every package of a request goes into one folder named after its IdSolicitud, and
                // files with the same name are overwritten.
                string SolDownloadPath = FixPath(Path.Combine(RootPath, WSSolicitud.IdSolicitud));
                NumeroPaquetes = FilesNameZip.Count;
                ProcesoExtraccion = 0;
                //Valida todos los archivos
                foreach (string ArchivoZip in FilesNameZip)
                {
                    //Crea un directorio si no existe con el id de la solicitud
                    if (!Directory.Exists(SolDownloadPath))
                        Directory.CreateDirectory(SolDownloadPath);
                    //Realiza la extracción del paquete
                    using (ZipFile paquete = ZipFile.Read(ArchivoZip))
                    {
                        paquete.ExtractProgress += Zip_ExtractProgress;
                        paquete.ExtractAll(SolDownloadPath, ExtractExistingFileAction.OverwriteSilently);
                        paquete.Dispose();
                    }
                }
                return SolDownloadPath;
            }
            catch { }
            return null;
        }
        /// <summary>
        /// Imports already extracted XMLs from FinalPathZip without a timer or step list; a
        /// non-empty result text or any exception returns ImportacionFallida.
        /// </summary>
        public CLS_EstatusInfo.valEstatus ImportacionStartProcess(CLS_SolicitudInfo solicitudInfoSAT, string FinalPathZip)
        {
            try
            {
                string ResultImportacion = string.Empty;
                // In multi-company mode the importer uses this instance's ConnectionString;
                // otherwise it uses the system connection from CONFIG.
                if (global::Global.Funciones.EsMultiEmpresa())
                {
                    //Realiza la importación por modelo de datos 
                    ImportBAL = new CLS_ImportarCFDISAT() { ConnectionString = ConnectionString };
                    ImportBAL.ExecutionPath = ExecutionPath;
                    ImportBAL.PathXMLs = FinalPathZip;
                    ImportBAL.ProgressImport = 0;
                    ImportBAL.WSSolicitudInfo = solicitudInfoSAT;
                    ResultImportacion = ImportBAL.WS_Import();
                }
                else
                {
                    //Realiza la importación por modelo,
                    ImportBAL = new CLS_ImportarCFDISAT() { ConnectionString = CONFIG.SystemConnectionString };
                    ImportBAL.ExecutionPath = ExecutionPath;
                    ImportBAL.PathXMLs = FinalPathZip;
                    ImportBAL.ProgressImport = 0;
                    ImportBAL.WSSolicitudInfo = solicitudInfoSAT;
                    ResultImportacion = ImportBAL.WS_Import();
                }
                if (string.IsNullOrEmpty(ResultImportacion))
                    return CLS_EstatusInfo.valEstatus.Importada;
                else
                    throw new Exception();
            }
            catch
            {
                return valEstatus.ImportacionFallida;
            }
        }


        /// <summary>
        /// Reloads SolicitudInfo from the book connection, so after a status change it reflects
        /// what was saved. With no id set, the previous value stays.
        /// </summary>
        private void LoadData()
        {
            if (NumDoc_Solicitud > 0)
                SolicitudInfo = SATSolicitudBAL.GetEntityObject(this.NumDoc_Solicitud, CONFIG.CONN_STRING_BOOK);
        }
        /// <summary>
        /// Leaves out the backup rows when their flags are off, so the extract and import rows
        /// shift to lower indexes.
        /// </summary>
        private void LoadStepDefault()
        {
            List<StepProcess> Progress = new List<StepProcess>();
            if (RLocal) Progress.Add(new StepProcess() { Paso = 1, Descripcion = Step.RespaldandoLocal, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });
            if (RCentral) Progress.Add(new StepProcess() { Paso = 2, Descripcion = Step.RespaldandoCentral, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });
            Progress.Add(new StepProcess() { Paso = 3, Descripcion = Step.Extrayendo, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });
            Progress.Add(new StepProcess() { Paso = 4, Descripcion = Step.Importando, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });
            StepProgressList = Progress;
        }
        /// <summary>
        /// Backs up each zip locally, then centrally, as the flags allow, and always tells the
        /// server the request is Descargada. Returns the zip paths in download order.
        /// </summary>
        private List<string> Execute_Respaldo(ref CLS_SolicitudInfo _SolicitudInfo, List<CLS_DescargaInfo> Descargas)
        {
            // Row index for the current backup stage: local is 0, and central is 1, or 0 when
            // there is no local row.
            int Step = 0;
            List<string> Paquetes = new List<string>();
            if (RLocal)
            {
                Log("Respaldando localmente...");
                Double prgr = 0;
                foreach (CLS_DescargaInfo Desc in Descargas)
                {
                    Step = 0;
                    //Llama a la interfaz para actualizar valores                    
                    ChangeStatusProgress(Step, (int)prgr, "En Proceso", $"Subiendo localmente paquete [{Desc.IdPaquete}]... ");
                    UploadZip(Desc.RutaZip, Desc.IdPaquete, _SolicitudInfo.Id, _SolicitudInfo.IdSolicitud);
                    // With no downloads the loop is skipped and the row still goes straight to 100
                    // and Completo.
                    prgr += 100.0 / Descargas.Count;
                }
                ChangeStatusProgress(Step, 100, "Completo", "Correcto!");
            }
            if (RCentral)
            {
                Log("Respaldando centralizadamente...");
                Double prgr = 0;
                foreach (CLS_DescargaInfo Desc in Descargas)
                {
                    Step = 1;
                    if (!RLocal) Step--;
                    //Llama a la interfaz para actualizar valores                    
                    ChangeStatusProgress(Step, (int)prgr, "En Proceso", $"Subiendo centralizadamente paquete [{Desc.IdPaquete}]... ");
                    int try_count = 0;
                    // Tries each package up to 3 times until UploadWSZip returns an empty error
                    // text. After the third failure the message is dropped and the next package is
                    // processed.
                    for (bool res = false; try_count < 3 && !res; try_count++) res = String.IsNullOrEmpty(UploadWSZip(Desc));
                    prgr += 100.0 / Descargas.Count;
                }
                ChangeStatusProgress(Step, 100, "Completo", "Correcto!");
            }
            CLS_RequestService SATWSSBAL = new CLS_RequestService();
            SATWSSBAL.UpdateStatusRequestOnServer(_SolicitudInfo, "Descargada");
            foreach (CLS_DescargaInfo D in Descargas)
                Paquetes.Add(D.RutaZip);
            return Paquetes;
        }
        /// <summary>
        /// Extracts every zip into the request's folder unless the saved status allows only another
        /// stage, then marks the extraction row complete. Either way it returns the folder path.
        /// </summary>
        private string Execute_Extraccion(ref CLS_SolicitudInfo _WSSolicitud, List<string> FileNameZip)
        {
            string RootPath = GeneralInfo.DownloadZipPath;
            string SolDownloadPath = FixPath(Path.Combine(RootPath, _WSSolicitud.IdSolicitud));
            //***************************************
            int StepI = 2;
            if (!RLocal) StepI--;
            if (!RCentral) StepI--;
            NumeroPaquetes = FileNameZip.Count;
            Log("Extrayendo archivo .zip...");
            //Realiza la extracción
            if (CanExecuteStep(_WSSolicitud.EstatusAuditaNET, SolicitudSAT.Status.Extrayendo))
            {
                ChangeEstatus(ref _WSSolicitud, SolicitudSAT.Status.Extrayendo);
                ProcesoExtraccion = 0;
                //Valida todos los archivos
                foreach (string ArchivoZip in FileNameZip)
                {
                    Log("Archivo: " + ArchivoZip);
                    // -1 keeps the current percentage and only marks the row as processing.
                    ChangeStatusProgress(StepI, -1, "Procesando...", null);
                    //Crea un directorio si no existe con el id de la solicitud
                    if (!Directory.Exists(SolDownloadPath))
                        Directory.CreateDirectory(SolDownloadPath);
                    Log("Ruta de extracción: " + SolDownloadPath);
                    //Realiza la extracción del paquete
                    using (ZipFile paquete = ZipFile.Read(ArchivoZip))
                    {
                        paquete.ExtractProgress += Zip_ExtractProgress;
                        paquete.ExtractAll(SolDownloadPath, ExtractExistingFileAction.OverwriteSilently);
                        paquete.Dispose();
                    }
                    // Integer share per package: 2 packages add 50 each, while 3 add 33 each, and
                    // the final call below raises the row to 100.
                    ProcesoExtraccion += 100 / NumeroPaquetes;
                }
            }
            else
                ChangeStatusProgress(StepI, 100, null, null);
            // Always ends at 100 and Completo, with the extraction folder as the message.
            ChangeStatusProgress(StepI, 100, "Completo", Path.Combine(RootPath, _WSSolicitud.IdSolicitud));
            return SolDownloadPath;
        }
        /// <summary>
        /// Saves the status Importando, starts the timer that polls progress, runs WS_Import on
        /// this thread and hands its result to ImportProcessCompleted.
        /// </summary>
        private void Execute_Importacion(ref CLS_SolicitudInfo _WSSolicitud, String FinalPathZip)
        {
            Log("Importando...");
            ChangeEstatus(ref _WSSolicitud, SolicitudSAT.Status.Importando);
            int StepI = 3;
            if (!RLocal) StepI--;
            if (!RCentral) StepI--;
            ChangeStatusProgress(StepI, 0, "En Proceso", "Importando...");
            // Built without a connection string, unlike in ImportacionStartProcess.
            ImportBAL = new CLS_ImportarCFDISAT();
            ImportBAL.ExecutionPath = this.ExecutionPath;
            ImportBAL.PathXMLs = FinalPathZip;
            ImportBAL.ProgressImport = 0;
            ImportBAL.WSSolicitudInfo = _WSSolicitud;
            ImportTimer.Enabled = true;
            //*********
            ImportTimer.Start();
            //*********
            string ResultImportacion;
            try
            {
                ResultImportacion = ImportBAL.WS_Import();
            }
            catch
            {
                // The timer is stopped before rethrowing so that it stops polling an importer that
                // has failed.
                ImportTimer.Stop();
                throw;
            }
            //**************
            ImportProcessCompleted(new RunWorkerCompletedEventArgs(ResultImportacion, null, false));
        }

        //Utilierías
        private bool CanExecuteStep(SolicitudSAT.Status Current, SolicitudSAT.Status Next)
        {
            switch (Current)
            {
                case SolicitudSAT.Status.DescargaFallida: return Next == SolicitudSAT.Status.Descargando;
                case SolicitudSAT.Status.ExtraccionFallida: return Next == SolicitudSAT.Status.Extrayendo;
                case SolicitudSAT.Status.ImportacionFallida: return Next == SolicitudSAT.Status.Importando;
                case SolicitudSAT.Status.RecuperacionFallida: return Next == SolicitudSAT.Status.Recuperando;
                default: return true;
            }
        }
        /// <summary>
        /// Saves the new status, drops the request's priority when it was waiting for download or
        /// recovery, then reloads SolicitudInfo.
        /// </summary>
        private void ChangeEstatus(ref CLS_SolicitudInfo _WSSolicitud, SolicitudSAT.Status WsEstatus)
        {
            // Read before the overwrite, because afterwards the waiting status is gone.
            bool WasWaiting = _WSSolicitud.EstatusAuditaNET == SolicitudSAT.Status.EsperaDescarga || _WSSolicitud.EstatusAuditaNET == SolicitudSAT.Status.EsperaRecuperacion;
            _WSSolicitud.EstatusAuditaNET = WsEstatus;
            SATSolicitudBAL.Save(_WSSolicitud);
            if (WasWaiting) SATSolicitudBAL.RemovePriority(_WSSolicitud.Id);
            LoadData();
        }
        /// <summary>
        /// Updates one row of the step list. A negative percentage or a null text leaves that field
        /// unchanged, and a bad index or missing list is only written to the console.
        /// </summary>
        private void ChangeStatusProgress(int StepIndex, int Progreso, String Estado, String Mensaje)
        {
            try
            {
                if (Progreso >= 0) StepProgressList[StepIndex].Progreso = Progreso;
                if (Estado != null) StepProgressList[StepIndex].Estatus = Estado;
                if (Mensaje != null) StepProgressList[StepIndex].Mensaje = Mensaje;
            }
            catch (Exception ex) { Console.WriteLine("ChangeStatusProgress: " + ex.Message); }
        }
        /// <summary>
        /// Appends one time-stamped line to a file per request and day, such as LOG_ANDB_15_ plus
        /// the yyyyMMdd date for request 15 with no identifier. Write errors go to the console and
        /// never stop the run.
        /// </summary>
        private void Log(string msg)
        {
            try
            {
                string outputPath = Path.Combine(ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(outputPath)) Directory.CreateDirectory(outputPath);
                string fileName;
                if (String.IsNullOrWhiteSpace(LogIdentifier))
                    fileName = Path.Combine(outputPath, $"LOG_ANDB_{NumDoc_Solicitud}_{DateTime.Now.ToString("yyyyMMdd")}.txt");
                else
                    fileName = Path.Combine(outputPath, $"LOG_{LogIdentifier}_ANDB_{NumDoc_Solicitud}_{DateTime.Now.ToString("yyyyMMdd")}.txt");
                string txt = $"{DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff")} - {msg}{Environment.NewLine}";
                File.AppendAllText(fileName, txt);
            }
            catch (Exception ex) { Console.WriteLine("LOG: " + ex.Message); }
        }
        /// <summary>
        /// Path.GetPathRoot is empty for relative paths, so "Descargas\p1.zip" is joined to
        /// ExecutionPath while "C:\x.zip" is returned as it is.
        /// </summary>
        public string FixPath(string path)
        {
            return string.IsNullOrWhiteSpace(Path.GetPathRoot(path)) ? Path.Combine(ExecutionPath, path) : path;
        }
        /// <summary>
        /// Runs after each extracted entry and combines this package's share with the percentage
        /// already earned by earlier packages.
        /// </summary>
        private void Zip_ExtractProgress(object sender, ExtractProgressEventArgs e)
        {
            try
            {
                if (e.EventType == ZipProgressEventType.Extracting_AfterExtractEntry)
                {
                    // Integer percentage within the current package; a zip without entries divides
                    // by zero here, and the catch below handles it.
                    double prgtmp = (e.EntriesExtracted * 100) / e.EntriesTotal;
                    //Se actualiza evaluando si es doble respaldo o respaldo único
                    int StepI = 2;
                    if (!RLocal) StepI--;
                    if (!RCentral) StepI--;
                    // For example, with 2 packages, halfway through the second gives 50/2 = 25
                    // plus 50 earned, so 75.
                    ChangeStatusProgress(StepI, (int)Math.Round(prgtmp / NumeroPaquetes) + ProcesoExtraccion, null, null);
                }
            }
            catch (Exception ex) { Console.WriteLine(ex.Message); }
        }
        /// <summary>
        /// Saves the zip as an attachment tied to the request's id and IdSolicitud, and does
        /// nothing when the file is missing. Errors are rethrown with an UploadZip prefix.
        /// </summary>
        private void UploadZip(string FileZipURL, string NombrePaquete, int Id, string IdSolicitud)
        {
            try
            {
                if (File.Exists(FileZipURL))
                {
                    //***************************************
                    CLS_FileAttachInfo AttachInfo;
                    FileInfo FileZip = new FileInfo(FileZipURL);
                    // The name is the package id plus the file's extension, the extension also
                    // serves as ContentType, and the whole file is read into memory.
                    AttachInfo = new CLS_FileAttachInfo()
                    {
                        FileName = NombrePaquete + FileZip.Extension,
                        FileSize = (int)FileZip.Length,
                        FileData = File.ReadAllBytes(FileZipURL),
                        ContentType = FileZip.Extension,
                        ProgramSec = IdSolicitud,
                        IdSec = Id
                    };
                    CLS_FileAttach BAL = new CLS_FileAttach();
                    BAL.Save(AttachInfo);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("UploadZip: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Sends one zip to the backup service and returns an empty string on success or the error
        /// text otherwise, never throwing, which the retry loop in Execute_Respaldo depends on.
        /// </summary>
        private string UploadWSZip(CLS_DescargaInfo DescargaInfo)
        {
            try
            {
                CLS_RequestService RequestWS = new CLS_RequestService();
                Dictionary<string, string> Atributos = new Dictionary<string, string>();
                Atributos.Add("IdPackageSAT", DescargaInfo.IdPaquete);
                //***************************************
                byte[] FileZip = CLS_FileAccess.GetFileAsByteArray(DescargaInfo.RutaZip);
                XDocument XMLRequest = RequestWS.CreateXML_Call("RespaldoPaquete", Atributos);
                XDocument XMLResult = RequestWS.SavePackageBackSAT(XMLRequest, FileZip);
                // Reads the Value, Message and Comments attributes of the Result element under
                // Response and Answer in the reply.
                string ValueResult = RequestWS.GetValueAttrib(XMLResult, "Response", "Answer", "Result", "Value");
                string MessageResult = RequestWS.GetValueAttrib(XMLResult, "Response", "Answer", "Result", "Message");
                string CommentResult = RequestWS.GetValueAttrib(XMLResult, "Response", "Answer", "Result", "Comments");
                //***************************************
                //Valida si existe error
                if (!string.IsNullOrEmpty(CommentResult))
                {
                    throw new Exception(CommentResult);
                }
                else if (Convert.ToInt32(ValueResult) <= 0)
                {
                    throw new Exception(MessageResult);
                }
                return string.Empty;
                //***************************************
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }
    }
}
