/*
 * Downloads the SAT package zip files for one stored request and records each download, both
 * locally and on a remote service. There are two entry points. StartProcess works from a request
 * id, writes progress to a per-request log file and throws on failure.
 * StartProcessDowloadAutomatic returns result codes and downloads only the packages not yet marked
 * as downloaded. Both entry points must load the company and the general configuration first,
 * because the download methods read GeneralInfo.DownloadZipPath. Request state lives in instance
 * fields (NumDoc_Solicitud, SolicitudInfo, GeneralInfo, StepProgressList), so one instance carries
 * that state from validation through download.
 */
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using ConnectorSATCore.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using System.Linq;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.Global;
using Status = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status;

namespace SATProcessCore.BusinessLayer.Service
{
    /// <summary>
    /// Each entry point fills the instance fields during validation, and the private download
    /// methods then read those fields instead of taking parameters.
    /// </summary>
    public class CLS_DescargaCFDI_BAL
    {
        /// <summary>
        /// Loads and saves requests. ChangeEstatus persists status changes through it, and LoadData
        /// reloads the request through it.
        /// </summary>
        CLS_Solicitud_BAL SATSolicitudBAL;
        CLS_GeneralConfig_BAL GeneralConfigBAL;
        /// <summary>
        /// Filled during validation. Its DownloadZipPath has already been made absolute by FixPath
        /// before any download method reads it.
        /// </summary>
        CLS_GeneralConfig_Info GeneralInfo;
        CLS_CompaniaInfo CompanyInfo;
        
        /// <summary>
        /// Set to true while DownloadProcess runs and cleared on both its success path and its
        /// failure path.
        /// </summary>
        bool Processing = false;
        /// <summary>
        /// Reset to false at the start of each execute method. DownloadProcess reads it to choose
        /// between the Recuperada and Aceptada statuses on success.
        /// </summary>
        bool isRecovering = false;

        public string LogIdentifier { get; set; }
        
        /// <summary>
        /// Used for certificate lookups in every download path, including the automatic one, which
        /// otherwise works with the connection string passed to it.
        /// </summary>
        private string _ConnectionString = "";
        /// <summary>
        /// Base folder for the log directory and for download paths given in relative form.
        /// </summary>
        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        
        /// <summary>
        /// A null, empty or whitespace argument falls back to CONFIG.SystemConnectionString. Both
        /// business objects built here share the chosen connection string.
        /// </summary>
        public CLS_DescargaCFDI_BAL(string ConnectionString = "")
        {
            if (!string.IsNullOrWhiteSpace(ConnectionString))
            {
                _ConnectionString = ConnectionString;
            }
            else
            {
                _ConnectionString = CONFIG.SystemConnectionString;
            }

            SATSolicitudBAL = new CLS_Solicitud_BAL(_ConnectionString);
            GeneralConfigBAL = new CLS_GeneralConfig_BAL(_ConnectionString);
            EstatusBAL = new CLS_EstatusBAL("");
            
        }

        /// <summary>
        /// Replaces SolicitudInfo with a fresh copy read through CONFIG.CONN_STRING_BOOK. When
        /// NumDoc_Solicitud is zero or negative, the previous SolicitudInfo is kept unchanged.
        /// </summary>
        private void LoadData()
        {
            
            if (NumDoc_Solicitud > 0)
            {
                SolicitudInfo = SATSolicitudBAL.GetEntityObject(NumDoc_Solicitud, CONFIG.CONN_STRING_BOOK);
                
            }

        }

        public enum Step
        {
            Descargando = 1
        }

        /// <summary>
        /// One row of progress reporting. Progreso is a percentage from 0 to 100, and Estatus and
        /// Mensaje are free text set by ChangeStatusProgress.
        /// </summary>
        public class StepProcess
        {
            public int Paso { get; set; }
            public Step Descripcion { get; set; }
            public int Progreso { get; set; }
            public string Estatus { get; set; }
            public string Mensaje { get; set; }
        }

