/*
 * Runs a metadata request to the bulk download service for the company's RFC over a date range: it
 * sends the request, polls verification until it is finished or rejected, downloads the first
 * package, renames the zip and loads its .txt files into TablaTemporal. StartProcess() builds its
 * own request, uses the static CLS_SATWSProcess calls with ref parameters, logs each stage and
 * saves one count per day. StartProcess with a connector request goes through the PeticionesSAT
 * instance, rebuilding it from a freshly obtained PFX before each verification attempt and before
 * the download, and only fills the table. Certificado and PeticionesSAT are first set in the
 * constructor, TablaTemporal collects rows across files, and MessageToServerZero holds the last
 * status line reported to server zero. ExecutionPath, InitialDate, FinalDate and Tipo must be set
 * before StartProcess, and Log also depends on ExecutionPath.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using AuditaNET;
using Ionic.Zip;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;
using SATConectorBL = ConnectorSATCore.BusinessLayer;
using SATConectorEO = ConnectorSATCore.EntityObjects.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Holds the FIEL certificate, the service client and the search settings for one analysis,
    /// plus the table that receives the parsed metadata rows.
    /// </summary>
    public class CLS_AnalisisMetadatos
    {
        /// <summary>Implementación del cliente 0</summary>
        private CLS_ServerZeroClient SZCliente;
        /// <summary>
        /// Written by Log whenever IsRetro is true, and returned as the Description of replies to
        /// request type 0, so server zero sees the latest status line.
        /// </summary>
        private string MessageToServerZero;
        /// <summary>Cliente de peticiones al servicio de descarga masiva</summary>
        private SATConectorBL.CLS_SATWS_Peticiones PeticionesSAT;
        /// <summary>Certificado PFX con el que se firman las peticiones</summary>
        private SATConectorBL.Certificado Certificado;
        /// <summary>Ruta base del ejecutable</summary>
        public string ExecutionPath { get; set; }
        /// <summary>Fecha inicial de la búsqueda</summary>
        public DateTime InitialDate { get; set; }
        /// <summary>Fecha final de la búsqueda</summary>
        public DateTime FinalDate { get; set; }
        /// <summary>
        /// Decides whether the company RFC goes in the emitter or the receiver field of the
        /// request, the E or R suffix of the renamed zip, and which filter SaveAnalysis uses. Any
        /// value other than Emitidos leaves both request RFC fields empty and gives the R suffix.
        /// </summary>
        public CLS_SatCfdiDiarioInfo.Tipo Tipo { get; set; }
        /// <summary>
        /// Passed to CLS_FIEL_BAL to read the FIEL files each time the PFX is obtained.
        /// </summary>
        private string ConnectionString { get; set; }
        /// <summary>
        /// Passed to SaveToDisk, so the PFX written to disk is tied to this project.
        /// </summary>
        private string IdProyecto { get; set; }

        /// <summary>
        /// Columns are added lazily by FileToTable. Rows are removed only by SaveAnalysis, so on
        /// the connector path they keep adding up across downloads.
        /// </summary>
        public DataTable TablaTemporal = new DataTable();
        /// <summary>
        /// Every request gets a reply carrying its Id. Only request type 0 is marked OK with the
        /// current status text, and any other type gets the Response as constructed. Errors are
        /// logged with IsRetro false, so they never replace the status text.
        /// </summary>
        private void SZCliente_OnResquest(CLS_ServerZeroClient sender, CLS_ServerZeroClient.Request e)
        {
            try
            {
                CLS_ServerZeroClient.Response lResponse = new CLS_ServerZeroClient.Response(e.Id);
                if (e.ResquestType == 0)
                {
                    lResponse.OK = true;
                    lResponse.Description = MessageToServerZero;
                }
                sender.SendResponse(lResponse);
            }
            catch (Exception ex)
            {
                Log(string.Format("SZCliente_OnResquest: {0}", ex.Message), false);
            }
        }

        /// <summary>Constructor</summary>
        /// <param name="ConnectionString">Cadena de conexión a SQL Server de la que se obtienen los archivos de la FIEL</param>
        /// <param name="IdProject">Identificador de proyecto, dado que el PFX generado está ligado a un proyecto del contador.</param>
        public CLS_AnalisisMetadatos(string ConnectionString = "", string IdProject = "")
        {
            // An empty or whitespace argument falls back to the global configuration. The same
            // rule applies to the project code below.
            if (!string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = ConnectionString;
            else
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;

            if (!string.IsNullOrWhiteSpace(IdProject))
                this.IdProyecto = IdProject;
            else
                this.IdProyecto = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode;

            // The PFX is obtained at construction, so missing or invalid FIEL data makes the
            // constructor throw before any request is sent.
            Certificado = GetOrCreatePFX();
            PeticionesSAT = new SATConectorBL.CLS_SATWS_Peticiones(Certificado.FullNamePFX, Certificado.PasswordPfx, "");
        }

        /// <summary>Obtiene el PFX de la FIEL, lo guarda en disco y devuelve su ruta y contraseña</summary>
        private SATConectorBL.Certificado GetOrCreatePFX()
        {
            try
            {
                // Reads the PFX from the FIEL data reached through ConnectionString and writes it
                // to disk under IdProyecto. It returns the file path and password that the service
                // client needs.
                CLS_FIEL_BAL lFielBAL = new CLS_FIEL_BAL(ConnectionString);
                EntityObjects.CLS_FIEL_Info.PFX lPfx = lFielBAL.GetPfx();
                if (lPfx == null)
                    throw new Exception("No fue posible generar el PFX. Favor de revisar sus archivos de fiel, y que la contraseña sea correcta.");

                lPfx.SaveToDisk(IdProyecto);
                return new SATConectorBL.Certificado()
                {
                    FullNamePFX = lPfx.PfxFilePath,
                    PasswordPfx = lPfx.Password
                };
            }
            catch (Exception ex)
            {
                // Any failure, including the null-PFX case, is rethrown as a new exception that
                // keeps only the message, prefixed with the method name.
                throw new Exception(string.Format("GetOrCreatePFX: {0}", ex.Message));
            }
        }

        /// <summary>Permite realizarla conexión con el servidor 0 para notificaciones de estatus</summary>
        public void ServerZeroConnect(string Id)
        {
            try
            {
                // A blank Id falls back to a fixed identifier. Monitorable is false.
                CLS_ServerZeroClient.Client_Info lInfo = new CLS_ServerZeroClient.Client_Info()
                {
                    Name = "Aálisis de metadatos",
                    Description = "Proceso para descargar metadatos de facturas.",
                    Module = "AuditaNet",
                    Id = string.IsNullOrWhiteSpace(Id) ? "b9f2ea22-3cac-44ec-915d-421b6c28981c" : Id,
                    Monitorable = false,
                };
                SZCliente = new CLS_ServerZeroClient(lInfo);
                // The handler is attached before Connect, so requests that arrive once connected
                // are already answered. Host and port come from the application settings.
                SZCliente.OnResquest += SZCliente_OnResquest;
                SZCliente.Connect(Properties.Settings.Default.ServerZeroHostName, Properties.Settings.Default.ServerZeroPort, 1000);
            }
            catch (Exception ex)
            {
                // A connection failure is only logged, so the analysis can still run without
                // server zero.
                Log(string.Format("ServerZeroConnect: {0}", ex.Message), false);
            }
        }

        /// <summary>Permite desconectarse del servidor 0</summary>
        public void ServerZeroDisconnect()
        {
            try
            {
                // Does nothing when ServerZeroConnect never created a client. Any error from
                // Disconnect is swallowed.
                if (SZCliente != null)
                {
                    SZCliente.Disconnect();
                }
            }
            catch { }
        }

        /// <summary>
        /// Main path. It checks the company data, builds the request, sends it, waits for
        /// verification and downloads, with every stage logged to the daily log file.
        /// </summary>
        public void StartProcess()
        {
            try
            {
                // The banner is logged with IsRetro false, so it is written to the file but not
                // reported as the status.
                Log("===|INICIA ANÁLISIS DE METADATOS|===========================================================================================================", false);

                Log("Cargando datos de la empresa...");
                CLS_CompaniaBAL lComBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo lComInfo = lComBAL.GetCompaniaInfo();
                // A missing company record, an Id of zero or less, or a blank RFC stops the run
                // before anything is sent.
                if (lComInfo == null || lComInfo.Id <= 0 || string.IsNullOrWhiteSpace(lComInfo.Rfc))
                    throw new Exception("No se cargó correctamente los datos de la empresa.");

                //Cargar la solicitud
                #region Solicitud
                CLS_SolicitudInfo lSolicitudInfo = new CLS_SolicitudInfo()
                {
                    FechaSolicitud = DateTime.Now,
                    FechaInicial = InitialDate,
                    FechaFinal = FinalDate.AddDays(1).AddSeconds(-1),
                    RFCSolicitante = lComInfo.Rfc,
                    RFCEmisor = (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? lComInfo.Rfc : ""),
                    RFCReceptor = (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos ? lComInfo.Rfc : "")
                };
                // FechaFinal was moved to the last second of FinalDate: a FinalDate at midnight
                // becomes 23:59:59 of that same day, so the whole final day is requested. Emitidos
                // puts the company RFC as emitter and Recibidos as receiver, and the other field
                // stays empty.
                Log(String.Format("Solicitud: {{FechaInicial: {0}, FechaFinal: {1}, RFCSolicitante: {2}, TipoComprobante: {3}}}"
                    , lSolicitudInfo.FechaInicial.ToString("yyyy-MM-dd HH:mm:ss")
                    , lSolicitudInfo.FechaFinal.ToString("yyyy-MM-dd HH:mm:ss")
                    , lSolicitudInfo.RFCSolicitante, Tipo.ToString())
                );
                #endregion
                //Enviar la solicitud
                ExecEnviarSolicitud(ref lSolicitudInfo);
                // The send must leave the status code "5000" on the request, compared as a string.
                // Any other code, including an empty one, stops the run.
                if (lSolicitudInfo.CodEstatus != "5000")
                    throw new Exception("Solicitud no aceptada.");

                //Verificar la solicitud enviada
                CLS_VerificacionInfo lVerificacion = ExecVerificarSolicitud(ref lSolicitudInfo);
                // Only Terminada leads to the download. A rejected request, or one still pending
                // after the retries run out, throws here.
                if (lSolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Terminada)
                    ExecDescargarSolicitud(ref lSolicitudInfo, lVerificacion);
                else
                    throw new Exception("Se terminó el proceso de validación sin un estatus válido para la descarga o fue rechazada.");

                Log("Proceso finalizado correctamente");
            }
            catch (Exception ex)
            {
                Log(String.Format("Ocurrió el siguiente conflicto: {0}", ex.Message));
                // The error is logged as the status and then rethrown with only its message. The
                // finally block writes the closing banner whether the run succeeds or fails.
                throw new Exception(ex.Message);
            }
            finally
            {
                Log(String.Format("{0}{1}", "===|FINALIZA ANÁLISIS DE METADATOS|=========================================================================================================", Environment.NewLine), false);
            }
        }
        /// <summary>
        /// Connector path. The caller builds the request, so no date adjustment, RFC filling or
        /// stage logging is done here. The company data is still checked.
        /// </summary>
        public void StartProcess(SATConectorEO.CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                CLS_CompaniaBAL lComBAL = new CLS_CompaniaBAL();
                CLS_CompaniaInfo lComInfo = lComBAL.GetCompaniaInfo();
                if (lComInfo == null || lComInfo.Id <= 0 || string.IsNullOrWhiteSpace(lComInfo.Rfc))
                    throw new Exception("No se cargó correctamente los datos de la empresa.");

                // The argument type selects the connector overloads. They work on the
                // PeticionesSAT instance, not on the static process calls.
                ExecEnviarSolicitud(SATWSSolicitudInfo);
                if (SATWSSolicitudInfo.CodEstatus != "5000")
                    throw new Exception("Solicitud no aceptada.");

                //Verificar la solicitud enviada
                SATConectorEO.CLS_VerificacionInfo lVerificacion = ExecVerificarSolicitud(SATWSSolicitudInfo);
                if (SATWSSolicitudInfo.EstatusAuditaNET == SATConectorEO.CLS_SolicitudInfo.Estatus.Terminada)
                    ExecDescargarSolicitud(SATWSSolicitudInfo, lVerificacion);
                else
                    throw new Exception("Se terminó el proceso de validación sin un estatus válido para la descarga o fue rechazada.");
            }
            catch (Exception ex)
            {
                // Only the message of the inner failure is kept.
                throw new Exception(ex.Message);
            }
        }
        #region Metodos ConnectorSAT
        private void ExecEnviarSolicitud(SATConectorEO.CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                // Requests the metadata download type. A non-empty returned message is treated as
                // an error.
                string lMessage = PeticionesSAT.SendRequestWSSAT(SATWSSolicitudInfo, ConnectorSATCore.Requester.TipoDescargaMasivaTerceros.Metadata);
                if (!String.IsNullOrEmpty(lMessage))
                {
                    throw new Exception(lMessage);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Polls verification for up to 13 attempts. It stops early once the request is Terminada
        /// with a non-null result, or at once without waiting when it is Rejected. The status is
        /// read from the request object, which the verify call updates, and the last result is
        /// returned even if it is null or not finished.
        /// </summary>
        private SATConectorEO.CLS_VerificacionInfo ExecVerificarSolicitud(SATConectorEO.CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                SATConectorEO.CLS_VerificacionInfo lVerificacionInfo = null;
                int lCont = 0;
                do
                {
                    //Se regenera el certificado en cada intento
                    Certificado = GetOrCreatePFX();
                    // The new client replaces the instance field, so the download step and later
                    // calls also use the regenerated certificate.
                    PeticionesSAT = new SATConectorBL.CLS_SATWS_Peticiones(Certificado.FullNamePFX, Certificado.PasswordPfx, "");
                    lVerificacionInfo = PeticionesSAT.VerifyRequestWSSAT(SATWSSolicitudInfo);
                    lCont++;
                    if (lVerificacionInfo == null || SATWSSolicitudInfo.EstatusAuditaNET != SATConectorEO.CLS_SolicitudInfo.Estatus.Terminada)
                    {
                        if (SATWSSolicitudInfo.EstatusAuditaNET == SATConectorEO.CLS_SolicitudInfo.Estatus.Rechazada)
                            break;
                        // The wait after attempt 1 is 10 s, after attempt 2 it is 20 s, after
                        // attempt 3 it is 30 s, and after every later attempt it is 60 s. Because
                        // the wait also runs after attempt 13, a request that never finishes waits
                        // 10+20+30+10×60 = 660 s in all.
                        int lepsSecond = lCont == 1 ? 10 : lCont == 2 ? 20 : lCont == 3 ? 30 : 60;
                        System.Threading.Thread.Sleep(lepsSecond * 1000);
                    }
                }
                while (lCont < 13 && (lVerificacionInfo == null || SATWSSolicitudInfo.EstatusAuditaNET != SATConectorEO.CLS_SolicitudInfo.Estatus.Terminada));
                return lVerificacionInfo;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecVerificarSolicitud: {0}", ex.Message));
            }
        }
        private void ExecDescargarSolicitud(SATConectorEO.CLS_SolicitudInfo SATWSSolicitudInfo, SATConectorEO.CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                // A null verification or an empty package list ends in the exception below. A null
                // Paquetes list throws from Count, and that is wrapped the same way.
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    // Only the first package is downloaded, even when the verification lists more.
                    string lIdPaquete = iVerificacion.Paquetes[0].IdPaquete;
                    if (!String.IsNullOrWhiteSpace(lIdPaquete))
                        Console.WriteLine(string.Format("Ruta de descarga: {0}", Path.Combine(ExecutionPath, lIdPaquete.ToLower().Substring(0, Math.Min(36, lIdPaquete.Length)))));

                    string lCodMessage = string.Empty;
                    Certificado = GetOrCreatePFX();
                    PeticionesSAT = new SATConectorBL.CLS_SATWS_Peticiones(Certificado.FullNamePFX, Certificado.PasswordPfx, "");
                    SATConectorEO.CLS_DescargaInfo lDescargaInfo = PeticionesSAT.DownloadFromSWSATOneByOne(SATWSSolicitudInfo, ExecutionPath, ref lCodMessage, iVerificacion.Paquetes[0]);

                    // A message from the download counts as a failure even if a result was also
                    // returned.
                    if (!string.IsNullOrEmpty(lCodMessage))
                        throw new Exception(lCodMessage);

                    if (lDescargaInfo != null)
                    {
                        RenameZip(lDescargaInfo, SATWSSolicitudInfo);
                        // The zip is renamed first, so Analysis works on the new path and name.
                        Analysis(lDescargaInfo.RutaZip, lDescargaInfo.NombreZip);
                    }
                    else
                    {
                        // A null result is only reported on the console and does not raise an
                        // error.
                        Console.WriteLine("La descarga no devolvió ningún valor.");
                    }
                }
                else
                {
                    throw new Exception("Se esperaba la información de los paquetes a descargar");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecDescargarSolicitud: {0}", ex.Message));
            }
        }
        private void RenameZip(SATConectorEO.CLS_DescargaInfo DescargaInfo, SATConectorEO.CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                // The rename runs only when both the path and the name are present, and otherwise
                // the zip keeps its downloaded name.
                if (DescargaInfo != null && !String.IsNullOrEmpty(DescargaInfo.RutaZip) && !String.IsNullOrEmpty(DescargaInfo.NombreZip))
                {
                    //Prefijo_ddMMyyy_Tipo.zip
                    string lNameZip = String.Format("{0}_{1}_{2}.zip"
                        , SolicitudInfo.RFCSolicitante
                        , SolicitudInfo.FechaInicial.ToString("ddMMyy")
                        , (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? "E" : "R"));

                    string lOriginalPath = DescargaInfo.RutaZip;

                    // String.Replace changes every occurrence of the old name inside the full
                    // path, not only the final file name part.
                    DescargaInfo.RutaZip = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, lNameZip);
                    DescargaInfo.NombreZip = lNameZip;
                    // File.Move throws when a file with the new name already exists, for example
                    // from an earlier run with the same RFC, start date and type. The error is
                    // rethrown with the method prefix.
                    File.Move(lOriginalPath, DescargaInfo.RutaZip);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RenameZip: {0}", ex.Message));
            }
        }
        #endregion
        #region Metodos Auditanet(SAT)
        private void ExecEnviarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Log("Enviando solicitud...");
                // The request is passed by ref, so the status code and status that StartProcess
                // checks afterwards are read from the object the call updates.
                string lMessage = CLS_SATWSProcess.SendRequestWSSAT(ref SATWSSolicitudInfo, Requester.TipoDescargaMasivaTerceros.Metadata);
                if (!String.IsNullOrEmpty(lMessage))
                {
                    throw new Exception(lMessage);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecEnviarSolicitud: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Uses the same retry schedule and 13-attempt limit as the connector version, but the
        /// certificate is not regenerated. Each wait is logged as the status, so server zero can
        /// show the retry number.
        /// </summary>
        private CLS_VerificacionInfo ExecVerificarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Log("Verificando solicitud...");
                CLS_VerificacionInfo lVerificacionInfo = null;
                int lCont = 0;
                do
                {
                    lVerificacionInfo = CLS_SATWSProcess.VerifyRequestWSSAT(ref SATWSSolicitudInfo);
                    lCont++;
                    if (lVerificacionInfo == null || SATWSSolicitudInfo.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Terminada)
                    {
                        if (SATWSSolicitudInfo.EstatusAuditaNET == CLS_SolicitudInfo.Estatus.Rechazada)
                            break;
                        int lepsSecond;
                        switch (lCont)
                        {
                            case 1:
                                lepsSecond = 10;
                                break;
                            case 2:
                                lepsSecond = 20;
                                break;
                            case 3:
                                lepsSecond = 30;
                                break;
                            default:
                                lepsSecond = 60;
                                break;
                        }

                        Log(String.Format("Reintento [{0}] en {1} segundos...", lCont, lepsSecond));
                        System.Threading.Thread.Sleep(lepsSecond * 1000);
                    }
                }
                while (lCont < 13 && (lVerificacionInfo == null || (lVerificacionInfo != null && SATWSSolicitudInfo.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Terminada)));
                return lVerificacionInfo;
            }
            catch (Exception ex)
            {

                throw new Exception(string.Format("ExecVerificarSolicitud: {0}", ex.Message));
            }
        }
        private void ExecDescargarSolicitud(ref CLS_SolicitudInfo SATWSSolicitudInfo, CLS_VerificacionInfo iVerificacion)
        {
            try
            {
                if (iVerificacion != null && iVerificacion.Paquetes.Count > 0)
                {
                    // Packages are saved under ExecutionPath in a fixed Importacion
                    // xml\DescargasZip\Metadatos subfolder, joined with backslashes, so
                    // ExecutionPath must not end with a separator of its own.
                    string lpathFilePackage = ExecutionPath + "\\Importacion xml\\DescargasZip\\Metadatos\\";
                    Log("Descargando metadatos...");
                    if (!String.IsNullOrWhiteSpace(iVerificacion.Paquetes[0].IdPaquete) && iVerificacion.Paquetes[0].IdPaquete.Length > 0)
                        Log(string.Format("Ruta de descarga: {0}", Path.Combine(lpathFilePackage, iVerificacion.Paquetes[0].IdPaquete.ToLower().Substring(0, Math.Min(36, iVerificacion.Paquetes[0].IdPaquete.Length)))));

                    string lCodMessage = string.Empty;
                    // Only the first package is requested, as in the connector path.
                    CLS_DescargaInfo lDescargaInfo = CLS_SATWSProcess.DownloadFromSWSATOneByOne(ref SATWSSolicitudInfo, lpathFilePackage, ref lCodMessage, iVerificacion.Paquetes[0]);

                    if (!string.IsNullOrEmpty(lCodMessage))
                        throw new Exception(lCodMessage);

                    if (lDescargaInfo != null)
                    {
                        renameZip(ref lDescargaInfo, SATWSSolicitudInfo);
                        // SaveAnalysis, unlike Analysis, clears the table and stores the daily
                        // counts.
                        SaveAnalysis(lDescargaInfo.RutaZip, lDescargaInfo.NombreZip);
                    }
                    else
                    {
                        Log("La descarga no devolvió ningún valor.");
                    }
                }
                else
                {
                    throw new Exception("Se esperaba la información de los paquetes a descargar");
                }



            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("ExecDescargarSolicitud: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Extrae el paquete descargado y carga sus archivos en la tabla temporal
        /// </summary>
        private void Analysis(string pathZip, string filename)
        {
            try
            {
                // The folder is found by removing the file name from the path: C:\d\x.zip with
                // name x.zip gives C:\d\. It is created if it is missing.
                string folderExtraction = pathZip.Replace(filename, "");
                if (!Directory.Exists(folderExtraction))
                    Directory.CreateDirectory(folderExtraction);

                List<string> lExtractedFiles = new List<string>();
                using (ZipFile lZip = ZipFile.Read(pathZip))
                {
                    // Every entry is extracted and existing files are overwritten, but only
                    // entries ending in .txt, in any letter case, are queued for reading.
                    lZip.ExtractAll(folderExtraction, ExtractExistingFileAction.OverwriteSilently);
                    foreach (ZipEntry lEntry in lZip)
                        if (!lEntry.IsDirectory && lEntry.FileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase))
                            lExtractedFiles.Add(Path.Combine(folderExtraction, lEntry.FileName));
                }

                // Only the .txt files of this zip are read. Their rows are added to the same table.
                foreach (var file in lExtractedFiles)
                    FileToTable(file);
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SaveAnalysis: {0}", ex.Message));
            }
        }
        private void renameZip(ref CLS_DescargaInfo DescargaInfo, CLS_SolicitudInfo SolicitudInfo)
        {
            try
            {
                if (DescargaInfo != null && !String.IsNullOrEmpty(DescargaInfo.RutaZip) && !String.IsNullOrEmpty(DescargaInfo.NombreZip))
                {
                    //Prefijo_ddMMyyy_Tipo.zip
                    string lNameZip = String.Format("{0}_{1}_{2}.zip"
                        , SolicitudInfo.RFCSolicitante
                        , SolicitudInfo.FechaInicial.ToString("ddMMyy")
                        , (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos ? "E" : "R"));

                    string lOriginalPath = DescargaInfo.RutaZip;

                    DescargaInfo.RutaZip = DescargaInfo.RutaZip.Replace(DescargaInfo.NombreZip, lNameZip);
                    DescargaInfo.NombreZip = lNameZip;
                    File.Move(lOriginalPath, DescargaInfo.RutaZip);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("renameZip: {0}", ex.Message));
            }
        }
        private void CargarEstructuraTabla()
        {
            // Thirteen columns: an int No column followed by the twelve metadata fields.
            // FechaEmision is typed DateTime so the range filters in SaveAnalysis compare dates.
            // Calling this twice would throw on duplicate column names, which is why FileToTable
            // only calls it when the table has no columns.
            TablaTemporal.Columns.Add("No", typeof(int));
            TablaTemporal.Columns.Add("UUID", typeof(string));
            TablaTemporal.Columns.Add("RFCEmisor", typeof(string));
            TablaTemporal.Columns.Add("NombreEmisor", typeof(string));
            TablaTemporal.Columns.Add("RfcReceptor", typeof(string));
            TablaTemporal.Columns.Add("NombreReceptor", typeof(string));
            TablaTemporal.Columns.Add("RfcPac", typeof(string));
            TablaTemporal.Columns.Add("FechaEmision", typeof(DateTime));
            TablaTemporal.Columns.Add("FechaCertificacionSat", typeof(string));
            TablaTemporal.Columns.Add("Monto", typeof(string));
            TablaTemporal.Columns.Add("EfectoComprobante", typeof(string));
            TablaTemporal.Columns.Add("Estatus", typeof(string));
            TablaTemporal.Columns.Add("FechaCancelacion", typeof(string));
        }
        private void SaveAnalysis(string pathZip, string filename)
        {
            try
            {
                // The extraction folder is the zip's folder. Only the .txt files contained in this
                // zip are read.
                string folderExtraction = pathZip.Replace(filename, "");
                // The zip's own folder serves as the extraction folder.
                if (!Directory.Exists(folderExtraction))
                    Directory.CreateDirectory(folderExtraction);

                Log("Extrayendo archivo...");
                List<string> lExtractedFiles = new List<string>();
                using (ZipFile z = ZipFile.Read(pathZip))
                {
                    z.ExtractAll(folderExtraction, ExtractExistingFileAction.OverwriteSilently);
                    foreach (ZipEntry lEntry in z)
                        if (!lEntry.IsDirectory && lEntry.FileName.EndsWith(".txt", StringComparison.OrdinalIgnoreCase))
                            lExtractedFiles.Add(Path.Combine(folderExtraction, lEntry.FileName));
                    z.Dispose();
                }

                Log("Leyendo contenido de los archivos...");
                // Clear removes the rows but keeps the columns, so each call counts only the rows
                // of this zip.
                TablaTemporal.Clear();
                foreach (var file in lExtractedFiles)
                    FileToTable(file);

                if (TablaTemporal != null && TablaTemporal.Rows.Count > 0)
                {
                    // The days span InitialDate to the unadjusted FinalDate, and one record is
                    // saved per day, including days with zero matches.
                    List<CLS_SatCfdiDiarioInfo> Days = CLS_SatCfdiDiario_BAL.GetDaysFromRank(InitialDate, FinalDate);
                    CLS_SatCfdiDiario_BAL SatCfdiDiario = new CLS_SatCfdiDiario_BAL();
                    CLS_CompaniaBAL lComBAL = new CLS_CompaniaBAL();
                    CLS_CompaniaInfo lComInfo = lComBAL.GetCompaniaInfo();

                    Log("Guardando en base de datos...");

                    foreach (CLS_SatCfdiDiarioInfo Day in Days)
                    {
                        if (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Emitidos)
                        {
                            Day.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                            // Counts the rows issued by the company from midnight of the day to
                            // 23:59:59 of that day.
                            DataRow[] results = TablaTemporal.Select(String.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCEmisor='{2}'", Day.Fecha, Day.Fecha.AddDays(1).AddSeconds(-1), lComInfo.Rfc));
                            Day.Cantidad = (results != null && results.Length > 0 ? results.Length : 0);
                            Day.MasQuinientos = false;
                            SatCfdiDiario.Save(Day);

                            Log(string.Format("Fecha: {0}, Encontrados: {1}", Day.Fecha.ToString("yyyy-MM-dd"), Day.Cantidad));
                        }
                        if (Tipo == CLS_SatCfdiDiarioInfo.Tipo.Recibidos)
                        {
                            Day.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                            // Counts the rows received by the company, leaving out those it also
                            // issued, so invoices it issued to itself are not counted as received.
                            DataRow[] results = TablaTemporal.Select(String.Format("FechaEmision>='{0}' AND FechaEmision<='{1}' AND RFCReceptor='{2}' AND RFCEmisor<>'{2}'", Day.Fecha, Day.Fecha.AddDays(1).AddSeconds(-1), lComInfo.Rfc));
                            Day.Cantidad = (results != null && results.Length > 0 ? results.Length : 0);
                            Day.MasQuinientos = false;
                            SatCfdiDiario.Save(Day);

                            Log(string.Format("Fecha: {0}, Encontrados: {1}", Day.Fecha.ToString("yyyy-MM-dd"), Day.Cantidad));
                        }

                        // A pause of 500 ms per day, so a 31-day range adds about 15.5 s.
                        System.Threading.Thread.Sleep(500);
                    }
                }
                else
                {
                    // An empty table saves nothing, so no daily records are written for the range.
                    Log("No se encontraron registros.");
                }

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SaveAnalysis: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Convert the file to data table after to validate
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public DataTable FileToTable(string path)
        {
            try
            {
                // The columns are created on first use only. TablaTemporal is not cleared here, so
                // rows add up across the files read.
                if (TablaTemporal.Columns.Count < 1)
                {
                    CargarEstructuraTabla();
                }

                //Remove line feeds that are not preceded by a carriage return
                File.WriteAllText(path, Regex.Replace(File.ReadAllText(path), "(?<!\\r)\\n", ""));

                // The .txt on disk is rewritten before it is read, so after this call it no longer
                // matches the zip entry byte for byte.
                CLS_CfdiMetadataReader cdata = new CLS_CfdiMetadataReader();
                DataTable Metadata = cdata.ReadMetadataToTable(path);

                //Merge the files
                foreach (DataRow row in Metadata.Rows)
                {
                    // ImportRow copies each row into TablaTemporal's schema, with the values
                    // placed by column name. The method returns the shared table holding all rows
                    // so far, not only this file's rows.
                    TablaTemporal.ImportRow(row);
                }
                return TablaTemporal;
            }
            catch (Exception ex)
            {
                // The message goes to MetadataLog.txt in an AuditaNetTMP folder under the
                // application base directory, which need not be ExecutionPath, with no separator
                // between entries, and then it is rethrown with a prefix.
                File.AppendAllText(Path.Combine(new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).FullName, "AuditaNetTMP", "MetadataLog.txt"), ex.Message);
                throw new Exception(String.Format("FileToTable: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Describes one metadata column: its field, a match expression, positions and whether it
        /// may be missing.
        /// </summary>
        private class MetadataInfo
        {
            public string Expresion { get; set; } = string.Empty;

            /// <summary>
            /// Declared in the same order as the columns after No in CargarEstructuraTabla.
            /// </summary>
            public enum ColumnName
            {
                UUID,
                RFCEmisor,
                NombreEmisor,
                RfcReceptor, //Con R mayúscula
                NombreReceptor,
                RfcPac, //Con R mayúscula
                FechaEmision,
                FechaCertificacionSat,
                Monto,
                EfectoComprobante,
                Estatus,
                FechaCancelacion
            }

            public MetadataInfo(int defualtIndex, MetadataInfo.ColumnName campo, string expresion, bool opcional = false)
            {
                // For a given index of 0, DefaultIndex is 1 and FoundIndex is 0. Completo starts
                // false.
                this.DefaultIndex = defualtIndex + 1;
                this.FoundIndex = defualtIndex;
                this.Campo = campo;
                this.Expresion = expresion;
                this.Completo = false;
                this.Opcional = opcional;
            }
            public int DefaultIndex { get; set; }
            public int FoundIndex { get; set; }
            public ColumnName Campo { get; set; }
            public bool Completo { get; set; }
            public bool Opcional { get; set; }
            public static List<MetadataInfo> GetDefaultConfig()
            {
                // Twelve entries with indices 0 to 11 and empty expressions. Only FechaCancelacion
                // is optional.
                List<MetadataInfo> Configuration = new List<MetadataInfo>()
                {
                    new MetadataInfo(0, ColumnName.UUID, "", false),
                    new MetadataInfo(1, ColumnName.RFCEmisor, "", false),
                    new MetadataInfo(2, ColumnName.NombreEmisor, "", false),
                    new MetadataInfo(3, ColumnName.RfcReceptor, "", false),
                    new MetadataInfo(4, ColumnName.NombreReceptor, "", false),
                    new MetadataInfo(5, ColumnName.RfcPac, "", false),
                    new MetadataInfo(6, ColumnName.FechaEmision, "", false),
                    new MetadataInfo(7, ColumnName.FechaCertificacionSat, "", false),
                    new MetadataInfo(8, ColumnName.Monto, "", false),
                    new MetadataInfo(9, ColumnName.EfectoComprobante, "", false),
                    new MetadataInfo(10,ColumnName.Estatus, "", false),
                    new MetadataInfo(11, ColumnName.FechaCancelacion, "", true)
                };

                return Configuration;
            }
        }
        #endregion
        #region Utilities
        private void Log(string msg)
        {
            // The single-argument form always updates the status sent to server zero.
            Log(msg, true);
        }

        private void Log(string msg, bool IsRetro)
        {
            try
            {
                if (IsRetro)
                {
                    // The status is updated before any file work, so it changes even when writing
                    // the log fails.
                    MessageToServerZero = msg.Trim();
                }

                string lPath = Path.Combine(ExecutionPath, "AuditaNetTMP");
                if (!Directory.Exists(lPath))
                {
                    Directory.CreateDirectory(lPath);
                }
                // One log file per day under ExecutionPath\AuditaNetTMP, and each line is stamped
                // to the millisecond.
                string lNombreLog = Path.Combine(lPath, String.Format("LOG_ANCT_{0}.txt", DateTime.Now.ToString("yyyyMMdd")));
                string cadenaTraza = String.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), msg, Environment.NewLine);
                File.AppendAllText(lNombreLog, cadenaTraza);
            }
            catch (Exception ex)
            {
                // A null ExecutionPath makes Path.Combine throw, and that error ends up here on
                // the console instead of in the log.
                Console.WriteLine("LOG: " + ex.Message);
            }
        }
        #endregion
    }
}
