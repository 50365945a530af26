/*
 * Drives the import of SAT download packages for one request, either as one full run or as
 * separate extraction and import calls. StartProcess loads the company, the general settings and
 * the request record, then ImportProcessStart runs backup, extraction and import in that order.
 * Each stage is recorded in the request status and in an in-memory list of step progress whose
 * positions depend on which backup kinds are enabled. ExtractionStartProcess and
 * ImportacionStartProcess take the request and connection details from the caller and report
 * through coded result objects instead of exceptions. Fields such as RLocal, RCentral,
 * GeneralInfo, NumeroPaquetes and ProcesoExtraccion are set by earlier calls and read by later
 * ones, so calls on one instance depend on the order in which they run.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.ComponentModel;
using System.Security.Cryptography.X509Certificates;
using Ionic.Zip;                 // Paquete ZIP

using LORVAVEX.EVRERA.BusinessLayer;

using SATProcessCore.EntityObjects;
using SATProcessCore.DataLayer;
using SATProcessCore.DataLayer.SATProcess;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.Global;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using SATProcessCore.BusinessLayer.Permissions;
using ReaderCFDI.Loader;
using ReaderCFDI.Import;
using ImportCFDI.BusinessLayer;
using SATProcessCore.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using Newtonsoft.Json.Linq;

namespace SATProcessCore.BusinessLayer.Service
{
    public class CLS_ImportacionCFDI_BAL
    {
        public string ConnectionString { get; set; }
        public string LogIdentifier { get; set; }
        
        #region *** PROPIEDADES DE CLASES ***
        /// <summary>
        /// Request records are read, saved and have their priority removed through SATSolicitudBAL;
        /// GenerealBAL is replaced in ExtractionStartProcess.
        /// </summary>
        private CLS_Solicitud_BAL SATSolicitudBAL = new CLS_Solicitud_BAL("");
        private CLS_GeneralConfig_BAL GenerealBAL = new CLS_GeneralConfig_BAL("");
        #endregion

        #region *** ENUMS ***
        /// <summary>
        /// The numeric values match the Paso numbers given in LoadStepDefault, not the positions in
        /// StepProgressList; progress calls use positions, which shift when a backup step is
        /// absent.
        /// </summary>
        public enum Step
        {
            RespaldandoLocal = 1,
            RespaldandoCentral = 2,
            Extrayendo = 3,
            Importando = 4
        }
        #endregion

        #region *** VARIABLES ***
        /// <summary>
        /// Loaded by StartProcess or ExtractionStartProcess; both extraction methods read
        /// DownloadZipPath from it, so it must be loaded before either runs.
        /// </summary>
        private CLS_GeneralConfig_Info GeneralInfo;
        CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Set when ImportProcessStart begins and cleared when it fails or in
        /// ImportProcessCompleted.
        /// </summary>
        private bool Processing = false;
        private int NumeroPaquetes = 0;
        private string MssgImport = string.Empty;
        /// <summary>
        /// Set from TypeBackupZip in StartProcess; together with RCentral it decides which backup
        /// steps exist and therefore every step index computed as 2 or 3 minus the disabled
        /// backups.
        /// </summary>
        private bool RLocal;
        private bool RCentral;
        private bool Respaldar;
        private bool isRecovering = false;
        /// <summary>
        /// Per-step progress, replaced by LoadStepDefault; ChangeStatusProgress indexes it by
        /// position.
        /// </summary>
        private List<StepProcess> StepProgressList;
        /// <summary>
        /// StartProcess replaces this with a 100 ms timer wired to ImportTimer_Tick;
        /// ImportProcessCompleted stops it.
        /// </summary>
        private System.Timers.Timer ImportTimer = new System.Timers.Timer();

        private CLS_SolicitudInfo SolicitudInfo;
        private int NumDoc_Solicitud;
        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;
        private SATProcessCore.DataLayer.Permissions.IPermissions permission;
        /// <summary>
        /// Percentage already credited for fully extracted packages; Zip_ExtractProgress adds the
        /// share of the current package to it.
        /// </summary>
        private int ProcesoExtraccion = 0;
        private CLS_EstatusBAL EstatusBAL = new CLS_EstatusBAL("");
        #endregion

        #region *** CONSTRUCTOR Y DESTRUCTOR ***
        public CLS_ImportacionCFDI_BAL()
        {
            // Project lookups through this object give the connection string used for server
            // status updates and central backups.
            permission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }
        #endregion

        #region *** EVENTOS ***
        /// <summary>
        /// Computes the import step index the same way as ImportProcessCompleted: 3 minus one per
        /// disabled backup kind.
        /// </summary>
        private void ImportTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                var total = 3;
                if(!RLocal)
                {
                    total--;
                }

                if (!RCentral)
                {
                    total--;
                }
            }
            catch
            {
            }
        }
        #endregion

        #region *** FUNCION PUBLICA ***
        /// <summary>
        /// Validates the request id, company, RFC, backup settings and download folder before
        /// anything runs, so each missing piece stops the run with its own message before any
        /// status is changed. The catch logs the message and rethrows, and the finally writes the
        /// closing banner on both paths.
        /// </summary>
        public void StartProcess(int SolicitudId)
        {
            try
            {
                
                NumDoc_Solicitud = SolicitudId;
                Log("===|INICIA IMPORTACIÓN CFDI|============================================================================================");
                if (NumDoc_Solicitud <= 0)
                {
                    throw new Exception("No se recibió el Id de la solicitud.");
                }
                Log("Cargando datos de la empresa...");
                var companyBAL = new CLS_CompaniaBAL();
                
                CompanyInfo = companyBAL.GetCompaniaInfo();
                if(CompanyInfo == null)
                {
                    throw new Exception("Debe configurar los datos de la empresa.");
                }
                
                if (string.IsNullOrEmpty(CompanyInfo.Rfc))
                    throw new Exception("Debe configurar el RFC de la empresa.");
                Log("Cargando configuración general...");
                GeneralInfo = GenerealBAL.GetGeneralConfigInfo();
                Log("Verificando si es necesario hacer respaldos...");
                // TipoRespaldo Ambas enables both kinds; for example Local gives RLocal true and
                // RCentral false, so the step list gets no central backup step.
                RLocal = GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Local || GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas;
                RCentral = GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Centralizada || GeneralInfo.TypeBackupZip == CLS_GeneralConfig_Info.TipoRespaldo.Ambas;
                Respaldar = RLocal || RCentral;

                // Central backup also needs the server's permission for this RFC; without it the
                // run stops before the request is loaded.
                if (RCentral)
                    if (!CLS_RequestService.CanBackupOnServer(CompanyInfo.Rfc, LogIdentifier))
                        throw new Exception("No puede usar el tipo de respaldo Centralizada o Ambas.\nContacte soporte técnico.");

                Log($"Respaldar localmente: {(RLocal ? "Si" : "No")}, Respaldar centralizadamente: {(RCentral ? "Si" : "No")}");
                if (string.IsNullOrWhiteSpace(GeneralInfo.DownloadZipPath))
                    throw new Exception("Falta configurar la ruta de descargas .zip");

                Log("Cargando solicitud...");
                // LoadData needs NumDoc_Solicitud set above, and LoadStepDefault needs RLocal and
                // RCentral already computed.
                LoadData();
                LoadStepDefault();
                ImportTimer = new System.Timers.Timer() { Interval = 100 };
                ImportTimer.Elapsed += ImportTimer_Tick;
                ImportProcessStart();

                Log("Proceso finalizado correctamente.");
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
        /// Runs backup, extraction and import on the loaded request. WSSolicitud starts as the
        /// loaded SolicitudInfo and the same variable is passed by ref to each stage in turn.
        /// </summary>
        private void ImportProcessStart()
        {
            Processing = true;
            
            if (SolicitudInfo == null || SolicitudInfo.Id <= 0)
                throw new Exception("No se ha cargado la solicitud.");

            CLS_SolicitudInfo WSSolicitud = SolicitudInfo;
            try
            {
                // Rebuilt here so each run starts with every step at zero and En espera.
                LoadStepDefault();
                List<string> FileNameZip = new List<string>();
                CLS_Descarga_BAL DescargaBAL = new CLS_Descarga_BAL("");
                List<CLS_DescargaInfo> Descargas = new List<CLS_DescargaInfo>();

                // Single quotes in the request id are doubled so the value stays inside the quoted
                // filter literal.
                var filter = $"{CLS_DescargaInfo.FieldNames.IdSolicitud}='{WSSolicitud.IdSolicitud?.Replace("'", "''")}'";
                Descargas = DescargaBAL.GetEntityObjectByFilter(filter);
                if (Descargas != null && Descargas.Count > 0)
                {
                    foreach (var Descarga in Descargas)
                    {
                        // Relative zip paths are resolved against ExecutionPath before backup and
                        // extraction read them.
                        Descarga.RutaZip = FixPath(Descarga.RutaZip);
                    }
                }
                FileNameZip = Execute_Respaldo(ref WSSolicitud, Descargas);
                string FinalPathZip = Execute_Extraccion(ref WSSolicitud, FileNameZip);
                Execute_Importacion(ref WSSolicitud, FinalPathZip);  //Importa el xml a las tablas de la aplicación                

            }
            catch (Exception Ex)
            {
                // Only the status of the stage that was running is turned into its failed
                // counterpart; any other status is saved unchanged. Only a failure while
                // Descargando also marks step 0 as Error.
                switch (WSSolicitud.EstatusAuditaNET)
                {
                    case SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Descargando:
                        WSSolicitud.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.DescargaFallida;
                        ChangeStatusProgress(0, 0, "Error", Ex.Message);
                        break;
                    case SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Extrayendo:
                        WSSolicitud.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.ExtraccionFallida;
                        break;
                    case SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Importando:
                        WSSolicitud.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.ImportacionFallida;
                        break;
                    case SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Recuperando:
                        WSSolicitud.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.RecuperacionFallida;
                        break;
                }
                // The exception is rethrown, so StartProcess logs the failure and its caller sees it.
                ChangeEstatus(ref WSSolicitud, WSSolicitud.EstatusAuditaNET);
                Processing = false;
                throw;
            }
        }

        /// <summary>
        /// Takes the result in the form a BackgroundWorker completion would give it. Cancellation
        /// and errors only log and clear Processing; otherwise an empty result string means
        /// success.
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
                // Index of the import step: 3 with both backups, 2 with one, 1 with none.
                var total = 3;
                if (!RLocal)
                {
                    total--;
                }

                if (!RCentral)
                {
                    total--;
                }
                // Success sets progress 100 and OK; a message leaves progress as it was, since -1
                // is ignored, and shows the message with Error.
                ChangeStatusProgress(total, string.IsNullOrWhiteSpace(MssgImport) ? 100 : -1, string.IsNullOrWhiteSpace(MssgImport) ? "Completo" : "Error", string.IsNullOrWhiteSpace(MssgImport) ? "OK" : MssgImport);
                ImportTimer.Stop();
                
                CLS_SolicitudInfo Solicitud = SolicitudInfo;
                var projectInfo = permission.GetProjectById(Solicitud.ProjectId, "");

                var RequestService = new CLS_RequestService(projectInfo.EstuderConnectionString);
                // The server copy of the request is marked Importada before the local status is
                // saved.
                RequestService.UpdateStatusRequestOnServer(Solicitud, "Importada");
                // The local status becomes Recuperando when isRecovering is set, otherwise
                // Importando.
                ChangeEstatus(ref Solicitud, isRecovering ? SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Recuperando : SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Importando);

                LoadData();
                Processing = false;
            }
        }
        #endregion

        /// <summary>
        /// Extracts the request's packages using the caller's connection string and reports through
        /// result codes: 1009 for a missing company or RFC, 1010 for a missing download folder,
        /// 1004 for no download list or no zips, 5000 on success, and 999 for any exception,
        /// including the one thrown for a null request or an Id of zero or less.
        /// </summary>
        public SATProcessCore.EntityObjects.SATWSProcess.IResult ExtractionStartProcess(CLS_SolicitudInfo solicitudInfoSAT, string ConnectionString)
        {
            try
            {
                Funciones.Log("ExtractionStartProcess ", "Solicitud_" + solicitudInfoSAT?.IdSolicitudUsuario);
                if (solicitudInfoSAT == null || solicitudInfoSAT.Id <= 0)
                    throw new Exception();
                var companyBAL = new CLS_CompaniaBAL() { ConnectionString = ConnectionString};
                // Retries every 5 seconds while reading the company throws. If the read returns
                // null without throwing, the loop ends and the missing company is rejected below.
                // It never ends if reading the company keeps throwing.
                while(true)
                {
                    try
                    {
                        CompanyInfo = companyBAL.GetCompaniaInfo();
                        break;
                    }
                    catch
                    {
                        System.Threading.Thread.Sleep(5000);
                    }
                }
                
                if (CompanyInfo == null || string.IsNullOrEmpty(CompanyInfo.Rfc))
                    return new ResulExtraction("1009", eTypeResult.Failed);
                // Overwrites the shared GeneralInfo, which ExecuteExtraccionAutomatica reads for
                // DownloadZipPath.
                GenerealBAL = new CLS_GeneralConfig_BAL("");
                GeneralInfo = GenerealBAL.GetGeneralConfigInfo(ConnectionString);
                if (string.IsNullOrWhiteSpace(GeneralInfo.DownloadZipPath))
                    return new ResulExtraction("1010", eTypeResult.Failed);

                List<string> FileNameZip = new List<string>();
                SATProcessCore.BusinessLayer.SATWSProcess.CLS_Descarga_BAL DescargaBAL = new BusinessLayer.SATWSProcess.CLS_Descarga_BAL(ConnectionString);
                List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_DescargaInfo> Descargas = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_DescargaInfo>();

                var filter = $"{LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_DescargaInfo.FieldNames.IdSolicitud}='{solicitudInfoSAT.IdSolicitud?.Replace("'", "''")}'";
                Descargas = DescargaBAL.GetEntityObjectByFilter(filter);
                if(Descargas == null)
                {
                    return new ResulExtraction("1004", eTypeResult.Failed);
                }
                // Each fixed path is stored back on the download record and collected; an empty
                // list reaches ExecuteExtraccionAutomatica, which returns 1004.
                if (Descargas != null && Descargas.Count > 0)
                {
                    foreach (var Descarga in Descargas)
                    {
                        var ruta = FixPath(Descarga.RutaZip);
                        FileNameZip.Add(Descarga.RutaZip = ruta);
                    }
                }
                
                return ExecuteExtraccionAutomatica(ref solicitudInfoSAT, FileNameZip);
            }
            catch (Exception EX)
            {
                Funciones.Log("ExtractionStartProcess Extraccion fallida", "Solicitud_" + solicitudInfoSAT?.IdSolicitudUsuario);
                return new ResulExtraction("999", eTypeResult.Failed, EX.Message);
                
            }
        }

        /// <summary>
        /// Extracts every listed zip into DownloadZipPath\IdSolicitud, overwriting existing files.
        /// Failures set Mensaje on the request and return 999 instead of throwing.
        /// </summary>
        private IResult ExecuteExtraccionAutomatica(ref CLS_SolicitudInfo WSSolicitud, List<string> FilesNameZip)
        {
            try
            {

                if (FilesNameZip.Count <= 0)
                    return new ResulExtraction("1004", eTypeResult.Failed);
                //Preparación de carpeta de extracción
                var rutaSolicitud = GeneralInfo.DownloadZipPath;
                // For example DownloadZipPath Descargas and IdSolicitud ABC give Descargas\ABC,
                // which FixPath then roots under ExecutionPath.
                var especificSolicitudRequest = Path.Combine(rutaSolicitud, WSSolicitud.IdSolicitud);
                especificSolicitudRequest = FixPath(especificSolicitudRequest);


                NumeroPaquetes = FilesNameZip.Count;
                ProcesoExtraccion = 0;
                var cont = 0;
                foreach (var item in FilesNameZip)
                {
                    if (!Directory.Exists(especificSolicitudRequest))
                    {
                        Directory.CreateDirectory(especificSolicitudRequest);
                    }
                    DirectoryInfo dir = new DirectoryInfo(especificSolicitudRequest);
                    if (dir != null)
                    {
                        // Because cont is not reset between packages, the check can only fail on
                        // the first package: if the target folder holds no .zip file then, 1004 is
                        // returned before anything is extracted. The zips being extracted are read
                        // from their own paths.
                        foreach (FileInfo fi in dir.GetFiles("*.zip"))
                        {
                            cont++;
                        }
                        if (cont == 0)
                        {
                            return new ResulExtraction("1004", eTypeResult.Failed);
                        }
                        using (ZipFile zip = ZipFile.Read(item))
                        {
                            zip.ExtractAll(especificSolicitudRequest, ExtractExistingFileAction.OverwriteSilently);
                            zip.Dispose();
                        }
                    }
                }
                
                return new ResulExtraction("5000", eTypeResult.Successful);
            }
            catch (Exception ex)
            {
                WSSolicitud.Mensaje = ex.Message;
                return new ResulExtraction("999", eTypeResult.Failed, ex.Message);
            }
        }
        /// <summary>
        /// Imports the extracted CFDI files from FinalPathZip through CLS_ImportCFDI, with options
        /// built from the request and from configuration read with the ConnectionString property.
        /// An empty message from the importer means success (5000); any other message gives 1017
        /// with that text, and an exception gives 999 without one.
        /// </summary>
        public IResult ImportacionStartProcess(CLS_SolicitudInfo solicitudInfoSAT, string FinalPathZip, int projectId)
        {

            
            try
            {
                
                Funciones.Log("ImportacionStartProcess ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                string msImportacion = string.Empty;
                LoaderSettingsDto options = new LoaderSettingsDto();
                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL() { ConnectionString = this.ConnectionString };

                // These locals hide the fields of the same names, so this method leaves the shared
                // CompanyInfo and GeneralInfo untouched; a null company ends in the outer catch
                // when Rfc is read.
                CLS_CompaniaInfo CompanyInfo = CompaniaBAL.GetCompaniaInfo();
                CLS_GeneralConfig_BAL GenerealBAL = new CLS_GeneralConfig_BAL(this.ConnectionString);
                CLS_GeneralConfig_Info GeneralInfo = new CLS_GeneralConfig_Info();
                GeneralInfo = GenerealBAL.GetGeneralConfigInfo();

                
                options.ImportType = ReaderCFDI.Import.TypesEnums.TypeImport.Massive;
                options.Overwrite = solicitudInfoSAT.Overwrite;
                options.IdSolicitud = solicitudInfoSAT.IdSolicitud;
                options.Clients = solicitudInfoSAT.ImportClients;
                options.Suppliers = solicitudInfoSAT.ImportSuppliers;
                options.Employees = solicitudInfoSAT.ImportEmployes;
                options.Products = solicitudInfoSAT.ImportProducts;
                options.ProductSuppliers = solicitudInfoSAT.ImportSuplierProduct;
                options.ProductEmployees = solicitudInfoSAT.ImportEmployesProduct;
                options.SolicitudId = solicitudInfoSAT.Id;
                options.KeepFiles = solicitudInfoSAT.KeepFiles;
                options.TipoFecha = GeneralInfo.TipoFecha;
                // Files that fail to import are sent to an ERRORES_IMPORTAR subfolder of the
                // issued-invoices folder.
                options.FolderErrorsDefault = $"{GeneralInfo.FolderFacturasEmitidas}\\ERRORES_IMPORTAR\\";
                options.RFCCompany = CompanyInfo.Rfc;
                options.User = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales;
                options.FechaInicial = solicitudInfoSAT.FechaInicial;
                options.FechaFinal = solicitudInfoSAT.FechaFinal;
                // Emitidos is true only for requests of issued invoices.
                options.Emitidos = solicitudInfoSAT.InvoiceType == EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited;
                msImportacion = new CLS_ImportCFDI(this.ConnectionString, "Auditanet", projectId).ImportCFDI(FinalPathZip, options);

                // Updating cancelled documents from metadata runs after the import, and its
                // failure is only logged, so it never changes the returned result.
                try
                {
                    var obj = new CLS_VerificarCancelados_BAL(this.ConnectionString);
                    obj.ActualizarCanceladosByMetadatos(solicitudInfoSAT);
                }
                catch (Exception ex)
                {
                    Funciones.Log("CanceladosMetadatos: " + ex.Message, "VerifiacionCanceladosMetadata");
                }
                
                if (string.IsNullOrWhiteSpace(msImportacion))
                    return new ResulImportation("5000", eTypeResult.Successful);
                else
                    return new ResulImportation("1017", eTypeResult.Failed, msImportacion);
            }
            catch (Exception ex)
            {
                Funciones.Log("ImportacionStartProcess fallo=Importacion fallida ex=" + ex.Message + " ", "Solicitud_" + solicitudInfoSAT.IdSolicitudUsuario);
                return new ResulImportation("999", eTypeResult.Failed);
            }

            
        }

        #region *** FUNCIONES PRIVADAS ***
        /// <summary>
        /// Does nothing until a request id greater than zero is set; reads with the global book
        /// connection string, not the ConnectionString property.
        /// </summary>
        private void LoadData()
        {
            if (NumDoc_Solicitud > 0)
            {
                SolicitudInfo = SATSolicitudBAL.GetEntityObject(NumDoc_Solicitud, LORVAVEX.EVRERA.GLOBAL.CONFIG.CONN_STRING_BOOK);
            }
        }

        /// <summary>
        /// Builds the step list in fixed order (local backup, central backup, extraction, import),
        /// leaving out disabled backups. With only central backup the positions are 0 central, 1
        /// extraction, 2 import, while Paso stays 2, 3 and 4.
        /// </summary>
        private void LoadStepDefault()
        {
            var list = new List<StepProcess>();
            if (RLocal)
                list.Add(new StepProcess() { Paso = 1, Descripcion = Step.RespaldandoLocal, Progreso = 0, Estatus = "En espera", Mensaje = String.Empty });
            if (RCentral)
                list.Add(new StepProcess() { Paso = 2, Descripcion = Step.RespaldandoCentral, Progreso = 0, Estatus = "En espera", Mensaje = String.Empty });
            list.Add(new StepProcess() { Paso = 3, Descripcion = Step.Extrayendo, Progreso = 0, Estatus = "En espera", Mensaje = String.Empty });
            list.Add(new StepProcess() { Paso = 4, Descripcion = Step.Importando, Progreso = 0, Estatus = "En espera", Mensaje = String.Empty });
            StepProgressList = list;
        }
        /// <summary>
        /// Progress record for one step; Progreso is a percentage, and Estatus and Mensaje are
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
        /// Backs up each package locally, centrally or both as configured, marks the request
        /// Descargada on the server and returns the zip paths in download order. Descargas must not
        /// be null, since the final loop always walks it.
        /// </summary>
        private List<string> Execute_Respaldo(ref CLS_SolicitudInfo _SolicitudInfo, List<CLS_DescargaInfo> Descargas)
        {
            List<string> FileZipNames = new List<string>();
            int index = 0;
            if (RLocal)
            {
                Log("Respaldando localmente...");
                double reparto = 0;
                foreach (var Descarga in Descargas)
                {
                    index = 0;
                    ChangeStatusProgress(index, (int)reparto, "En Proceso", string.Format("Subiendo localmente paquete [{0}]... ", Descarga.IdPaquete));
                    UploadZip(Descarga.RutaZip, Descarga.IdPaquete, _SolicitudInfo.Id, _SolicitudInfo.IdSolicitud);
                    // Progress is shown before each upload, so with 4 packages the step reads 0,
                    // 25, 50 and 75, then 100 after the loop.
                    reparto += 100d / Descargas.Count;
                }
                ChangeStatusProgress(index, 100, "Completo", "Correcto!");
            }
            if (RCentral)
            {
                Log("Respaldando centralizadamente...");

                double reparto = 0;
                foreach (var Descarga in Descargas)
                {
                    index = 1;
                    // Central backup sits at position 1, or at 0 when there is no local step.
                    if (!RLocal) index--;
                    ChangeStatusProgress(index, (int)reparto, "En Proceso", string.Format("Subiendo centralizadamente paquete [{0}]... ", Descarga.IdPaquete));
                    int resendCount = 0;
                    bool isCorrectlyAssigned = false;
                    // Up to three attempts per package; UploadWSZip returns an empty string on
                    // success. When all three return a message, the loop moves on to the next
                    // package without raising an error.
                    while (resendCount < 3 && !isCorrectlyAssigned)
                    {
                        isCorrectlyAssigned = string.IsNullOrEmpty(UploadWSZip(Descarga, _SolicitudInfo.ProjectId));
                        resendCount++;                        
                    }
                    reparto += 100d / Descargas.Count;
                }
                ChangeStatusProgress(index, 100, "Completo", "Correcto!");
            }

            

            // The server status update runs whether or not any backup was enabled.
            var projectInfo = permission.GetProjectById(_SolicitudInfo.ProjectId, "");

            var RequestService = new CLS_RequestService(projectInfo.EstuderConnectionString);
            RequestService.UpdateStatusRequestOnServer(_SolicitudInfo, "Descargada");

            foreach (var Descarga in Descargas)
            {
                FileZipNames.Add(Descarga.RutaZip);
            }

            return FileZipNames;
        }

        /// <summary>
        /// Extracts every zip into DownloadZipPath\IdSolicitud, rooted by FixPath, and returns that
        /// folder for the import stage. When CanExecuteStep refuses the current status, extraction
        /// is skipped and the step is shown as complete.
        /// </summary>
        private string Execute_Extraccion(ref CLS_SolicitudInfo _WSSolicitud, List<string> FileNameZip)
        {
            //Preparación de carpeta de extracción
            var rutaSolicitud = GeneralInfo.DownloadZipPath;
            var especificSolicitudRequest = Path.Combine(rutaSolicitud, _WSSolicitud.IdSolicitud);
            especificSolicitudRequest = FixPath(especificSolicitudRequest);


            // Index of the extraction step: 2 minus one per disabled backup, for example 0 when no
            // backup is configured.
            var total = 2;
            if (!RLocal)
            {
                total--;
            }
            if (!RCentral)
            {
                total--;
            }


            // Zip_ExtractProgress divides by NumeroPaquetes; the loop below runs only when it is
            // at least 1.
            NumeroPaquetes = FileNameZip.Count;
            Log("Extrayendo archivo .zip...");
            
            if(CanExecuteStep(_WSSolicitud.EstatusAuditaNET, EntityObjects.Enums.SolicitudSAT.Status.Extrayendo))
            {
                // Saving Extrayendo here lets the catch in ImportProcessStart turn a failure into
                // ExtraccionFallida.
                ChangeEstatus(ref _WSSolicitud, EntityObjects.Enums.SolicitudSAT.Status.Extrayendo);
                ProcesoExtraccion = 0;
                foreach (var item in FileNameZip)
                {
                    Log("Archivo: " + item);
                    // Passing -1 keeps the current progress while the status text changes.
                    ChangeStatusProgress(total, -1, "Procesando...", null);
                    if (!Directory.Exists(especificSolicitudRequest))
                    {
                        Directory.CreateDirectory(especificSolicitudRequest);
                    }

                    Log("Ruta de extracción: " + especificSolicitudRequest);
                    using (ZipFile zip = ZipFile.Read(item))
                    {
                        // The handler reports per-entry progress within this package, offset by
                        // ProcesoExtraccion.
                        zip.ExtractProgress += Zip_ExtractProgress;
                        zip.ExtractAll(especificSolicitudRequest, ExtractExistingFileAction.OverwriteSilently);
                        zip.Dispose();
                    }
                    // Integer division: with 3 packages each adds 33, reaching 99; the final call
                    // below sets 100.
                    ProcesoExtraccion += 100 / NumeroPaquetes;

                }
            }
            else
            {
                ChangeStatusProgress(total, 100, null, null);
            }
            // The message shows the combined path before FixPath, while the return value is the
            // rooted folder.
            ChangeStatusProgress(total, 100, "Completo", Path.Combine(rutaSolicitud, _WSSolicitud.IdSolicitud));
            return especificSolicitudRequest;
        }
        /// <summary>
        /// Marks the request Importando and the import step as in process, then passes an empty
        /// result with no error and no cancellation to ImportProcessCompleted, which therefore
        /// takes its success branch.
        /// </summary>
        private void Execute_Importacion(ref CLS_SolicitudInfo _WSSolicitud, string FinalPathZip)
        {
            Log("Importando...");
            ChangeEstatus(ref _WSSolicitud, EntityObjects.Enums.SolicitudSAT.Status.Importando);
            var total = 3;
            if (!RLocal)
            {
                total--;
            }

            if (!RCentral)
            {
                total--;
            }
            ChangeStatusProgress(total, 0, "En Proceso", "Importando...");
            String mssgImp = "";

            ImportProcessCompleted(new RunWorkerCompletedEventArgs(mssgImp, null, false));
        }
        /// <summary>
        /// A failed status allows only a retry of its own stage; any other status allows any next
        /// stage. For example, ExtraccionFallida with Extrayendo gives true, while
        /// ImportacionFallida with Extrayendo gives false.
        /// </summary>
        private bool CanExecuteStep(EntityObjects.Enums.SolicitudSAT.Status Current, EntityObjects.Enums.SolicitudSAT.Status Next)
        {
            switch (Current)
            {
                case EntityObjects.Enums.SolicitudSAT.Status.DescargaFallida:
                    return Next == EntityObjects.Enums.SolicitudSAT.Status.Descargando;
                case EntityObjects.Enums.SolicitudSAT.Status.ExtraccionFallida:
                    return Next == EntityObjects.Enums.SolicitudSAT.Status.Extrayendo;
                case EntityObjects.Enums.SolicitudSAT.Status.ImportacionFallida:
                    return Next == EntityObjects.Enums.SolicitudSAT.Status.Importando;
                case EntityObjects.Enums.SolicitudSAT.Status.RecuperacionFallida:
                    return Next == EntityObjects.Enums.SolicitudSAT.Status.Recuperando;
            }

            return true;
        }
        /// <summary>
        /// Saves the new status and removes the request's priority when it leaves a waiting status.
        /// The waiting check must read the old status before it is overwritten. LoadData then
        /// reloads SolicitudInfo from the database, not the passed variable.
        /// </summary>
        private void ChangeEstatus(ref CLS_SolicitudInfo _WSSolicitud, EntityObjects.Enums.SolicitudSAT.Status WsEstatus)
        {
            bool isESW = _WSSolicitud.EstatusAuditaNET == EntityObjects.Enums.SolicitudSAT.Status.EsperaDescarga || _WSSolicitud.EstatusAuditaNET == EntityObjects.Enums.SolicitudSAT.Status.EsperaRecuperacion;
            _WSSolicitud.EstatusAuditaNET = WsEstatus;
            SATSolicitudBAL.Save(_WSSolicitud);
            if ((isESW))
            {
                SATSolicitudBAL.RemovePriority(_WSSolicitud.Id);
            }
            LoadData();
        }
        /// <summary>
        /// Negative progress and a null status or message leave those fields unchanged. An index
        /// outside the list, or a list not yet built, is caught and written to the console, so
        /// progress updates never stop the caller.
        /// </summary>
        private void ChangeStatusProgress(int StepIndex, int Progreso, string Estado, string Mensaje)
        {
            try
            {
                if (Progreso >= 0) StepProgressList[StepIndex].Progreso = Progreso;

                if (Estado != null) StepProgressList[StepIndex].Estatus = Estado;

                if (Mensaje != null) StepProgressList[StepIndex].Mensaje = Mensaje;
            }
            catch(Exception ex)
            {
                Console.WriteLine("ChangeStatusProgress: " + ex.Message);
            }
        }
        /// <summary>
        /// Appends a timestamped line to a daily file under ExecutionPath\SATProcessTMP named by
        /// request id, with LogIdentifier added when set; for example identifier X and request 12
        /// give LOG_X_ANDB_12_ plus the date. Write errors go to the console and never reach the
        /// caller.
        /// </summary>
        private void Log(string msg)
        {
            try
            {
                var path = Path.Combine(ExecutionPath, "SATProcessTMP") ;

                if (!Directory.Exists(path)) Directory.CreateDirectory(path);
                var fileLog = string.Empty;
                if(string.IsNullOrWhiteSpace(LogIdentifier))
                    fileLog = Path.Combine(path, $"LOG_ANDB_{NumDoc_Solicitud}_{DateTime.Now:yyyyMMdd}.txt");
                else
                    fileLog = Path.Combine(path, $"LOG_{LogIdentifier}_ANDB_{NumDoc_Solicitud}_{DateTime.Now.ToString("yyyyMMdd")}.txt");

                var log = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(fileLog, log);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }
        /// <summary>
        /// Paths with no root are taken as relative to ExecutionPath, so Descargas\a.zip becomes
        /// ExecutionPath\Descargas\a.zip; rooted paths such as C:\x.zip are returned as given.
        /// </summary>
        public string FixPath(string path)
        {
            if (string.IsNullOrWhiteSpace(Path.GetPathRoot(path)))
                return Path.Combine(ExecutionPath, path);

            return path;
        }
        #endregion

        /// <summary>
        /// After each entry it computes this package's integer percentage, divides it by the
        /// package count and adds the share of the packages already done. With 2 packages and half
        /// of the second extracted, 50 / 2 = 25 plus 50 gives 75. Errors, such as a zero entry
        /// total, are written to the console.
        /// </summary>
        private void Zip_ExtractProgress(object sender, ExtractProgressEventArgs e)
        {
            try
            {
                if (e.EventType == ZipProgressEventType.Extracting_AfterExtractEntry)
                {
                    double reparto = e.EntriesExtracted * 100 / e.EntriesTotal;
                    var total = 2;
                    if (!RLocal)
                    {
                        total--;
                    }
                    if (!RCentral)
                    {
                        total--;
                    }
                    ChangeStatusProgress(total, (int)Math.Round(reparto / NumeroPaquetes) + ProcesoExtraccion, null, null);
                }
            }
            catch(Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }
        /// <summary>
        /// Stores the zip as a file attachment named after the package id plus the file's extension
        /// and tied to the request by IdSolicitud and Id. A path with no file is skipped without
        /// error; any failure is rethrown as a new exception that keeps only the message, prefixed
        /// with UploadZip.
        /// </summary>
        private void UploadZip(string FileZipURL, string NombrePaquete, int Id, string IdSolicitud)
        {
            try
            {
                if (File.Exists(FileZipURL))
                {
                    FileInfo Info = new FileInfo(FileZipURL);
                    LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo FileAttachI = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo();
                    FileAttachI.FileName = NombrePaquete + Info.Extension;
                    FileAttachI.FileSize = (Int32)Info.Length;
                    FileAttachI.FileData = File.ReadAllBytes(FileZipURL);
                    FileAttachI.ContentType = Info.Extension;
                    FileAttachI.ProgramSec = IdSolicitud;
                    FileAttachI.IdSec = Id;
                    new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach().Save(FileAttachI);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("UploadZip: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Sends the package bytes to the server in a RespaldoPaquete envelope and returns an empty
        /// string on success or the failure message, which Execute_Respaldo uses to decide on a
        /// retry. Non-empty Comments fail first; otherwise a Value that converts to zero or less
        /// fails with Message, and a non-numeric Value fails with the conversion error.
        /// </summary>
        private string UploadWSZip(CLS_DescargaInfo DescargaInfo, int Proyectid)
        {
            try
            {
                var ProyectInfo = permission.GetProjectById(Proyectid, "");
                CLS_RequestService RequestService = new CLS_RequestService(ProyectInfo.EstuderConnectionString);
                Dictionary<string, string> ValuesXML = new Dictionary<string, string>();
                ValuesXML.Add("IdPackageSAT", DescargaInfo.IdPaquete);
                Byte[] arrBytes = CLS_FileAccess.GetFileAsByteArray(DescargaInfo.RutaZip);
                System.Xml.Linq.XDocument XmlEnvelope = RequestService.CreateXML_Call("RespaldoPaquete", ValuesXML, Proyectid);
                System.Xml.Linq.XDocument XmlEnvelopeResponse = RequestService.SavePackageBackSAT(XmlEnvelope, arrBytes);
                var ValorResponse = RequestService.GetValueAttrib(XmlEnvelopeResponse, "Response", "Answer", "Result", "Value");
                var MensajeResponse = RequestService.GetValueAttrib(XmlEnvelopeResponse, "Response", "Answer", "Result", "Message");
                var ComentariosResponse = RequestService.GetValueAttrib(XmlEnvelopeResponse, "Response", "Answer", "Result", "Comments");
                if (!string.IsNullOrEmpty(ComentariosResponse))
                {
                    throw new Exception(ComentariosResponse);
                }
                if (Convert.ToInt32(ValorResponse) <= 0)
                {
                    throw new Exception(MensajeResponse);
                }
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }
     }
}