        CLS_EstatusBAL EstatusBAL;
        CLS_SolicitudInfo SolicitudInfo;
        /// <summary>
        /// Indexed by step position. Only index 0 (Descargando) exists, so every
        /// ChangeStatusProgress call here uses index 0.
        /// </summary>
        List<StepProcess> StepProgressList;

        /// <summary>
        /// Replaces the whole list, so any earlier progress is discarded and the single step starts
        /// at 0 with "En espera".
        /// </summary>
        private void LoadStepDefault()
        {
            List<StepProcess> _StepProgress = new List<StepProcess>();
            

            _StepProgress.Add(new StepProcess() { Paso = 1, Descripcion = Step.Descargando, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });

            StepProgressList = _StepProgress;
        }


        /// <summary>
        /// Failures come back as result objects instead of exceptions: 1005 for a missing or
        /// non-positive request, 1009 for missing company data or RFC, 1010 for an empty download
        /// path, and 999 for any exception. All lookups use the ConnectionString argument.
        /// </summary>
        public SATProcessCore.EntityObjects.SATWSProcess.IResult StartProcessDowloadAutomatic(CLS_SolicitudInfo solicitudInfoSAT, string ConnectionString)
        {
            try
            {

                // Stored so that LoadData and Log can use the request number. It becomes 0 when
                // the request is null.
                NumDoc_Solicitud = solicitudInfoSAT?.Id ?? 0;
                Funciones.Log("StartProcessDowloadAutomatic ", $"Solicitud_{solicitudInfoSAT?.Id}");

                #region Validations
#pragma warning disable CS0472
                if (solicitudInfoSAT == null || solicitudInfoSAT.Id <= 0) {
                    return new SATProcessCore.EntityObjects.SATWSProcess.ResultProcess("1005", SATProcessCore.EntityObjects.SATWSProcess.eTypeResult.Failed);
                }

                //////////////////////////////////////////////////////////////////////
                CLS_CompaniaBAL companyBAL = new CLS_CompaniaBAL { ConnectionString = ConnectionString };
                // The company lookup uses the caller's connection string, not the one given to the
                // constructor.
                CompanyInfo = companyBAL.GetCompaniaInfo();
                if (CompanyInfo == null || string.IsNullOrEmpty(CompanyInfo.Rfc)) {
                    return new SATProcessCore.EntityObjects.SATWSProcess.ResultProcess("1009", SATProcessCore.EntityObjects.SATWSProcess.eTypeResult.Failed);
                }
                //////////////////////////////////////////////////////////////////////
                GeneralConfigBAL = new CLS_GeneralConfig_BAL(ConnectionString);
                // Rebuilds GeneralConfigBAL on the caller's connection, so later use of this field
                // on the instance also goes to that database.
                GeneralInfo = GeneralConfigBAL.GetGeneralConfigInfo(ConnectionString);
                if(string.IsNullOrEmpty(GeneralInfo.DownloadZipPath)){
                    return new SATProcessCore.EntityObjects.SATWSProcess.ResultProcess("1010", SATProcessCore.EntityObjects.SATWSProcess.eTypeResult.Failed);
                }
                // Turns a relative setting into an absolute one. For example, "Zips" becomes
                // ExecutionPath\Zips, while an absolute path is kept as it is.
                GeneralInfo.DownloadZipPath = FixPath(GeneralInfo.DownloadZipPath);
#pragma warning restore CS0472
                #endregion


                // Validation has left GeneralInfo set, and Execute_DescargaAutomatica depends on
                // that field.
                return Execute_DescargaAutomatica(solicitudInfoSAT, ConnectionString);
                
            }
            catch (Exception ex)
            {
                // Stores the exception message on the request object so the caller can read it
                // next to the 999 result.
                solicitudInfoSAT.Mensaje = ex.Message;
                return new SATProcessCore.EntityObjects.SATWSProcess.ResultProcess("999", SATProcessCore.EntityObjects.SATWSProcess.eTypeResult.Failed, ex.Message);

            }
        }

