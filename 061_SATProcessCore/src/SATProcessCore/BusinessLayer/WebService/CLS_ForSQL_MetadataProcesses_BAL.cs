/*
 * Turns a user's metadata request into one or more SAT service requests, then sends them, polls
 * them, downloads the packages and imports the results, saving each request's status as it
 * changes. ProcessMetadataUserRequest is the entry point: it loads the company RFC, reuses stored
 * requests or builds a new one, and hands each unfinished one to VerificateMetadataSATRequests.
 * When a verification returns one of the split codes, that method cuts the date range with
 * RecalculateDates, builds child requests and calls itself for each child, up to a fixed depth.
 * The MarkAsExpired flag is set by the entry point and read throughout that recursion, so the
 * entry point must run first. Failures inside the recursion are saved on the request and returned
 * rather than thrown.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.Configuration.InvoiceVolume.Services;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.DataLayer.Customers;
using SATProcessCore.EntityObjects.Customers;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.Global;
using SATProcessCore.Properties;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Threading;
using CustomersService = SATProcessCore.BusinessLayer.Configuration.InvoiceVolume.Services.CustomersService;

namespace SATProcessCore.BusinessLayer.WebService
{
    /// <summary>
    /// Orchestrates the metadata request lifecycle. Its helper objects are created once in the
    /// constructor with the same tenant connection string, so one instance serves one database.
    /// </summary>
    public class CLS_MetadataProcesses_BAL
    {
        #region Properties

        /// <summary>
        /// The split branch compares NivelDivision + 1 with this value, so a request at level 9 is
        /// stopped instead of split. Children get their parent's level plus one, starting from
        /// level 0 on a new request.
        /// </summary>
        private const int MaxDivisionLevel = 10;
        /// <summary>
        /// Divisor used to turn a document count into a number of date-range parts, so that each
        /// part holds at most this many documents.
        /// </summary>
        private const int MetadataPackageLimit = 1000000;
        private string CentralConnectionString { get; set; }
        private string ConnectionString { get; set; }
        /// <summary>
        /// Written on every call to ProcessMetadataUserRequest and read inside the polling loop of
        /// each recursive verification. Concurrent calls on one instance would therefore share the
        /// last value set.
        /// </summary>
        private bool MarkAsExpired { get; set; }
        /// <summary>
        /// The property initializer runs before the constructor body, so the helpers below receive
        /// the application base directory. Assigning a new ExecutionPath after construction does
        /// not reach them.
        /// </summary>
        public string ExecutionPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;

        private readonly LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
            .CLS_EnvioSolicitudUsuario SendUserRequest;

        private readonly LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_AnalisisMetadatos
            MetadataAnalysisBAL;

        private readonly LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_MetadatosSAT_BAL
            MetadataBAL;

        private readonly BusinessLayer.SATWSProcess.CLS_Solicitud_BAL SATRequestBAL;

        private readonly LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess.CLS_Verificacion_BAL
            VerificationBAL;

        private readonly CustomersService CustomersService;

        #endregion

        #region Public methods

        public CLS_MetadataProcesses_BAL(string connectionString, string centralConnectionString = "")
        {
            ConnectionString = connectionString;
            // A blank or whitespace central connection string falls back to the system-wide
            // connection from configuration.
            CentralConnectionString = string.IsNullOrWhiteSpace(centralConnectionString)
                ? CONFIG.SystemConnectionString
                : centralConnectionString;
            // The request sender is the only helper that gets both connection strings. All the
            // others use only the tenant connection.
            SendUserRequest = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
                    .CLS_EnvioSolicitudUsuario(ConnectionString, CentralConnectionString)
                { ExecutionPath = ExecutionPath };
            MetadataAnalysisBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
                .CLS_AnalisisMetadatos(ConnectionString) { ExecutionPath = ExecutionPath };
            MetadataBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
                .CLS_MetadatosSAT_BAL(ConnectionString);
            SATRequestBAL = new BusinessLayer.SATWSProcess.CLS_Solicitud_BAL(ConnectionString);
            VerificationBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
                .CLS_Verificacion_BAL(ConnectionString);
            CustomersService = new BusinessLayer.Configuration.InvoiceVolume.Services.CustomersService(
                new SATProcessCore.DataLayer.Customers.CLS_Customer_DAL());
        }

        /// <summary>
        ///     Metodo para elaborar las solicitudes para Metadatos
        /// </summary>
        /// <param name="userRequest"></param>
        /// <param name="markAsExpired"></param>
        /// <returns></returns>
        public List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>
            ProcessMetadataUserRequest(
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest,
                bool markAsExpired)
        {
            try
            {
                // Must be stored before any verification runs, because the polling loop reads this
                // field rather than taking a parameter.
                MarkAsExpired = markAsExpired;
                var companyBal = new CLS_CompaniaBAL { ConnectionString = ConnectionString };
                var companyInfo = companyBal.GetCompaniaInfo();
                // The company RFC is required to fill the requester, issuer and receiver fields of
                // every SAT request.
                if (companyInfo == null) throw new Exception("No se pudo cargar la informacion de la compañia.");
                // Stored requests are looked up by the user request's internal id, so a repeated
                // call resumes existing requests instead of creating duplicates.
                var satRequests = SATRequestBAL.GetSolicitudInfoByIdInterno(userRequest.IdInterno);
                if (!satRequests.Any())
                {
                    //Generación Request
                    var satRequest = BuildSATRequest(userRequest, companyInfo.Rfc);
                    // A web-scraping request is never sent to the service. It is returned at once
                    // with the expired status, code 1008 and a count of -1, and it is not saved
                    // here.
                    if (userRequest.ByWebScraping)
                    {
                        satRequest.CodEstatus = "1008";
                        satRequest.NumeroCFDIs = -1;
                        satRequest.EstatusAuditaNET = SolicitudSAT.Status.Vencida;
                        return new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>
                            { satRequest };
                    }

                    // A new request has no status code yet, so the verification step sends it
                    // first.
                    return VerificateMetadataSATRequests(satRequest, userRequest, companyInfo.Rfc);
                }

                if (userRequest.ByWebScraping)
                {
                    // Requests that are already Finalizado keep their stored values, but they are
                    // still part of the returned list on this path.
                    foreach (var satRequest in satRequests)
                    {
                        if (satRequest.EstatusAuditaNET == SolicitudSAT.Status.Finalizado) continue;
                        satRequest.CodEstatus = "1008";
                        satRequest.NumeroCFDIs = -1;
                        satRequest.EstatusAuditaNET = SolicitudSAT.Status.Vencida;
                    }

                    return satRequests;
                }

                var requests =
                    new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>();
                foreach (var satRequest in satRequests)
                {
                    // Unlike the web-scraping path, finished requests are left out of the result
                    // entirely. Only the outcomes of the remaining requests are returned.
                    if (satRequest.EstatusAuditaNET == SolicitudSAT.Status.Finalizado) continue;
                    requests.AddRange(VerificateMetadataSATRequests(satRequest, userRequest, companyInfo.Rfc));
                }

                return requests;
            }
            catch (Exception e)
            {
                // The log key includes the project id so failures are grouped per project. The
                // exception is then rethrown unchanged.
                Funciones.Log("ProcessMetadataUserRequest: " + e.Message,
                    $"ProcessMetadataUserRequest-Documents-{userRequest.IdProject}");
                throw;
            }
        }

        #endregion

        #region Private methods

        /// <summary>
        ///     Metodo para consultar, descargar y procesar la respuesta de la solicitud tanto para metadatos.
        /// </summary>
        /// <param name="satRequest"></param>
        /// <param name="userRequest"></param>
        /// <param name="companyRfc"></param>
        /// <returns></returns>
        private
            List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>
            VerificateMetadataSATRequests(
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest,
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest,
                string companyRfc)
        {
            // These download parameters may be null. The expiry check below then falls back to a
            // one-hour limit.
            var downloadParams = CLS_ServiceSettings.DownloadParameters;
            var requests =
                new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo>();
            try
            {
                // An empty or null status code means the request has not been sent. Requests
                // restored with a code, or built as children, skip or take this step depending on
                // that code alone.
                if (string.IsNullOrWhiteSpace(satRequest.CodEstatus))
                    MetadataAnalysisBAL.ExecEnviarSolicitud(satRequest);

                // For these codes the request is saved with its service message, then thrown. The
                // outer catch saves it a second time as Detenido with count -2 and adds it to the
                // result.
                if (satRequest.CodEstatus == "300" ||
                    satRequest.CodEstatus == "301" ||
                    satRequest.CodEstatus == "302" ||
                    satRequest.CodEstatus == "303" ||
                    satRequest.CodEstatus == "304" ||
                    satRequest.CodEstatus == "305")
                {
                    satRequest.Id = SATRequestBAL.Save(satRequest);
                    throw new Exception(satRequest.Mensaje);
                }

                // A verification stored earlier lets a resumed request skip polling when it is
                // already Terminada or Rechazada. A missing one becomes an empty object whose
                // default status enters the loop.
                var verification =
                    VerificationBAL?.GetVerificacionbyIdSolicitudSAT(satRequest.IdSolicitud) ??
                    new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_VerificacionInfo();

                // The loop polls once a second and can end in four ways: a Terminada or Rechazada
                // verification, expiry, reaching the retry limit, or an exception raised by the
                // service call.
                while (verification.EstatusAuditaNET != SolicitudSAT.Status.Terminada &&
                       verification.EstatusAuditaNET != SolicitudSAT.Status.Rechazada)
                {
                    verification = MetadataAnalysisBAL.ExecVerificarSolicitud(satRequest);
                    satRequest.NumeroCFDIs = verification.NumeroCFDIs;
                    // The counter persists on the request object, so attempts made in earlier runs
                    // of a stored request also count toward the limit.
                    satRequest.NumVerificaciones += 1;
                    if (verification.EstatusAuditaNET == SolicitudSAT.Status.Terminada ||
                        verification.EstatusAuditaNET == SolicitudSAT.Status.Rechazada)
                        break;

                    // Age is measured from FechaSolicitud. Child requests get a fresh timestamp
                    // when built, so each part starts its own expiry clock.
                    var diferencia = Funciones.GetDateTimeNow() - satRequest.FechaSolicitud;
                    // Only applies when the caller asked for expiry. For example, with
                    // LimiteSolicitud of 48 the request expires once it is more than 24 hours old,
                    // and without download parameters once it is older than 1 hour.
                    if (MarkAsExpired && diferencia.TotalHours > (downloadParams != null ? downloadParams.LimiteSolicitud / 2 : 1))
                    {
                        // An expired request is saved and returned directly. The breaking
                        // verification still carries its last polled code into the checks below.
                        satRequest.EstatusAuditaNET = SolicitudSAT.Status.Vencida;
                        satRequest.CodEstatus = "1008";
                        satRequest.Mensaje = "La solicitud se ha vencido";
                        satRequest.NumeroCFDIs = -1;
                        satRequest.Id = SATRequestBAL.Save(satRequest);
                        requests.Add(satRequest);
                        break;
                    }

                    // The exception goes to the outer catch, which saves the request as Detenido
                    // with the exception text as its message.
                    if (satRequest.NumVerificaciones >= Settings.Default.MaxIntentsMetadata)
                        throw new Exception(
                            $"Solicitud detenida por máximo de reintentos ({Settings.Default.MaxIntentsMetadata / 2} Hrs)");

                    // The one-second pause sets the polling rate. Without it the loop would call
                    // the service back to back.
                    Thread.Sleep(1000);
                }

                // These verification codes lead to the date range being split and each part
                // processed recursively. They match neither the 5000 nor the 5004 branch further
                // down, so after splitting the method only returns what the children produced.
                if (verification.CodEstatus == "5002" ||
                    verification.CodEstatus == "5003" ||
                    verification.CodEstatus == "5008" ||
                    verification.CodEstatus == "5009")
                {
                    if (satRequest.NivelDivision + 1 == MaxDivisionLevel)
                    {
                        satRequest.CodEstatus = "1015";
                        satRequest.Mensaje = "Se ha alcanzado el nivel de maximo de divisiones permitidas";
                        satRequest.NumeroCFDIs = -1;
                        satRequest.EstatusAuditaNET = SolicitudSAT.Status.DivisionMaximaAlcanzada;
                        satRequest.Id = SATRequestBAL.Save(satRequest);
                        requests.Add(satRequest);
                    }

                    // This check depends on the status set just above. A request at the maximum
                    // division level is saved with code 1015, added to the result list and not
                    // split further. A request that is split is not added itself; only its parts'
                    // results are.
                    if (satRequest.CodEstatus != "1015")
                    {
                        // Each returned range becomes a child request with this request as parent.
                        // Every child is sent, polled and possibly split again before the next one
                        // starts, so the children run strictly one after another.
                        var dateList = RecalculateDates(satRequest, verification);
                        foreach (var date in dateList)
                        {
                            var divisionRequest = BuildSATRequest(satRequest, date.StartDate, date.EndDate);
                            requests.AddRange(
                                VerificateMetadataSATRequests(divisionRequest, userRequest, companyRfc));
                        }
                    }
                }

                // The empty table gets its column structure here. That lets the 5004 branch pass a
                // correctly shaped, empty table to SaveCfdiDiario even though nothing was
                // downloaded.
                var metadataTable = new DataTable("Metadata");
                SendUserRequest.CargarEstructuraTabla(metadataTable);
                // Both codes must be 5000. A request whose own code was changed earlier, for
                // example to 1008 on expiry, does not reach the download even if its verification
                // reports 5000.
                if (verification.CodEstatus == "5000" && satRequest.CodEstatus == "5000")
                {
                    // The request is stored as Terminada before the download starts. If the
                    // download or import then fails, the outer catch overwrites that status with
                    // Detenido.
                    satRequest.EstatusAuditaNET = SolicitudSAT.Status.Terminada;
                    satRequest.Mensaje = "Solicitud Terminada.";
                    satRequest.NumeroCFDIs = verification.NumeroCFDIs;
                    satRequest.Id = SATRequestBAL.Save(satRequest);

                    verification.Id = VerificationBAL.SaveVerificacionInfo(verification);
                    string metadataPath = string.Empty;
                    try
                    {
                        metadataPath = SendUserRequest.DownloadPackage(satRequest, verification);
                    }
                    catch (Exception e)
                    {
                        // Only an error message containing 404 is retried, once, after a 15-second
                        // wait. A second failure, or any other error, is passed to the outer
                        // catch.
                        if (e.Message.Contains("404"))
                        {
                            Thread.Sleep(15000);
                            metadataPath = SendUserRequest.DownloadPackage(satRequest, verification);
                        }
                        else
                        {
                            throw;
                        }
                    }

                    // An empty path after a download that did not throw is still treated as a
                    // failure.
                    if (string.IsNullOrWhiteSpace(metadataPath))
                    {
                        throw new Exception("Los metadatos no fueron descargados");
                    }

                    // LoadFiles reads the whole folder that holds the downloaded package, not just
                    // the single returned file.
                    var metadataDirectory = Path.GetDirectoryName(metadataPath);
                    metadataTable = SendUserRequest.LoadFiles(metadataDirectory, 0);

                    // The import and the daily CFDI record both use the same loaded table, and
                    // both happen before the request is marked Finalizado.
                    MetadataBAL.ImportMetadata(metadataTable, userRequest.IdProject);
                    SendUserRequest.SaveCfdiDiario(metadataTable, userRequest);

                    satRequest.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                    satRequest.Mensaje = "Solicitud Finalizada";
                    satRequest.NumeroCFDIs = verification.NumeroCFDIs;
                    satRequest.Id = SATRequestBAL.Save(satRequest);

                    verification.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                    // The stored state is the numeric value of the status enum, written as text.
                    verification.EstadoSolicitud = $"{(int)verification.EstatusAuditaNET}";
                    verification.Mensaje = "Solicitud Finalizada";
                    verification.Id = VerificationBAL.SaveVerificacionInfo(verification);

                    // Only child requests have a parent id. Top-level requests skip the
                    // parent-completion check.
                    if (!string.IsNullOrWhiteSpace(satRequest.Padre))
                    {
                        var childRequests = SATRequestBAL.GetSATRequestsByParentID(satRequest);
                        // The parent is finished only when every child returned for it is
                        // Finalizado. An empty child list also passes this test, because 0 equals
                        // 0. This request was saved as Finalizado just above, before the query
                        // runs.
                        if (childRequests.Count == childRequests.Count(x =>
                                x.EstatusAuditaNET == SolicitudSAT.Status.Finalizado))
                        {
                            var parentRequest = SATRequestBAL.GetByIdGenerico(satRequest.Padre);
                            if (parentRequest != null)
                            {
                                parentRequest.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                                parentRequest.Mensaje = "Solicitud finalizada correctamente";
                                // The parent's returned id is not kept, and the parent is not
                                // added to the result list.
                                SATRequestBAL.Save(parentRequest);
                            }
                        }
                    }

                    requests.Add(satRequest);
                }

                // For this code no package is downloaded. The request and its verification are
                // closed as Finalizado with zero documents, and the empty structured table is
                // still recorded as daily CFDI data.
                if (verification.CodEstatus == "5004")
                {
                    SendUserRequest.SaveCfdiDiario(metadataTable, userRequest);
                    satRequest.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                    satRequest.NumeroCFDIs = 0;
                    satRequest.Mensaje = "No hay metadatos a descargar.";
                    satRequest.Id = SATRequestBAL.Save(satRequest);

                    verification.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                    verification.EstadoSolicitud = $"{(int)verification.EstatusAuditaNET}";
                    verification.Mensaje = "No hay metadatos a descargar.";
                    VerificationBAL.SaveVerificacionInfo(verification);
                    requests.Add(satRequest);
                }
            }
            catch (Exception e)
            {
                // Every failure in this method ends here. The request is saved as Detenido with
                // count -2 and the exception message, and it is returned alongside any results
                // already gathered, so a failing child does not stop its siblings.
                satRequest.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                satRequest.NumeroCFDIs = -2;
                satRequest.Mensaje = e.Message;
                satRequest.Id = SATRequestBAL.Save(satRequest);
                requests.Add(satRequest);
            }

            return requests;
        }

        /// <summary>
        ///     Metodo para generar solicitud de metadatos con la informacion de la peticion de SQL, es un pre-requisito
        ///     para VerificateMetadataSATRequests
        /// </summary>
        /// <param name="userRequest"></param>
        /// <param name="companyRfc"></param>
        /// <returns></returns>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo BuildSATRequest(
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info userRequest,
            string companyRfc)
        {
            try
            {
                // CodEstatus is not set, so the verification step treats the new request as
                // unsent. Web-scraping requests get a random GUID as their id, and all others get
                // an empty id.
                return new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo
                {
                    IdSolicitud = userRequest.ByWebScraping ? Guid.NewGuid().ToString() : string.Empty,
                    IdSolicitudUsuario = userRequest.IdInterno,
                    FechaSolicitud = Funciones.GetDateTimeNow(),
                    FechaInicial = userRequest.FechaInicial,
                    FechaFinal = userRequest.FechaFinal,
                    RFCSolicitante = companyRfc,
                    RFCEmisor = userRequest.TipoComprobante == LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? companyRfc : "",
                    RFCReceptor = userRequest.TipoComprobante == LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos ? "" : companyRfc,
                    TipoSolicitud = "Metadatos",
                    ProjectId = userRequest.IdProject,
                    ByWebScraping = userRequest.ByWebScraping
                };
            }
            catch (Exception e)
            {
                // Only the message text is kept in the new exception, with the method name added
                // in front.
                throw new Exception("BuildSATRequest: " + e.Message);
            }
        }

        /// <summary>
        ///     Metodo para recalcular las fechas para las solicitudes por division.
        /// </summary>
        /// <param name="satRequest"></param>
        /// <param name="verification"></param>
        /// <returns></returns>
        private List<DateRange> RecalculateDates(
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest,
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_VerificacionInfo verification)
        {
            try
            {
                var dateRangeList = new List<DateRange>();
                // Both branches below overwrite this starting value.
                var numberOfDivisions = 2;

                // With a positive count on code 5003, the number of parts is the count divided by
                // the package limit, rounded up. For 2,500,000 documents: 2.5 floors to 2, and
                // IEEERemainder gives 500,000, which is not zero, so there are 3 parts. For
                // 1,600,000: 1.6 floors to 1, the remainder is -400,000, still not zero, so there
                // are 2 parts. For exactly 3,000,000 the remainder is 0, giving 3 parts.
                if (verification.NumeroCFDIs > 0 && verification.CodEstatus == "5003")
                {
                    //Se debe de calcular con base al número de documentos obtenidos divido el máximo permitido por paquete = número de divisiones. 
                    var resultDivision = (double)verification.NumeroCFDIs / MetadataPackageLimit;
                    var resultModulus = Math.IEEERemainder(verification.NumeroCFDIs, MetadataPackageLimit);
                    numberOfDivisions = Convert.ToInt32(Math.Floor(resultDivision)) + (resultModulus == 0 ? 0 : 1);
                }
                else
                {
                    // Every other split code estimates the size from the project's customer
                    // settings. TipoPromedio equal to 1 selects the calculated average, and any
                    // other value selects the configured one, for the emitted or received side.
                    var customers = CustomersService.find();
                    var customer = customers?.Find(x => x.ProjectId == satRequest.ProjectId);
                    double? average = 0;
                    if (satRequest.InvoiceType == SolicitudSAT.InvoiceType.Emited)
                    {
                        average = (customer?.TipoPromedio).Value == 1
                            ? customer?.PromedioCalculadoEmitido
                            : customer?.PromedioConfiguradoEmitido;
                    }
                    else
                    {
                        average = (customer?.TipoPromedio).Value == 1
                            ? customer?.PromedioCalculadoRecibido
                            : customer?.PromedioConfiguradoRecibido;
                    }

                    // A null average is treated as 0.
                    var resultDivision = average ?? 0.0;
                    var resultModulus = Math.IEEERemainder(average ?? 0.0, MetadataPackageLimit);
                    numberOfDivisions = Convert.ToInt32(resultDivision) + (resultModulus == 0 ? 0 : 1);
                }

                //metodo para obtener los rangos de fecha del dia original entre el divisor calculado.
                var dates = LORVAVEX.EVRERA.Funciones.SplitDate(satRequest.FechaInicial, satRequest.FechaFinal,
                    numberOfDivisions, LORVAVEX.EVRERA.Funciones.eSplitDateMode.Seconds);
                for (var i = 0; i < dates.Rows.Count; i++)
                {
                    // Each cell is turned into text and parsed back into a DateTime, so the parse
                    // follows the current culture's date format.
                    dateRangeList.Add(new DateRange(
                        Convert.ToDateTime(dates.Rows[i][0].ToString()),
                        Convert.ToDateTime(dates.Rows[i][1].ToString())));
                }

                return dateRangeList;
            }
            catch (Exception e)
            {
                // Only the message text is kept in the new exception, with the method name added
                // in front.
                throw new Exception("RecalculateDates: " + e.Message);
            }
        }

        /// <summary>
        ///     Metodo para generar solicitud por division con los mismos datos del request original, es un pre-requisito
        ///     para VerificateMetadataSATRequests
        /// </summary>
        /// <param name="satRequest"></param>
        /// <returns></returns>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo BuildSATRequest(
            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo satRequest,
            DateTime startDate,
            DateTime endDate)
        {
            try
            {
                // No IdSolicitud or CodEstatus is copied, so each child is sent to the service as
                // a new request. Padre links it to the request it was split from, and the raised
                // level is what the maximum-division check compares.
                return new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo
                {
                    IdSolicitudUsuario = satRequest.IdSolicitudUsuario,
                    FechaSolicitud = Funciones.GetDateTimeNow(),
                    FechaInicial = startDate,
                    FechaFinal = endDate,
                    RFCSolicitante = satRequest.RFCSolicitante,
                    RFCEmisor = satRequest.RFCEmisor,
                    RFCReceptor = satRequest.RFCReceptor,
                    TipoSolicitud = "Metadatos",
                    ImportClients = satRequest.ImportClients,
                    ImportEmployesProduct = satRequest.ImportEmployesProduct,
                    ImportEmployes = satRequest.ImportEmployes,
                    ImportProducts = satRequest.ImportProducts,
                    ImportSuplierProduct = satRequest.ImportSuplierProduct,
                    ImportSuppliers = satRequest.ImportSuppliers,
                    ProjectId = satRequest.ProjectId,
                    Padre = satRequest.IdSolicitud,
                    NivelDivision = satRequest.NivelDivision + 1
                };
            }
            catch (Exception e)
            {
                throw new Exception("BuildSATRequest: " + e.Message);
            }
        }

        #endregion
    }

    /// <summary>
    /// Holds one start/end pair produced when a request's date range is split.
    /// </summary>
    public class DateRange
    {
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }

        /// <summary>
        /// The parameterless constructor allows the range to be created with object-initializer
        /// syntax.
        /// </summary>
        public DateRange()
        {
        }

        public DateRange(DateTime InitialDate, DateTime FinalDate)
        {
            StartDate = InitialDate;
            EndDate = FinalDate;
        }
    }
}
