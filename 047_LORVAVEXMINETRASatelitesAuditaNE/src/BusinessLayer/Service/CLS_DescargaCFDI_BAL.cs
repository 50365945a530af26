/*
 * Downloads the SAT packages of one CFDI request, records each download locally and on a server,
 * and keeps the request's status and progress list up to date. StartProcess loads the company, the
 * general configuration and the request into fields, builds the one-step progress list and calls
 * DownloadProcess. DownloadProcess runs Execute_Descarga and, on failure, turns the current status
 * into its matching failed status. StartProcessDowloadAutomatic takes a connection string, runs
 * Execute_DescargaAutomatica without progress or logging, and returns a status value instead of
 * throwing. Either entry point must fill GeneralInfo first, because the download path is read from
 * it.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Linq;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.HelpersBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using CFDLib;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Per-run state (request id, loaded request, configuration, progress list) lives in instance
    /// fields that every method reads and writes, so an instance handles one run at a time.
    /// </summary>
    public class CLS_DescargaCFDI_BAL
    {
        /// <summary>
        /// Base folder for resolving a relative download path in FixPath and for the AuditaNetTMP
        /// log folder in Log.
        /// </summary>
        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        private CLS_Solicitud_BAL SATSolicitudBAL = new CLS_Solicitud_BAL();
        private CLS_GeneralConfig_BAL GeneralConfigBAL = new CLS_GeneralConfig_BAL();
        /// <summary>
        /// Filled by either Start method. Execute_Descarga and Execute_DescargaAutomatica read
        /// DownloadZipPath from it, so they must not run before it is loaded.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralInfo;
        private CLS_CompaniaInfo CompanyInfo;
        private bool Processing;
        private bool isRecovering;
        private CLS_SolicitudInfo SolicitudInfo;
        List<StepProcess> StepProgressList;
        /// <summary>
        /// Request id used by LoadData to reload the request and by Log to name the log file. It is
        /// set at the start of each entry point.
        /// </summary>
        int NumDoc_Solicitud;

        public string LogIdentifier { get; set; }

        /// <summary>
        /// Every failure, whether a bare exception from a check below or an error from a called
        /// method, ends in the catch and is returned as DescargaFallida. The method never throws.
        /// </summary>
        public CLS_EstatusInfo.valEstatus StartProcessDowloadAutomatic(CLS_SolicitudInfo solicitudInfoSAT, string ConnectionString)
        {
            try
            {
                // The id must be positive; zero or negative is rejected before any database
                // access.
                NumDoc_Solicitud = solicitudInfoSAT.Id;
                if (NumDoc_Solicitud <= 0)
                    throw new Exception();

                // Unlike StartProcess, every business object here gets the caller's connection
                // string explicitly.
                var companiaBAL = new CLS_CompaniaBAL { ConnectionString = ConnectionString };
                CompanyInfo = companiaBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception();

                if (string.IsNullOrEmpty(CompanyInfo.Rfc))
                    throw new Exception();

                //Configuración general.
                GeneralConfigBAL = new CLS_GeneralConfig_BAL { ConnectionString = ConnectionString };
                GeneralInfo = GeneralConfigBAL.GetGeneralConfigInfo();
                if (string.IsNullOrEmpty(GeneralInfo.DownloadZipPath))
                    throw new Exception();

                // A relative path such as "Zips" becomes ExecutionPath\Zips; a rooted path is kept
                // as it is.
                GeneralInfo.DownloadZipPath = FixPath(GeneralInfo.DownloadZipPath);

                //Se carga solicitud.

                CLS_SolicitudInfo solicitud = new CLS_SolicitudInfo();
                if (NumDoc_Solicitud > 0)
                    solicitud = SATSolicitudBAL.GetEntityObject(NumDoc_Solicitud, ConnectionString);
                if (solicitud == null || solicitud.Id <= 0)
                    throw new Exception();

                List<string> zipsDownloaded = new List<string>();
                // Execute_DescargaAutomatica returns null instead of throwing when any package
                // fails.
                zipsDownloaded = Execute_DescargaAutomatica(ref solicitud, ConnectionString);

                Processing = false;
                if (zipsDownloaded != null || zipsDownloaded.Count > 0)
                    return CLS_EstatusInfo.valEstatus.Descargada;
                else
                    throw new Exception();
            }
            catch (Exception exception)
            {
                return CLS_EstatusInfo.valEstatus.DescargaFallida;
            }
        }

        /// <summary>
        /// The order matters: company and configuration checks come first, then LoadData fills
        /// SolicitudInfo, then LoadStepDefault creates the progress entry that DownloadProcess
        /// updates. Errors are logged and rethrown to the caller.
        /// </summary>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                //Identificado de la solicitud de la empresa.

                NumDoc_Solicitud = SolicitudId;
                Log("===|INICIA DESCARGA CFDI|=============================================================================================");
                if (NumDoc_Solicitud <= 0)
                    throw new Exception("No se recibió el Id de la solicitud.");
                //Obtiene información de la empresa.

                Log("Cargando datos de la empresa...");
                // No connection string is set here, nor on GeneralConfigBAL, which was created
                // when the field was initialized.
                var companiaBAL = new CLS_CompaniaBAL();
                CompanyInfo = companiaBAL.GetCompaniaInfo();
                if (CompanyInfo == null)
                    throw new Exception("Debe configurar los datos de la empresa.");
                if (string.IsNullOrEmpty(CompanyInfo.Rfc))
                    throw new Exception("Debe configurar el RFC de la empresa.");

                //Configuración general.
                Log("Cargando configuración general...");
                GeneralInfo = GeneralConfigBAL.GetGeneralConfigInfo();
                Log("Verificando ruta de descarga...");
                if (string.IsNullOrEmpty(GeneralInfo.DownloadZipPath))
                    throw new Exception("Falta configurar la ruta de descargas .zip");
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
                throw ex;
            }
            finally
            {
                // Runs on success and on failure, so each run's log entries are closed by this
                // banner.
                Log("===|FINALIZA DESCARGA CFDI|===========================================================================================");
            }
        }

        /// <summary>
        /// Runs the download and leaves the request in a waiting status on success. On failure it
        /// maps the current status to its matching failed status, saves it and rethrows.
        /// </summary>
        void DownloadProcess()
        {
            // SolicitudInfo must already be loaded (by StartProcess through LoadData); otherwise
            // nothing is attempted.
            Processing = true;
            if (SolicitudInfo == null || SolicitudInfo.Id <= 0)
                throw new Exception("No se ha cargado la solicitud.");
            // The local variable is passed by ref through Execute_Descarga to ChangeEstatus. It
            // keeps the status set during the run even after LoadData replaces the SolicitudInfo
            // field.
            CLS_SolicitudInfo wsSolicitud = SolicitudInfo;
            try
            {
                Log("Descargando...");
                // Resets the progress entry to 0% "En espera" before each attempt.
                LoadStepDefault();
                List<string> ZipDownloaded = new List<string>();
                Execute_Descarga(ref wsSolicitud);
                // Execute_Descarga sets isRecovering to false at its start, so this branch ends in
                // EsperaVerificacion here.
                ChangeEstatus(ref wsSolicitud, isRecovering ? CLS_SolicitudInfo.Estatus.EsperaRecuperacion : CLS_SolicitudInfo.Estatus.EsperaVerificacion);
                LoadData();
                Processing = false;
            }
            catch (Exception ex)
            {
                Log("Ocurrió el siguiente conflicto al intentar la descarga: " + ex.Message);
                // The status reached before the exception shows which stage failed. A status that
                // is not listed is saved unchanged, for example when the failure happens before
                // Descargando is set.
                switch (wsSolicitud.EstatusAuditaNET)
                {
                    case CLS_SolicitudInfo.Estatus.Descargando:
                        wsSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.DescargaFallida;
                        // Index 0 is the only progress entry LoadStepDefault creates, since
                        // Step.Descargando is 1.
                        ChangeStatusProgress((int)Step.Descargando - 1, 0, "Error", ex.Message);
                        break;
                    case CLS_SolicitudInfo.Estatus.Extrayendo:
                        wsSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ExtraccionFallida;
                        break;
                    case CLS_SolicitudInfo.Estatus.Importando:
                        wsSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.ImportacionFallida;
                        break;
                    case CLS_SolicitudInfo.Estatus.Recuperando:
                        wsSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.RecuperacionFallida;
                        break;
                }
                if (wsSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.DescargaFallida)
                {
                    // The SAT check may change the status. Only Vencida is kept; any other result
                    // is set back to DescargaFallida.
                    CLS_SATWSProcess.VerifyRequestWSSAT(ref wsSolicitud);

                    if (wsSolicitud.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Vencida)
                        wsSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.DescargaFallida;

                    // When the error mentions the 72-hour limit, the verification record's
                    // creation time decides whether the request can be retried.
                    if (ex.Message.Contains("72hrs."))
                    {
                        // Single quotes in the request id are doubled so the value stays inside
                        // the quoted filter literal.
                        CLS_BookDataset dataset = new CLS_BookDataset("SATWSVerificacion", $"IdSolicitud='{wsSolicitud.IdSolicitud?.Replace("'", "''")}'");
                        if (dataset != null)
                            if (dataset.HeaderTable != null)
                                if (dataset.HeaderTable.Rows.Count > 0)
                                {
                                    // 259200 seconds is 72 × 3600, so date is the end of the
                                    // 72-hour window after FHA_ALTA.
                                    DateTime date = Convert.ToDateTime(dataset.HeaderTable.Rows[0]["FHA_ALTA"]).AddSeconds(259200);
                                    // Current time without its milliseconds.
                                    DateTime today = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second);
                                    // While the window is still open the request goes back to
                                    // Aceptada. For example, a record created 70 hours ago has 2
                                    // hours left.
                                    if (date >= today)
                                        wsSolicitud.EstatusAuditaNET = CLS_SolicitudInfo.Estatus.Aceptada;
                                }
                    }
                }
                // The final status is saved before the rethrow, so the caller sees the exception
                // while the stored request already shows the failure.
                ChangeEstatus(ref wsSolicitud, wsSolicitud.EstatusAuditaNET);
                Processing = false;
                throw;
            }
        }

        void LoadData()
        {
            if (NumDoc_Solicitud > 0)
            {
                // Always uses CONFIG.CONN_STRING_BOOK, whatever connection string a caller used
                // elsewhere.
                SolicitudInfo = SATSolicitudBAL.GetEntityObject(NumDoc_Solicitud, CONFIG.CONN_STRING_BOOK);
            }
        }

        void LoadStepDefault()
        {
            List<StepProcess> steps = new List<StepProcess>();
            // A single step. Paso is 1-based, and its list index is (int)Step.Descargando - 1.
            steps.Add(new StepProcess { Paso = 1, Descripcion = Step.Descargando, Progreso = 0, Estatus = "En espera", Mensaje = string.Empty });
            StepProgressList = steps;
        }

        List<string> Execute_Descarga(ref CLS_SolicitudInfo _SolicitudInfo)
        {
            isRecovering = false;
            List<string> Zips = new List<string>();
            string msg = string.Empty;
            string DownloadZipPath = GeneralInfo.DownloadZipPath;
            // Each request gets its own folder, named by its IdSolicitud, under the zip path.
            string DownloadPath = Path.Combine(DownloadZipPath, _SolicitudInfo.IdSolicitud);
            if (!Directory.Exists(DownloadPath))
                Directory.CreateDirectory(DownloadPath);
            int stepIndex = (int)Step.Descargando - 1;
            // When the request is in a failed state for another stage, the download is skipped and
            // an empty list is returned without an error.
            if (CanExecuteStep(_SolicitudInfo.EstatusAuditaNET, CLS_SolicitudInfo.Estatus.Descargando))
            {
                ChangeStatusProgress(stepIndex, 0, "En Proceso", "Descargando...");
                ChangeEstatus(ref _SolicitudInfo, CLS_SolicitudInfo.Estatus.Descargando);
                List<CLS_DescargaInfo> Descargas = new List<CLS_DescargaInfo>();
                CLS_Verificacion_BAL laVerificacionBAL = new CLS_Verificacion_BAL();
                // The verification record lists the packages to fetch. A missing record, a null
                // list or an empty list each stop the step with an exception.
                CLS_VerificacionInfo laVerificacion = laVerificacionBAL.GetEntityObjectByFilter($"IdSolicitud='{_SolicitudInfo.IdSolicitud?.Replace("'", "''")}'");
                if (laVerificacion == null)
                    throw new Exception("No se encontró la información de la verificación de la solicitud");
                if (laVerificacion.Paquetes == null)
                    throw new Exception("No se encontraron los paquetes de la solicitud");
                if (laVerificacion.Paquetes.Count == 0)
                    throw new Exception("No se encontraron los paquetes de la solicitud");
                CLS_Descarga_BAL laDescargaBAL = new CLS_Descarga_BAL();
                int cont = 0;
                foreach (CLS_PaqueteInfo elPaquete in laVerificacion.Paquetes)
                {
                    // msg is passed by ref and not cleared between packages. Any non-empty value
                    // stops the loop and becomes the exception message.
                    CLS_DescargaInfo laDescarga = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref _SolicitudInfo, DownloadZipPath, ref msg, elPaquete);
                    if (!string.IsNullOrEmpty(msg))
                        throw new Exception(msg);
                    Descargas.Add(laDescarga);
                    Log("Zip descargado: " + laDescarga.RutaZip);
                    Zips.Add(laDescarga.RutaZip);
                    // Each package is saved locally and then posted to the server before the next
                    // one. Packages already handled stay recorded if a later one fails.
                    laDescargaBAL.Save(laDescarga);
                    SaveDownloadOnServer(laDescarga, _SolicitudInfo);
                    cont++;
                    // Integer percentage: with 3 packages, progress goes 33, 66, 100.
                    ChangeStatusProgress(stepIndex, cont * 100 / laVerificacion.Paquetes.Count, "En Proceso", "Descargando...");
                }
                ChangeStatusProgress(stepIndex, 100, "Completo", DownloadPath);
            }
            return Zips;
        }

        /// <summary>
        /// A failed status allows only a retry of its own stage. For example, ExtraccionFallida
        /// with Next Descargando returns false. Any other current status allows any step.
        /// </summary>
        bool CanExecuteStep(CLS_SolicitudInfo.Estatus Current, CLS_SolicitudInfo.Estatus Next)
        {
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
            }
            return true;
        }

        void ChangeEstatus(ref CLS_SolicitudInfo _WSSolicitud, CLS_SolicitudInfo.Estatus WsEstatus)
        {
            // Read before the status is overwritten. Requests leaving EsperaDescarga or
            // EsperaRecuperacion lose their priority after the save.
            bool isPriority = _WSSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaDescarga || _WSSolicitud.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.EsperaRecuperacion;
            _WSSolicitud.EstatusAuditaNET = WsEstatus;
            SATSolicitudBAL.Save(_WSSolicitud);

            if (isPriority)
                SATSolicitudBAL.RemovePriority(_WSSolicitud.Id);
            // Reloads SolicitudInfo so the field matches what was just saved.
            LoadData();
        }

        /// <summary>
        /// A negative Progreso or a null text leaves that field unchanged. An index outside the
        /// list is caught and only written to the console.
        /// </summary>
        void ChangeStatusProgress(int StepIndex, int Progreso, string Estado, string Mensaje)
        {
            try
            {
                if (Progreso >= 0)
                    StepProgressList[StepIndex].Progreso = Progreso;
                if (Estado != null)
                    StepProgressList[StepIndex].Estatus = Estado;
                if (Mensaje != null)
                    StepProgressList[StepIndex].Mensaje = Mensaje;
            }
            catch (Exception ex)
            {
                Console.WriteLine("ChangeStatusProgress: " + ex.Message);
            }
        }

        void Log(string msg)
        {
            try
            {
                string path = Path.Combine(ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(path))
                    Directory.CreateDirectory(path);

                string filename;
                // One file per request and day: LOG_ANDA_{id}_{yyyyMMdd}.txt, or
                // LOG_{LogIdentifier}_ANDA_{id}_{yyyyMMdd}.txt when an identifier is set.
                if (string.IsNullOrWhiteSpace(LogIdentifier))
                    filename = Path.Combine(path, $"LOG_ANDA_{NumDoc_Solicitud}_{DateTime.Now.ToString("yyyyMMdd")}.txt");
                else
                    filename = Path.Combine(path, $"LOG_{LogIdentifier}_ANDA_{NumDoc_Solicitud}_{DateTime.Now.ToString("yyyyMMdd")}.txt");

                string text = $"{DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff")} - {msg}{Environment.NewLine}";

                File.AppendAllText(filename, text);
            }
            catch (Exception ex)
            {
                // Logging failures are written to the console and never interrupt the download.
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        string FixPath(string path)
        {
            // GetPathRoot returns an empty string for a relative path, which triggers the join
            // with ExecutionPath.
            if (string.IsNullOrWhiteSpace(Path.GetPathRoot(path)))
                return Path.Combine(ExecutionPath, path);
            return path;
        }

        /// <summary>
        /// Same package loop as Execute_Descarga, but with no status checks, status changes,
        /// progress or log entries. Any exception turns the whole result into null, even after some
        /// packages were saved.
        /// </summary>
        List<string> Execute_DescargaAutomatica(ref CLS_SolicitudInfo solicitudInfoSAT, string ConnectionString)
        {
            List<string> Zips = new List<string>();
            try
            {
                isRecovering = false;
                string msg = string.Empty;
                string DownloadZipPath = GeneralInfo.DownloadZipPath;
                string DownloadPath = Path.Combine(DownloadZipPath, solicitudInfoSAT.IdSolicitud);
                if (!Directory.Exists(DownloadPath))
                    Directory.CreateDirectory(DownloadPath);

                List<CLS_DescargaInfo> Descargas = new List<CLS_DescargaInfo>();
                CLS_Verificacion_BAL laVerificacionBAL = new CLS_Verificacion_BAL() { ConnectionString = ConnectionString };
                CLS_VerificacionInfo laVerificacion = laVerificacionBAL.GetEntityObjectByFilter($"IdSolicitud='{solicitudInfoSAT.IdSolicitud?.Replace("'", "''")}'");
                if (laVerificacion == null)
                    throw new Exception("No se encontró la información de la verificación de la solicitud");
                if (laVerificacion.Paquetes == null)
                    throw new Exception("No se encontraron los paquetes de la solicitud");
                if (laVerificacion.Paquetes.Count == 0)
                    throw new Exception("No se encontraron los paquetes de la solicitud");
                CLS_Descarga_BAL laDescargaBAL = new CLS_Descarga_BAL() { ConnectionString = ConnectionString };
                int cont = 0;

                foreach (CLS_PaqueteInfo elPaquete in laVerificacion.Paquetes)
                {
                    CLS_DescargaInfo laDescarga = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref solicitudInfoSAT, DownloadZipPath, ref msg, elPaquete);
                    if (!string.IsNullOrEmpty(msg))
                        throw new Exception();
                    Descargas.Add(laDescarga);
                    Zips.Add(laDescarga.RutaZip);
                    laDescargaBAL.Save(laDescarga);
                    SaveDownloadOnServer(laDescarga, solicitudInfoSAT);
                    cont++;
                }
                return Zips;
            }
            catch (Exception exception)
            {
                Zips = null;
                return Zips;
            }
        }

        /// <summary>
        /// Returns the id from the server's Value field, or -1 when any step fails or the server
        /// returns Comments.
        /// </summary>
        int SaveDownloadOnServer(CLS_DescargaInfo SATWSDescargaInfo, CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            int IdSolicitud;
            try
            {
                CLS_RequestService ObjectRequestService = new CLS_RequestService();

                Dictionary<string, string> Params = new Dictionary<string, string>();
                // The server-side request id is looked up first and sent as RequestId. IdSolicitud
                // is then overwritten by the reply's Value.
                Params.Add("RequestId", (IdSolicitud = ObjectRequestService.GetRequestIdOnServer(SATWSSolicitudInfo)).ToString());//id solicitud, se obtiene
                Params.Add("IdPackageSAT", SATWSDescargaInfo.IdPaquete);
                Params.Add("NameZip", SATWSDescargaInfo.NombreZip);
                Params.Add("PathZip", SATWSDescargaInfo.RutaZip);
                
                XDocument XmlCallDownload = ObjectRequestService.CreateXML_Call("Descarga", Params);
                XDocument ResponseDownload = ObjectRequestService.SaveDownloadSAT(XmlCallDownload);

                // Value, Message and Comments are read from the Response/Answer/Result path of the
                // reply.
                string Value = ObjectRequestService.GetValueAttrib(ResponseDownload, new string[] { "Response", "Answer", "Result", "Value" });
                string Message = ObjectRequestService.GetValueAttrib(ResponseDownload, new string[] { "Response", "Answer", "Result", "Message" });
                string Comments = ObjectRequestService.GetValueAttrib(ResponseDownload, new string[] { "Response", "Answer", "Result", "Comments" });

                // A non-empty Comments field is the error signal; it becomes an exception and the
                // method returns -1.
                if(!string.IsNullOrEmpty(Comments))
                    throw new Exception(Comments);

                // A non-numeric Value throws and also ends in -1.
                IdSolicitud = Convert.ToInt32(Value);
            }
            catch (Exception ex1)
            {
                IdSolicitud = -1;
            }

            return IdSolicitud;
        }

        /// <summary>
        /// Progress entry for one step. Progreso is a 0–100 percentage, and Estatus and Mensaje are
        /// display texts.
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
        /// Step values start at 1, and each step's progress list index is its value minus one.
        /// </summary>
        public enum Step
        {
            Descargando = 1
        }
    }
}