        /// <summary>
        /// Logs a start banner, validates, loads the request and runs DownloadProcess. Any failure
        /// is logged and rethrown, and the finally block always writes the end banner.
        /// </summary>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                NumDoc_Solicitud = SolicitudId;
                Log("===|INICIA DESCARGA CFDI|=============================================================================================");

                

                #region Validations
                if (NumDoc_Solicitud <= 0)
                {
                    throw new Exception("No se recibió el Id de la solicitud.");
                }

                //////////////////////////////////////////////////////////////////////
                Log("Cargando datos de la empresa...");
                // Built without a connection string, unlike the automatic path.
                CLS_CompaniaBAL companyBAL = new CLS_CompaniaBAL();
                CompanyInfo = companyBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                {
                    throw new Exception("Debe configurar los datos de la empresa.");
                }
                if(string.IsNullOrEmpty(CompanyInfo.Rfc))
                {
                    throw new Exception("Debe configurar el RFC de la empresa.");
                }
                //////////////////////////////////////////////////////////////////////
                Log("Cargando configuración general...");
                // The call takes no argument, so it uses the connection chosen in the constructor.
                GeneralInfo = GeneralConfigBAL.GetGeneralConfigInfo();
                //////////////////////////////////////////////////////////////////////
                Log("Verificando ruta de descarga...");
                if (string.IsNullOrEmpty(GeneralInfo.DownloadZipPath))
                {
                    throw new Exception("Falta configurar la ruta de descargas .zip");
                }
                GeneralInfo.DownloadZipPath = FixPath(GeneralInfo.DownloadZipPath);
                #endregion

                Log("Cargando solicitud...");
                // Must run before DownloadProcess, which throws when SolicitudInfo is still null
                // or has a non-positive Id.
                LoadData();

                LoadStepDefault();

                DownloadProcess();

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

