/*
 * Downloads the SAT zip packages for one stored request and keeps the request's persisted status
 * in step with each stage. StartProcess checks the request id, the company record, its RFC and the
 * download path, then loads the request and calls DownloadProcess. Execute_Descarga reads the
 * request's verification record and downloads each package in turn. Each package is saved locally
 * and reported to a server, while a one-entry in-memory progress list is updated. Every status
 * change goes through ChangeEstatus, which saves the request and reloads SolicitudInfo. On
 * failure, the in-progress status becomes its failed counterpart, download failures are checked
 * again with the web service, and a log line goes to a daily file.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public class CLS_DescargaCFDI_BAL
    {
        /// <summary>
        /// Loaded in StartProcess; Execute_Descarga reads DownloadZipPath from it, so the process
        /// must start through StartProcess.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralInfo;
        /// <summary>
        /// Only checked for presence and a non-empty RFC before downloading.
        /// </summary>
        private CLS_CompaniaInfo CompanyInfo;

        /// <summary>
        /// Base folder for the log directory and for resolving a relative download path in FixPath.
        /// </summary>
        public String ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;

        private bool Processing = false;
        /// <summary>
        /// Execute_Descarga resets this to false on entry; DownloadProcess reads it afterwards to
        /// choose between Descargada and DescargaCompleta.
        /// </summary>
        private bool isRecovering = false;

        /// <summary>
        /// Reloaded from the store by LoadData after every status change, so it reflects the last
        /// saved state of the request.
        /// </summary>
        CLS_SolicitudInfo SolicitudInfo;
        CLS_Solicitud_BAL SATSolicitudBAL = new CLS_Solicitud_BAL();
        CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();

        public String LogIdentifier { get; set; }

        public enum Step
        {
            Descargando = 1
        }

        /// <summary>
        /// One progress row: step number, step kind, percentage, status text and message, all
        /// written by ChangeStatusProgress.
        /// </summary>
        public class StepProcess
        {
            public int Paso { get; set; }
            public Step Descripcion { get; set; }
            public int Progreso { get; set; }
            public string Estatus { get; set; }
            public string Mensaje { get; set; }
        }

        /// <summary>
        /// Replaced wholesale by LoadStepDefault; ChangeStatusProgress writes into it by index, so
        /// it needs at least one entry first.
        /// </summary>
        private List<StepProcess> StepProgressList;

        /// <summary>
        /// Request id used by LoadData and also as part of the log file name.
        /// </summary>
        int NumDoc_Solicitud;

        /// <summary>
        /// The order of steps matters: company and configuration are validated before the request
        /// is loaded, and LoadData must fill SolicitudInfo before DownloadProcess, which throws
        /// otherwise.
        /// </summary>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                NumDoc_Solicitud = SolicitudId;
                Log("===|INICIA DESCARGA CFDI|=============================================================================================");
                // Checked after the start banner is logged, so even an invalid id leaves a log
                // file named with that id.
                if (NumDoc_Solicitud <= 0)
                {
                    throw new Exception("No se recibió el Id de la solicitud.");
                }

                Log("Cargando datos de la empresa...");
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL();
                CompanyInfo = CompaniaBAL.GetCompaniaInfo();

                if (CompanyInfo == null)
                {
                    throw new Exception("Debe configurar los datos de la empresa.");
                }

                if (string.IsNullOrEmpty(CompanyInfo.Rfc))
                {
                    throw new Exception("Debe configurar el RFC de la empresa.");
                }

                Log("Cargando configuración general...");
                GeneralInfo = GeneralConfigBAL.GetGeneralConfigInfo();

                Log("Verificando ruta de descarga...");
                if (string.IsNullOrEmpty(GeneralInfo.DownloadZipPath))
                {
                    throw new Exception("Falta configurar la ruta de descargas .zip");
                }
                // A relative path is resolved against ExecutionPath before any folder is created
                // under it.
                GeneralInfo.DownloadZipPath = FixPath(GeneralInfo.DownloadZipPath);

                Log("Cargando solicitud...");
                LoadData();

                LoadStepDefault();

                DownloadProcess();
                Log("Proceso finalizado correctamente.");
            }
            catch (Exception ex)
            {
                Log("Ocurrió el siguiente conflicto: " + ex.Message);
                // Logged first, then rethrown; the finally block still writes the closing banner
                // on both success and failure.
                throw ex;
            }
            finally
            {
                Log("===|FINALIZA DESCARGA CFDI|===========================================================================================");
            }

        }

        /// <summary>
        /// Sets the final status on success. On any exception it converts the current in-progress
        /// status into a failed one, saves it, and rethrows the same exception.
        /// </summary>
        private void DownloadProcess()
        {
            Processing = true;

            if (SolicitudInfo == null || SolicitudInfo.Id <= 0)
            {
                throw new Exception("No se ha cargado la solicitud.");
            }

            var _WSSolicitudDataSet = SolicitudInfo;


            try
            {
                Log("Descargando...");
                // Resets the progress row to "En espera" at 0% before the download starts.
                LoadStepDefault();
                List<string> FileZipPath = new List<string>();
                FileZipPath = Execute_Descarga(ref _WSSolicitudDataSet);

                // Because isRecovering is reset in Execute_Descarga, success normally saves
                // DescargaCompleta.
                ChangeEstatus(ref _WSSolicitudDataSet, isRecovering ? SolicitudSAT.Status.Descargada : SolicitudSAT.Status.DescargaCompleta);
                LoadData();

                Processing = false;
            }
            catch (Exception ex)
            {
                Log("Ocurrió el siguiente conflicto al intentar la descarga: " + ex.Message);

                // Maps each in-progress status to its failed counterpart; any other status stays
                // as it is. Execute_Descarga sets Descargando before fetching packages, so errors
                // during download hit the first case.
                switch (_WSSolicitudDataSet.EstatusAuditaNET)
                {
                    case SolicitudSAT.Status.Descargando:
                        _WSSolicitudDataSet.EstatusAuditaNET = SolicitudSAT.Status.DescargaFallida;
                        ChangeStatusProgress(0, 0, "Error", ex.Message);
                        break;
                    case SolicitudSAT.Status.Extrayendo:
                        _WSSolicitudDataSet.EstatusAuditaNET = SolicitudSAT.Status.ExtraccionFallida;
                        break;
                    case SolicitudSAT.Status.Importando:
                        _WSSolicitudDataSet.EstatusAuditaNET = SolicitudSAT.Status.ImportacionFallida;
                        break;
                    case SolicitudSAT.Status.Recuperando:
                        _WSSolicitudDataSet.EstatusAuditaNET = SolicitudSAT.Status.RecuperacionFallida;
                        break;
                }

                // Only download failures are checked again with the web service. A Vencida result
                // is kept; any other result is forced back to DescargaFallida.
                if (_WSSolicitudDataSet.EstatusAuditaNET == SolicitudSAT.Status.DescargaFallida)
                {
                    CLS_SATWSProcess.VerifyRequestWSSAT(ref _WSSolicitudDataSet);
                    if (_WSSolicitudDataSet.EstatusAuditaNET != SolicitudSAT.Status.Vencida)
                    {
                        _WSSolicitudDataSet.EstatusAuditaNET = SolicitudSAT.Status.DescargaFallida;
                    }

                    // When the error text mentions 72 hours, the verification record's FHA_ALTA
                    // date decides the status. If that date plus 259200 seconds (72 hours) is
                    // still now or later, the request returns to Aceptada. For example, FHA_ALTA
                    // Monday 10:00 stays Aceptada until Thursday 10:00.
                    if (ex.Message.Contains("72hrs."))
                    {
                        // Single quotes in IdSolicitud are doubled to keep the filter literal
                        // intact; a null id becomes an empty string.
                        CLS_BookDataset bk = new CLS_BookDataset("SATWSVerificacion", string.Format("{0}='{1}'", "IdSolicitud", (_WSSolicitudDataSet.IdSolicitud ?? "").Replace("'", "''")));
                        if (bk != null)
                        {
                            if (bk.HeaderTable != null)
                            {
                                if (bk.HeaderTable.Rows.Count > 0)
                                {
                                    // The current time is rebuilt without milliseconds before the
                                    // comparison.
                                    if (Convert.ToDateTime(bk.HeaderTable.Rows[0]["FHA_ALTA"]).AddSeconds(259200) >= new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second))
                                    {
                                        _WSSolicitudDataSet.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                                    }
                                }
                            }
                        }
                    }


                }

                // Saves whatever status the steps above settled on; the bare throw then rethrows
                // the original exception.
                ChangeEstatus(ref _WSSolicitudDataSet, _WSSolicitudDataSet.EstatusAuditaNET);
                Processing = false;
                throw;
            }
        }

        /// <summary>
        /// Does nothing when the id is zero or negative, so SolicitudInfo then keeps its previous
        /// value.
        /// </summary>
        private void LoadData()
        {
            if (NumDoc_Solicitud > 0)
            {
                SolicitudInfo = SATSolicitudBAL.GetEntityObject(NumDoc_Solicitud, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
        }

        private void LoadStepDefault()
        {
            List<StepProcess> StepProgressList = new List<StepProcess>
            {
                new StepProcess { Paso = 1, Descripcion = Step.Descargando, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty }
            };
            this.StepProgressList = StepProgressList;
        }

        /// <summary>
        /// Downloads every package listed in the request's verification record. It throws when the
        /// record is missing or has no packages. When CanExecuteStep refuses the step, it returns
        /// an empty list without downloading anything.
        /// </summary>
        private List<String> Execute_Descarga(ref CLS_SolicitudInfo _SolicitudInfo)
        {

            isRecovering = false;

            List<string> FilePaths = new List<string>();
            string MessageError = string.Empty;

            string folderPath = GeneralInfo.DownloadZipPath;
            // The per-request folder is created here and reported as the final progress message;
            // the package download call receives the base folderPath.
            string folderSolicitud = Path.Combine(folderPath, _SolicitudInfo.IdSolicitud);

            if (!Directory.Exists(folderSolicitud))
            {
                Directory.CreateDirectory(folderSolicitud);
            }

            int progressIndex = 0;
            // Blocks this step only when the request sits in a failed state of a different step.
            if (CanExecuteStep(_SolicitudInfo.EstatusAuditaNET, SolicitudSAT.Status.Descargando))
            {
                ChangeStatusProgress(progressIndex, 0, "En Proceso", "Descargando...");
                ChangeEstatus(ref _SolicitudInfo, SolicitudSAT.Status.Descargando);

                var resultDataSet = new List<CLS_DescargaInfo>();
                CLS_Verificacion_BAL ver = new CLS_Verificacion_BAL();
                CLS_VerificacionInfo verInfo = ver.GetEntityObjectByFilter(string.Format("{0}='{1}'", "IdSolicitud", (_SolicitudInfo.IdSolicitud ?? "").Replace("'", "''")));

                CLS_Descarga_BAL desca = new CLS_Descarga_BAL();

                if (verInfo != null)
                {
                    
                    if (verInfo.Paquetes != null)
                    {
                        if (verInfo.Paquetes.Count > 0)
                        {
                            int ContaPaquetes = 0;
                            foreach (var paq in verInfo.Paquetes)
                            {
                                // The download call reports errors through MessageError; a
                                // non-empty value stops the loop by throwing, and packages already
                                // processed stay saved.
                                var w = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref _SolicitudInfo, folderPath, ref MessageError, paq);
                                if (!String.IsNullOrEmpty(MessageError))
                                {
                                    throw new Exception(MessageError);
                                }
                                else
                                {
                                    resultDataSet.Add(w);
                                    Log("Zip descargado: " + w.RutaZip);
                                    FilePaths.Add(w.RutaZip);

                                    // The local record is saved before the server report.
                                    // SaveDownloadOnServer returns -1 on any failure without
                                    // throwing, and its result is not checked, so server errors
                                    // never stop the loop.
                                    desca.Save(w);
                                    SaveDownloadOnServer(w, _SolicitudInfo);

                                    ContaPaquetes++;

                                    // Integer percentage of packages done; with 3 packages it goes
                                    // 33, 66, 100.
                                    ChangeStatusProgress(progressIndex, (ContaPaquetes * 100) / verInfo.Paquetes.Count, "En Proceso", "Descargando...");
                                }
                            }
                        }
                        else
                        {
                            throw new Exception("No se encontraron los paquetes de la solicitud");
                        }
                    }
                    else
                    {
                        throw new Exception("No se encontraron los paquetes de la solicitud");
                    }
                }
                else
                {
                    throw new Exception("No se encontró la información de la verificación de la solicitud");
                }

                // Reached only after every package downloaded without error.
                ChangeStatusProgress(progressIndex, 100, "Completo", folderSolicitud);
            }
            return FilePaths;
        }

        /// <summary>
        /// A failed state allows only a retry of that same step; any other state allows every step.
        /// For example, Current ExtraccionFallida with Next Descargando returns false.
        /// </summary>
        private bool CanExecuteStep(SolicitudSAT.Status Current, SolicitudSAT.Status Next)
        {
            switch (Current)
            {
                case SolicitudSAT.Status.DescargaFallida:
                    return Next == SolicitudSAT.Status.Descargando;
                case SolicitudSAT.Status.ExtraccionFallida:
                    return Next == SolicitudSAT.Status.Extrayendo;
                case SolicitudSAT.Status.ImportacionFallida:
                    return Next == SolicitudSAT.Status.Importando;
                case SolicitudSAT.Status.RecuperacionFallida:
                    return Next == SolicitudSAT.Status.Recuperando;
                default:
                    return true;
            }
        }

        private void ChangeEstatus(ref CLS_SolicitudInfo _WSSolicitud, SolicitudSAT.Status WsEstatus)
        {
            // Computed before the status is overwritten, since afterwards the waiting state could
            // no longer be seen.
            var EraEspera = _WSSolicitud.EstatusAuditaNET == SolicitudSAT.Status.EsperaDescarga || _WSSolicitud.EstatusAuditaNET == SolicitudSAT.Status.EsperaRecuperacion;
            _WSSolicitud.EstatusAuditaNET = WsEstatus;
            SATSolicitudBAL.Save(_WSSolicitud);

            if (EraEspera)
            {
                // Priority is removed only when the request leaves EsperaDescarga or
                // EsperaRecuperacion.
                SATSolicitudBAL.RemovePriority(_WSSolicitud.Id);
            }

            // Refreshes the SolicitudInfo field from the store; the ref argument itself is not
            // reassigned here.
            LoadData();
        }

        /// <summary>
        /// A negative progress value or a null text leaves that field unchanged. A bad index or an
        /// unset list is caught and written to the console instead of breaking the download.
        /// </summary>
        private void ChangeStatusProgress(int StepIndex, int Progreso, string Estado, string Mensaje)
        {
            try
            {
                if (Progreso >= 0)
                {
                    StepProgressList[StepIndex].Progreso = Progreso;
                }

                if(Estado != null)
                {
                    StepProgressList[StepIndex].Estatus = Estado;
                }

                if(Mensaje != null)
                {
                    StepProgressList[StepIndex].Mensaje = Mensaje;
                }
            }
            catch (Exception ex)
            {
                Console.WriteLine("ChangeStatusProgress: " + ex.Message);
            }
        }

        /// <summary>
        /// Appends one timestamped line per call to a file per request id and day under
        /// AuditaNetTMP. For example, id 15 with no LogIdentifier writes to
        /// LOG_ANDA_15_yyyyMMdd.txt. Any I/O error goes to the console, so logging never interrupts
        /// the process.
        /// </summary>
        private void Log(string msg)
        {
            try
            {
                string tmpFolder = Path.Combine(ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(tmpFolder))
                {
                    Directory.CreateDirectory(tmpFolder);
                }

                string logPath = "";
                if (string.IsNullOrWhiteSpace(LogIdentifier))
                {
                    logPath = Path.Combine(tmpFolder, $"LOG_ANDA_{NumDoc_Solicitud}_{ DateTime.Now.ToString("yyyyMMdd")}.txt");
                }
                else
                {
                    logPath = Path.Combine(tmpFolder, $"LOG_{LogIdentifier}_ANDA_{NumDoc_Solicitud}_{ DateTime.Now.ToString("yyyyMMdd")}.txt");
                }
                string text = $"{DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff")} - {msg}" + Environment.NewLine;
                File.AppendAllText(logPath, text);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        /// <summary>
        /// Only a path with no root is combined with ExecutionPath. For example, "Zips" becomes
        /// ExecutionPath\Zips, while "C:\Zips" is returned unchanged.
        /// </summary>
        private string FixPath(string path)
        {
            if (string.IsNullOrWhiteSpace(Path.GetPathRoot(path)))
            {
                return Path.Combine(ExecutionPath, path);
            }
            return path;
        }

        /// <summary>
        /// Looks up the server-side request id, then sends the package id, zip name and zip path in
        /// a "Descarga" XML call. It returns the response's Value as an int. Any exception,
        /// including a non-empty Comments element, makes it return -1.
        /// </summary>
        private Int32 SaveDownloadOnServer(CLS_DescargaInfo SATWSDescargaInfo, CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                CLS_RequestService CLS_Request = new CLS_RequestService();

                var _QueryParameters = new Dictionary<string, string>();
                int RequestId = CLS_Request.GetRequestIdOnServer(SATWSSolicitudInfo);
                _QueryParameters.Add("RequestId", RequestId.ToString());
                _QueryParameters.Add("IdPackageSAT", SATWSDescargaInfo.IdPaquete);
                _QueryParameters.Add("NameZip", SATWSDescargaInfo.NombreZip);
                _QueryParameters.Add("PathZip", SATWSDescargaInfo.RutaZip);

                var Response = CLS_Request.SaveDownloadSAT(CLS_Request.CreateXML_Call("Descarga", _QueryParameters));
                // Each result is read by walking the element path Response/Answer/Result and then
                // the named child.
                string ResultValue = CLS_Request.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Value" });
                string ResultMessage = CLS_Request.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Message" });
                string ResultComments = CLS_Request.GetValueAttrib(Response, new string[] { "Response", "Answer", "Result", "Comments" });

                if (!String.IsNullOrEmpty(ResultComments))
                {
                    throw new Exception(ResultComments);
                }

                return Convert.ToInt32(ResultValue);

            }
            catch (Exception)
            {
                return -1;
            }
        }
    }
}