                Log("===|FINALIZA DESCARGA CFDI|===========================================================================================");
            }

        }

        /// <summary>
        /// On success, marks the request Recuperada or Aceptada. On failure, it turns the
        /// in-progress status into its failed counterpart, may ask SAT to verify the request again,
        /// saves the final status and rethrows the original exception.
        /// </summary>
        private void DownloadProcess()
        {
            
            Processing = true;

            if (SolicitudInfo == null || SolicitudInfo.Id <= 0)
            {
                throw new Exception("No se ha cargado la solicitud.");
            }

            // ChangeEstatus calls LoadData, which reassigns SolicitudInfo. This local keeps
            // referring to the object this method started with, so status changes and saves apply
            // to that same object.
            CLS_SolicitudInfo _SolicitudInfo = SolicitudInfo;

            try
            {
                List<string> FilesDownload = new List<string>();
                LoadStepDefault();
                Log("Descargando...");
                #region Descarga
                FilesDownload = Execute_Descarga(_SolicitudInfo);

                if (isRecovering)
                    ChangeEstatus(_SolicitudInfo, Status.Recuperada);
                else
                    ChangeEstatus(_SolicitudInfo, Status.Aceptada);

                // Reloads the request after the final save so SolicitudInfo reflects the stored
                // state.
                LoadData();

                Processing = false;
                

                #endregion
            }
            catch (Exception ex)
            {
                
                Log("Ocurrió el siguiente conflicto al intentar la descarga: " + ex.Message);
                
                #region Control de estatus de error
                // Reads the status set by Execute_Descarga at the moment of failure. A failure
                // during the download loop finds Descargando and becomes DescargaFallida. Statuses
                // not listed here stay as they are.
                switch (_SolicitudInfo.EstatusAuditaNET)
                {
                    case Status.Descargando:
                        _SolicitudInfo.EstatusAuditaNET = Status.DescargaFallida;
                        // Only the download case updates step progress, setting it to 0 with
                        // "Error" and the exception message.
                        ChangeStatusProgress(0, 0, "Error", ex.Message);
                        break;
                    
                    case Status.Extrayendo:
                        _SolicitudInfo.EstatusAuditaNET = Status.ExtraccionFallida;
                        break;
                    
                    case Status.Importando:
                        _SolicitudInfo.EstatusAuditaNET = Status.ImportacionFallida;
                        break;
                    
                    case Status.Recuperando:
                        _SolicitudInfo.EstatusAuditaNET = Status.RecuperacionFallida;
                        break;
                }
                #endregion

                #region Vencida 72 HRS
                // After a failed download, the request is checked with SAT again. If that check
                // sets Vencida, the status stays Vencida; any other result goes back to
                // DescargaFallida.
                if (_SolicitudInfo.EstatusAuditaNET == Status.DescargaFallida)
                {
                    CLS_SATWS_Peticiones SATWSPeticiones = new CLS_SATWS_Peticiones(new CLS_Certificate_BAL().GetByConnection(_ConnectionString, _SolicitudInfo.ProjectId));
                    
                    SATWSPeticiones.VerifyRequestWSSATNew(_SolicitudInfo, ConnectorSATCore.Requester.TipoDescargaMasivaTerceros.CFDI, ConnectorSATCore.EntityObjects.Enumeradores.Estado_Comprobante.Vigente,
                    ConnectorSATCore.EntityObjects.Enumeradores.Complemento.Ninguno);

                    if (_SolicitudInfo.EstatusAuditaNET != Status.Vencida) {
                        _SolicitudInfo.EstatusAuditaNET = Status.DescargaFallida;
                    }

                    // For an error mentioning "72hrs.", the status becomes Aceptada while the
                    // stored verification row is at most 72 hours old. 259200 seconds is 3 × 24 ×
                    // 3600.
                    if (ex.Message.Contains("72hrs."))
                    {
                        CLS_BookDataset ds = new CLS_BookDataset("SATProcessVerification", string.Format("{0}='{1}'", "IdSolicitud", _SolicitudInfo.IdSolicitud));
                        if(ds != null && ds.HeaderTable != null && ds.HeaderTable.Rows.Count > 0)
                        {
                            // The current time is rebuilt from its parts, which drops the
                            // milliseconds. For example, a row created at 10:00:00 on day 1 keeps
                            // the request Aceptada up to and including 10:00:00 on day 4.
                            if (Convert.ToDateTime(ds.HeaderTable.Rows[0]["FHA_ALTA"]).AddSeconds(259200) >= new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second))
                            {
                                _SolicitudInfo.EstatusAuditaNET = Status.Aceptada;
                            }

                        }
                    }
                }
                #endregion

                // Saves whichever status the steps above chose. The bare throw then rethrows the
                // original exception to StartProcess.
                ChangeEstatus(_SolicitudInfo, _SolicitudInfo.EstatusAuditaNET);
                Processing = false;
                throw;
            }

        }

        /// <summary>
        /// Creates RootPath\IdSolicitud if it is missing. It then downloads every package of the
        /// stored verification, whether or not the package was downloaded before, and stops at the
        /// first error by throwing. It returns the zip paths downloaded.
        /// </summary>
        private List<string> Execute_Descarga(CLS_SolicitudInfo _SolicitudInfo)
        {
            isRecovering = false;
            List<string> FilesDownload = new List<string>();
            string ErrMsg = string.Empty;
            
            string RootPath = GeneralInfo.DownloadZipPath;
            string PathDownload = Path.Combine(RootPath, _SolicitudInfo.IdSolicitud);
            if (!Directory.Exists(PathDownload))
            {
                Directory.CreateDirectory(PathDownload);
            }

            int PosProgressList = 0;
            // When the current status does not allow downloading, the step is skipped and an empty
            // list is returned. For example, ExtraccionFallida does not allow Descargando, and
            // DownloadProcess then still marks the request Aceptada.
            if (CanExecuteStep(_SolicitudInfo.EstatusAuditaNET, Status.Descargando))
            {
                ChangeStatusProgress(PosProgressList, 0, "En Proceso", "Descargando...");

                // Saving Descargando here is what lets the error handler in DownloadProcess map a
                // failure to DescargaFallida.
                ChangeEstatus(_SolicitudInfo, Status.Descargando);
                List<CLS_DescargaInfo> ResultsDownload = new List<CLS_DescargaInfo>();
                CLS_Verificacion_BAL VerificacionBAL = new CLS_Verificacion_BAL("");

                CLS_VerificacionInfo SATWSVerificacionInfo = VerificacionBAL.GetEntityObjectByFilter(string.Format("{0}='{1}'", "IdSolicitud", _SolicitudInfo.IdSolicitud));

                // A missing verification record or an empty package list ends the step with an
                // exception before any download is attempted.
                if (SATWSVerificacionInfo == null)
                {
                    throw new Exception("No se encontró la información de la verificación de la solicitud");
                }

                if (SATWSVerificacionInfo.Paquetes == null || SATWSVerificacionInfo.Paquetes.Count == 0)
                {
                    throw new Exception("No se encontraron los paquetes de la solicitud");
                }

                CLS_Descarga_BAL DescargaBAL = new CLS_Descarga_BAL("");
                // The certificate is looked up by the request's project on the constructor's
                // connection.
                CLS_SATWS_Peticiones SATWSPeticiones = new CLS_SATWS_Peticiones(new CLS_Certificate_BAL().GetByConnection(_ConnectionString, _SolicitudInfo.ProjectId));

                int DownloadedCount = 0;
                foreach (CLS_PaqueteInfo ThisPack in SATWSVerificacionInfo.Paquetes)
                {
                    CLS_DescargaInfo Descarga = new CLS_DescargaInfo();
                    // ErrMsg is passed by reference and filled by the request call. Any non-empty
                    // value stops the loop with that message. The call receives RootPath, not
                    // PathDownload.
                    Descarga = (CLS_DescargaInfo)SATWSPeticiones.DownloadFromSWSATOneByOne(_SolicitudInfo, RootPath, ref ErrMsg, ThisPack);
                    if (!string.IsNullOrEmpty(ErrMsg))
                    {
                        throw new Exception(ErrMsg);
                    }


                    ResultsDownload.Add(Descarga);
                    Log("Zip descargado: " + Descarga.RutaZip);
                    FilesDownload.Add(Descarga.RutaZip);
                    // Each package is saved locally and reported to the server as soon as it
                    // arrives, so packages that finished before a later failure stay recorded.
                    DescargaBAL.Save(Descarga);
                    SaveDownloadOnServer(Descarga, _SolicitudInfo);
                    DownloadedCount++;
                    // Integer percentage based on the packages done so far. With 3 packages, the
                    // progress values are 33, 66 and 100.
                    ChangeStatusProgress(PosProgressList, DownloadedCount * 100 / SATWSVerificacionInfo.Paquetes.Count, "En Proceso", "Descargando...");
                }

                // The final message carries the request's download folder.
                ChangeStatusProgress(PosProgressList, 100, "Completo", PathDownload);
                
                
            }
            
            return FilesDownload;
        }
        /// <summary>
        /// A failed status allows only a retry of the step that failed; every other status allows
        /// any step. For example, DescargaFallida allows Descargando, while ImportacionFallida
        /// refuses it.
        /// </summary>
        private bool CanExecuteStep(Status Current, Status Next)
        {
            switch (Current)
            {
                case Status.DescargaFallida:
                    return Next == Status.Descargando;
                
                case Status.ExtraccionFallida:
                    return Next == Status.Extrayendo;
                
                case Status.ImportacionFallida:
                    return Next == Status.Importando;
                
                case Status.RecuperacionFallida:
                    return Next == Status.Recuperando;
                
                default:
                    return true;
            }
        }

        /// <summary>
        /// Checks whether the request was waiting for a download or a recovery before overwriting
        /// the status, because the old value is gone after the assignment. When it was waiting, its
        /// priority entry is removed after the save. It ends by reloading SolicitudInfo.
        /// </summary>
        private void ChangeEstatus(CLS_SolicitudInfo _WSSolicitud, SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status WsEstatus)
        {
            bool IsWaitingDownload = _WSSolicitud.EstatusAuditaNET == Status.EsperaDescarga ||
                _WSSolicitud.EstatusAuditaNET == Status.EsperaRecuperacion;

            _WSSolicitud.EstatusAuditaNET = WsEstatus;
            SATSolicitudBAL.Save(_WSSolicitud);

            if (IsWaitingDownload)
            {
                SATSolicitudBAL.RemovePriority(_WSSolicitud.Id);
            }

            LoadData();
        }

        /// <summary>
        /// A negative progress value or a null string leaves that field unchanged. Any exception,
        /// such as a list that was never loaded or a bad index, is written to the console and not
        /// rethrown.
        /// </summary>
        private void ChangeStatusProgress(int StepIndex, int Progreso, string Estado, string Mensaje)
        {
            try
            {
                if (Progreso >= 0)
                {
                    StepProgressList[StepIndex].Progreso = Progreso;
                }

                if (Estado != null)
                {
                    StepProgressList[StepIndex].Estatus = Estado;
                }

                if (Mensaje != null)
                {
                    StepProgressList[StepIndex].Mensaje = Mensaje;
                }

            }
            catch(Exception ex)
            {
                Console.WriteLine("ChangeStatusProgress: " + ex.Message);
            }
        }

        /// <summary>
        /// Id of the request being processed. LoadData and the log file name both use it.
        /// </summary>
        int NumDoc_Solicitud;

        /// <summary>
        /// Appends one timestamped line to a daily file in ExecutionPath\SATProcessTMP. For request
        /// 15 with no LogIdentifier, the file is LOG_ANDA_15_yyyyMMdd.txt. With a LogIdentifier, it
        /// is prefixed as LOG_{id}_ANDA_. Logging errors go to the console so they never stop the
        /// process.
        /// </summary>
        private void Log(string msg)
        {
            try
            {
                var logPath = Path.Combine(ExecutionPath, "SATProcessTMP");
                if (!Directory.Exists(logPath))
                {
                    Directory.CreateDirectory(logPath);
                }

                string path = "";
                if (string.IsNullOrWhiteSpace(LogIdentifier))
                {
                    path = Path.Combine(logPath, $"LOG_ANDA_{NumDoc_Solicitud}_{DateTime.Now.ToString("yyyyMMdd")}.txt");
                }
                else
                {
                    path = Path.Combine(logPath, $"LOG_{LogIdentifier}_ANDA_{NumDoc_Solicitud}_{DateTime.Now.ToString("yyyyMMdd")}.txt");
                }

                string msgwriter = $"{DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff")} - {msg}{Environment.NewLine}";
                File.AppendAllText(path, msgwriter);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        /// <summary>
        /// Path.GetPathRoot returns an empty root for a relative path such as "Descargas", which is
        /// then combined with ExecutionPath. A rooted path such as "C:\Data" or a UNC share path is
        /// returned unchanged.
        /// </summary>
        private string FixPath(string path)
        {
            if (string.IsNullOrWhiteSpace(Path.GetPathRoot(path)))
            {
                return Path.Combine(ExecutionPath, path);
            }
            else
            {
                return path;
            }
        }

        /// <summary>
        /// Downloads only the packages not yet flagged Downloaded, so a repeated run continues
        /// where the last one stopped. A failure in one package is stored in that package's Message
        /// and the loop moves on. The result is 1003 when there is no usable verification, 1018
        /// when any package is still missing, 5000 with the file list on success, and 999 on any
        /// other exception.
        /// </summary>
        private SATProcessCore.EntityObjects.SATWSProcess.ResultDonwload Execute_DescargaAutomatica(CLS_SolicitudInfo solicitudInfoSAT, string ConnectionString)
        {
            List<string> FilesDownload = new List<string>();

            Funciones.Log("Execute_DescargaAutomatica ", $"Solicitud_{solicitudInfoSAT.Id}");

            try
            {
                isRecovering = false;
                string ErrMsg = string.Empty;

                string RootPath = GeneralInfo.DownloadZipPath;
                string PathDownload = Path.Combine(RootPath, solicitudInfoSAT.IdSolicitud);
                if (!Directory.Exists(PathDownload))
                {
                    Directory.CreateDirectory(PathDownload);
                }

                List<CLS_DescargaInfo> ResultsDownload = new List<CLS_DescargaInfo>();
                CLS_Verificacion_BAL VerificacionBAL = new CLS_Verificacion_BAL(ConnectionString);

                CLS_VerificacionInfo SATWSVerificacionInfo = VerificacionBAL.GetEntityObjectByFilter(string.Format("{0}='{1}'", "IdSolicitud", solicitudInfoSAT.IdSolicitud));

                // Needs a verification record with a non-blank IdsPaquete and at least one
                // package. Otherwise it returns 1003 without creating any download.
                if (SATWSVerificacionInfo == null || string.IsNullOrWhiteSpace(SATWSVerificacionInfo.IdsPaquete) || SATWSVerificacionInfo.Paquetes.Count == 0)
                {
                    return new SATProcessCore.EntityObjects.SATWSProcess.ResultDonwload("1003", SATProcessCore.EntityObjects.SATWSProcess.eTypeResult.Failed);
                }

                CLS_Descarga_BAL DescargaBAL = new CLS_Descarga_BAL(ConnectionString);
                CLS_SATWS_Peticiones SATWSPeticiones = new CLS_SATWS_Peticiones(new CLS_Certificate_BAL().GetByConnection(_ConnectionString, solicitudInfoSAT.ProjectId)); 
                SATProcessCore.EntityObjects.SATWSProcess.ResultDonwload downloadResult = new SATProcessCore.EntityObjects.SATWSProcess.ResultDonwload("5000", SATProcessCore.EntityObjects.SATWSProcess.eTypeResult.Successful);

                // Filtering on the Downloaded flag is what makes retries skip packages fetched in
                // earlier runs.
                var PacksaDownload = SATWSVerificacionInfo.Paquetes.Where(x => !x.Downloaded)?.ToList();

                foreach (CLS_PaqueteInfo ThisPack in PacksaDownload)
                {
                    try
                    {
                        CLS_DescargaInfo Descarga = null;
                    
                        // ErrMsg is passed by reference. A non-empty value is thrown so the
                        // package-level catch records it on the package.
                        var resultDownload = SATWSPeticiones.DownloadFromSWSATOneByOneNew(solicitudInfoSAT, RootPath, ref ErrMsg, ThisPack);
                        if (!string.IsNullOrWhiteSpace(ErrMsg))
                        {
                            throw new Exception(ErrMsg);
                        }
                        // A null result skips the package without marking it downloaded, so the
                        // completeness check below still returns 1018.
                        if (resultDownload == null) {
                            continue;
                        }

                        Descarga = new CLS_DescargaInfo(resultDownload);
                        var PackFile = new FileInfo(Descarga.RutaZip);
                        // A zero-length zip counts as a failed download. The package stays
                        // unflagged and gets this message.
                        if (PackFile.Length <= 0)
                        {
                            throw new Exception("Paquete dañado o corrupto, intente descargarlo nuevamente.");
                        }

                        //Si llegan aquí es que se descargó sin problemas
                        ThisPack.Downloaded = true;
                        // The flag and the message are changed only in memory; they are stored by
                        // the VerificacionBAL.Save call after the loop.
                        ThisPack.Message = "Paquete descargado correctamente";

                        ResultsDownload.Add(Descarga);
                        FilesDownload.Add(Descarga.RutaZip);
                        DescargaBAL.Save(Descarga);
                        SaveDownloadOnServer(Descarga, solicitudInfoSAT);

                    }
                    catch (Exception ex) {
                        //Si llegan aquí es que falló la descarga de algún paquete
                        ThisPack.Message = ex.Message;
                    }
                }

                // Saving before the completeness check keeps the flags and messages of this run
                // even when the result is 1018. The check compares the total package count with
                // the number flagged Downloaded.
                VerificacionBAL.Save(SATWSVerificacionInfo);
                //Se verifica si se descargaron todos
                if (SATWSVerificacionInfo.Paquetes.Count != SATWSVerificacionInfo.Paquetes.Where(x => x.Downloaded).Count()) {
                    return new SATProcessCore.EntityObjects.SATWSProcess.ResultDonwload("1018", EntityObjects.SATWSProcess.eTypeResult.Failed, "");
                }

                // Lists only the zips downloaded in this run, not those downloaded in earlier
                // runs.
                downloadResult.FilesDownload = FilesDownload;
                return downloadResult;

            }
            catch (Exception ex)
            {
                Funciones.Log("Execute_DescargaAutomatica fallo=" + ex.Message, $"Solicitud_{solicitudInfoSAT.Id}");
                // Newlines are removed so the stored request message stays on one line.
                solicitudInfoSAT.Mensaje = ex.Message.Replace(Environment.NewLine, "");

                return new SATProcessCore.EntityObjects.SATWSProcess.ResultDonwload("999", SATProcessCore.EntityObjects.SATWSProcess.eTypeResult.Failed, ex.Message);
            }
        }


        /// <summary>
        /// Reports a downloaded zip to the project's remote service as an XML "Descarga" call. The
        /// call carries the server-side request id, package id, zip name and zip path, and the
        /// method returns the Value answer as an integer. Any exception, including one thrown for a
        /// non-empty Comments answer, makes it return -1. The callers shown here ignore the return
        /// value.
        /// </summary>
        private int SaveDownloadOnServer(CLS_DescargaInfo SATWSDescargaInfo, CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                // The service connection comes from the project's EstuderConnectionString, found
                // through the permissions factory.
                CLS_RequestService SATWSRequestService = new CLS_RequestService(SATProcessCore.BusinessLayer.Permissions.CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance().GetProjectById(SATWSSolicitudInfo.ProjectId, "").EstuderConnectionString);
                
                Dictionary<string, string> parameters = new Dictionary<string, string>();
                parameters.Add("RequestId", SATWSRequestService.GetRequestIdOnServer(SATWSSolicitudInfo).ToString());
                parameters.Add("IdPackageSAT", SATWSDescargaInfo.IdPaquete);
                parameters.Add("NameZip", SATWSDescargaInfo.NombreZip);
                parameters.Add("PathZip", SATWSDescargaInfo.RutaZip);
                System.Xml.Linq.XDocument Requestxml = SATWSRequestService.CreateXML_Call("Descarga", parameters, SATWSSolicitudInfo.ProjectId);
                System.Xml.Linq.XDocument xmlResult = SATWSRequestService.SaveDownloadSAT(Requestxml);

                // Each answer field is read from the element path Response/Answer/Result under the
                // named attribute.
                string Key = SATWSRequestService.GetValueAttrib(xmlResult, new string[] { "Response", "Answer", "Result", "Value" });
                string Msg = SATWSRequestService.GetValueAttrib(xmlResult, new string[] { "Response", "Answer", "Result", "Message" });
                string MsgComments = SATWSRequestService.GetValueAttrib(xmlResult, new string[] { "Response", "Answer", "Result", "Comments" });
                if (!string.IsNullOrEmpty(MsgComments))
                {
                    throw new Exception(MsgComments);
                }

                // A Key that is not numeric makes Convert.ToInt32 throw. The empty catch turns
                // that into the -1 result below.
                return Convert.ToInt32(Key);
            }
            catch(Exception)
            { }

            return -1;
        }

    }

}
