/*
 * Decides whether a failed SAT request may trigger a reschedule of its scheduled download
 * document, then rebuilds the work of a rescheduled document inside its follow-up document.
 * ValidateSATRequest filters by status code and calls RescheduleUserRequest, which marks the user
 * request Reagendada and asks the scheduling layer to move the original document one day past its
 * execution date. The three Process methods receive the follow-up document and, for each
 * unfinished company, load the user requests of the original document through
 * RescheduledDocumentId. They clone or regenerate those requests and their SAT requests under the
 * new document. The CFDI path also closes SAT requests whose daily squarings already balance,
 * completes user requests and companies, and pushes FINISHED up to the original document.
 * User-request writes go both to the central store (empty connection string) and to the project
 * store named by the project's EbookConnectionString.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.SATProcess;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.EntityObjects.SATProcess;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Manejadora de logica de negocios de los reagendados
    /// </summary>
    public class CLS_Reschedule_BAL
    {
        /// <summary>
        /// Scheduling-document service built over central-store BALs. It loads, saves and
        /// reschedules scheduled documents and sends the notification for a finished original
        /// document.
        /// </summary>
        readonly CLS_StandardSchedulingDocument StandardSchedulingDocumentBAL;
        /// <summary>
        /// Central-store user-request BAL. Each Save through it is paired with a Save on a
        /// per-project BAL, built per call from the project's EbookConnectionString, so both copies
        /// share the same IdInterno.
        /// </summary>
        readonly CLS_SolicitudUsuario_BAL CentralUserRequestBAL;
        /// <summary>
        /// Writes the per-request log entries that record each reschedule, clone and completion
        /// step.
        /// </summary>
        readonly CLS_ScheduledDocumentLog_BAL ScheduledDocumentLogBAL;
        /// <summary>
        /// Resolves a company or project id to its Project record. When the result is null, callers
        /// skip that company or return early.
        /// </summary>
        readonly IPermissions Permissions;
        /// <summary>
        /// Status codes that ValidateSATRequest accepts as reschedulable, compared by exact string
        /// equality through Contains. ProcessRescheduledCFDIUserRequest keeps its own list with
        /// "1015" left out, which matches the CFDI exclusion applied in ValidateSATRequest.
        /// </summary>
        readonly string[] ErrorCodesToReschedule =
        {
            "1002",
            "1009",
            "1010",
            "1011",
            "1015",
            "1016",
            "300",
            "302",
            "303",
            "304",
            "305"
        };
        /// <summary>
        /// Every dependency is bound to the central store here. Project-specific BALs are created
        /// later inside each method, once Permissions has supplied the project's connection string.
        /// </summary>
        public CLS_Reschedule_BAL()
        {
            // The two inner BALs and the wrapper all get an empty connection string, which selects
            // the central store, just as with the other BALs in this class.
            StandardSchedulingDocumentBAL = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""),
                new CLS_SchedulingCompanies_BAL(""), "");
            CentralUserRequestBAL = new CLS_SolicitudUsuario_BAL("");
            ScheduledDocumentLogBAL = new CLS_ScheduledDocumentLog_BAL("");
            Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }

        /// <summary>
        /// Valida si la solicitud permite realizar el reagendado
        /// </summary>
        /// <param name="satRequest">Solicitud de AuditaNET</param>
        /// <returns>True si permite el reagendado</returns>
        public bool ValidateSATRequest(CLS_SolicitudInfo satRequest)
        {
            // Any exception, including the one thrown below for a missing user request, is logged
            // under a key built from the SAT and user request ids and turned into false, so
            // callers only ever see yes or no.
            try
            {
                //EN CFDI EL 1015 NO PUEDE REAGENDARSE
                if (satRequest.CodEstatus == "1015" && satRequest.TipoSolicitud == "CFDI")
                {
                    // The "1015" refusal covers CFDI requests only. The same code on a request of
                    // another type falls through to the list check and passes it, because "1015"
                    // is in ErrorCodesToReschedule.
                    return false;
                }
                //No tiene un estatus permitido
                if (!ErrorCodesToReschedule.Contains(satRequest.CodEstatus))
                {
                    // A code that is not listed is rejected, and so is a null or empty CodEstatus.
                    return false;
                }

                // The SAT request's ProjectId picks the project database that holds the owning
                // user request.
                Project projectPermission = Permissions.GetProjectById(satRequest.ProjectId);
                if (projectPermission is null)
                {
                    return false;
                }

                CLS_SolicitudUsuario_BAL userRequestBAL = new CLS_SolicitudUsuario_BAL(projectPermission.EbookConnectionString);

                // The user request is looked up in the project store by the SAT request's
                // IdSolicitudUsuario, which holds the user request's internal guid.
                CLS_SolicitudUsuario_Info userRequestInfo = userRequestBAL.GetEntityObjectByIdInterno(satRequest.IdSolicitudUsuario);
                if (userRequestInfo is null)
                {
                    // A missing user request is treated as an error rather than a plain refusal.
                    // It is thrown, caught below, logged, and still reported as false.
                    throw new Exception("El objeto de la solicitud no puede ser nulo");
                }
                // Only user requests created by a scheduled document, meaning IsScheduled with a
                // positive ScheduledDocumentID, can be rescheduled.
                if (!userRequestInfo.IsScheduled || userRequestInfo.ScheduledDocumentID <= 0)
                {
                        return false;
                }
                // A request that is already Reagendada was rescheduled by an earlier failing SAT
                // request. Returning true here without calling RescheduleUserRequest keeps the
                // document from being pushed forward once for every failing SAT request.
                if (userRequestInfo.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada)
                {
                    return true;
                }
                // Passing true makes RescheduleUserRequest first mark the request Reagendada in
                // both stores. Only Done counts as success, so InvalidInformation,
                // ImpossibleToReschedule and Error all yield false.
                return RescheduleUserRequest(userRequestInfo, true) == eReschedulingStatus.Done;
            }
            catch (Exception ex)
            {
                Funciones.Log("ValidateSATRequest: " + ex.Message, "RescheduledSATRequest-" + satRequest.IdSolicitud + "-" + satRequest.IdSolicitudUsuario);
                return false;
            }

        }

        /// <summary>
        /// Proceso reagenda peticion a metadatos
        /// </summary>
        /// <param name="document">Objeto en ejecución</param>
        public void ProcessRescheduledMetadataUserRequest(CLS_SchedulingDocument_Info document)
        {
            // A single try wraps the whole document. An exception stops all remaining companies
            // and requests and is only logged.
            try
            {
                foreach (CLS_SchedulingCompanies_Info companyInfo in document.Companies)
                {
                    // Companies of the follow-up document that are already FINISHED are not
                    // processed again.
                    if (companyInfo.Status == eStatus.FINISHED)
                    {
                        continue;
                    }

                    // CompanyId serves as the project id for the permission lookup.
                    Project projectPermission = Permissions.GetProjectById(companyInfo.CompanyId);
                    if (projectPermission is null)
                    {
                        continue;
                    }
                    CLS_SolicitudUsuario_BAL projectUserRequestBAL = new CLS_SolicitudUsuario_BAL(projectPermission.EbookConnectionString);
                    CLS_Solicitud_BAL projectSatRequestBAL = new CLS_Solicitud_BAL(projectPermission.EbookConnectionString);

                    // Candidates come from the original document (RescheduledDocumentId), not from
                    // the one being executed. Both Detenido and Reagendada requests are taken.
                    List<CLS_SolicitudUsuario_Info> rescheduledUserRequests = projectUserRequestBAL.GetUserRequestsBySheduledDocument(document.RescheduledDocumentId).FindAll(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido || x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada);

                    if (!rescheduledUserRequests.Any())
                    {
                        continue;
                    }


                    foreach (CLS_SolicitudUsuario_Info rescheduledUserRequest in rescheduledUserRequests)
                    {
                        string mode = rescheduledUserRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";
                        // The SAT requests are queried before the type check, so non-Metadatos
                        // requests still trigger one query before they are skipped.
                        List<CLS_SolicitudInfo> firtsLevelSatRequests = projectSatRequestBAL.GetAllSATRequestsByIDRequest(rescheduledUserRequest.IdInterno);
                        // Only Metadatos user requests are rebuilt here. CFDI requests are handled
                        // by ProcessRescheduledCFDIUserRequest.
                        if (rescheduledUserRequest.TipoSolicitud != "Metadatos")
                        {
                            continue;
                        }

                        // An empty guid works as a flag meaning no clone was created for this user
                        // request.
                        string newUserRequestGuid = string.Empty;

                        //Se crea clon de la peticion
                        List<CLS_SolicitudInfo> rescheduledSatRequests = firtsLevelSatRequests.FindAll(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Detenido);
                        // The user request is cloned only when at least one of its SAT requests is
                        // Detenido. Otherwise nothing is written and the loop moves on.
                        if (rescheduledSatRequests.Any())
                        {
                            // The clone gets a new guid, a ParentUserRequest link to the original,
                            // this document's Id and the EnEspera status.
                            CLS_SolicitudUsuario_Info cloneUserRequestInfo = CloneUserRequest(rescheduledUserRequest, document.Id);
                            // The same object, with the same IdInterno, is saved to the central
                            // store and then to the project store, so both copies can be reloaded
                            // by guid further down.
                            CentralUserRequestBAL.Save(cloneUserRequestInfo);
                            projectUserRequestBAL.Save(cloneUserRequestInfo);
                            newUserRequestGuid = cloneUserRequestInfo.IdInterno;
                        }

                        if (string.IsNullOrWhiteSpace(newUserRequestGuid))
                        {
                            continue;
                        }

                        //Se clonan las peticiones SAT de la peticion de usuario
                        foreach (CLS_SolicitudInfo satRequestInfo in rescheduledSatRequests)
                        {
                            // For these five codes the existing Detenido SAT request is not
                            // cloned. It is reset to Nueva with empty id, code and message, zero
                            // verifications, and moved under the new user request. Every other
                            // Detenido request stays as it is and gets a fresh clone whose Padre
                            // points back to it.
                            if (satRequestInfo.CodEstatus == "300" || satRequestInfo.CodEstatus == "302" || satRequestInfo.CodEstatus == "303" || satRequestInfo.CodEstatus == "304" || satRequestInfo.CodEstatus == "305")
                            {
                                satRequestInfo.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Nueva;
                                satRequestInfo.IdSolicitud = string.Empty;
                                satRequestInfo.CodEstatus = string.Empty;
                                satRequestInfo.Mensaje = string.Empty;
                                satRequestInfo.NumVerificaciones = 0;
                                satRequestInfo.IdSolicitudUsuario = newUserRequestGuid;
                                // The value returned by Save is written back into Id on the
                                // reassigned request.
                                satRequestInfo.Id = projectSatRequestBAL.Save(satRequestInfo);
                            }
                            else
                            {
                                CLS_SolicitudInfo cloneSATRequestInfo = CloneSATRequest(satRequestInfo, newUserRequestGuid);
                                cloneSATRequestInfo.Id = projectSatRequestBAL.Save(cloneSATRequestInfo);
                            }
                        }

                        // Both copies of the new user request are re-read by guid, set to EnEspera
                        // and saved again to their own stores. SaveSolicitudUsuario then runs on
                        // the central copy.
                        CLS_SolicitudUsuario_Info centralNewUserRequest = CentralUserRequestBAL.GetEntityObjectByIdInterno(newUserRequestGuid);
                        CLS_SolicitudUsuario_Info localNewUserRequest = projectUserRequestBAL.GetEntityObjectByIdInterno(newUserRequestGuid);

                        centralNewUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
                        localNewUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;

                        CentralUserRequestBAL.Save(centralNewUserRequest);
                        projectUserRequestBAL.Save(localNewUserRequest);

                        CentralUserRequestBAL.SaveSolicitudUsuario(centralNewUserRequest);
                        // The log entry is attached to the original rescheduled request, not to
                        // the clone.
                        ScheduledDocumentLogBAL.SaveLog(rescheduledUserRequest, eLogType.Information, "Ejecutando documento programado reagendado", string.Format("Se ha generado una solicitud de {0} para completar el periodo faltante {1}", centralNewUserRequest.TipoComprobante, mode));
                    }

                }
            }
            catch (Exception ex)
            {
                // The log key identifies the follow-up document by its Id and SchedulingKey.
                Funciones.Log("ProcessRescheduledMetadataUserRequest: " + ex.Message, string.Format("RescheduledDocument-{0}-{1}", document.Id, document.SchedulingKey));
            }
        }

        /// <summary>
        /// Proceso reagenda peticion a CFDI
        /// </summary>
        /// <param name="document">Objeto en ejecución</param>
        public void ProcessRescheduledCFDIUserRequest(CLS_SchedulingDocument_Info document)
        {
            try
            {
                // Used only to remove the control record keyed by a parent SAT request's
                // IdSolicitud once that parent is finalized.
                CLS_controlsolicitudBAL DeleteBal = new CLS_controlsolicitudBAL("");
                // Same codes as ErrorCodesToReschedule except "1015", which ValidateSATRequest
                // never lets reschedule a CFDI request.
                string[] errorCodesToReschedule = new string[]
                {
            "1002",
            "1009",
            "1010",
            "1011",
            "1016",
            "300",
            "302",
            "303",
            "304",
            "305"
                };

                // Each company is processed, and its completion is checked, independently of the
                // others.
                foreach (CLS_SchedulingCompanies_Info companyInfo in document.Companies)
                {
                    if (companyInfo.Status == eStatus.FINISHED)
                    {
                        continue;
                    }

                    // CompanyId is resolved to the project that supplies the connection string for
                    // every per-company BAL below.
                    var projectPermission = Permissions.GetProjectById(companyInfo.CompanyId);
                    if (projectPermission is null)
                    {
                        continue;
                    }

                    CLS_SolicitudUsuario_BAL projectUserRequestBAL = new CLS_SolicitudUsuario_BAL(projectPermission.EbookConnectionString);
                    var rescheduledUserRequestBySheduledDocument = projectUserRequestBAL.GetUserRequestsBySheduledDocument(document.RescheduledDocumentId);
                    // Only Reagendada requests are handled here. The Metadatos and check paths
                    // also take Detenido ones.
                    List<CLS_SolicitudUsuario_Info> rescheduledUserRequests = rescheduledUserRequestBySheduledDocument.FindAll(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada);

                    // A company with no Reagendada request skips everything below, including the
                    // completion block, so this call never marks such a company FINISHED.
                    if (!rescheduledUserRequests.Any())
                    {
                        continue;
                    }

                    CLS_CuadresDiariosBAL projectSquaringBAL = new CLS_CuadresDiariosBAL(projectPermission.EbookConnectionString);
                    CLS_Solicitud_BAL projectSatRequestBAL = new CLS_Solicitud_BAL(projectPermission.EbookConnectionString);


                    foreach (CLS_SolicitudUsuario_Info rescheduledUserRequest in rescheduledUserRequests)
                    {


                        string mode = rescheduledUserRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";
                        // These are the SAT requests of the original user request. They are
                        // updated in place, never cloned, in this first pass.
                        List<CLS_SolicitudInfo> satRequests = projectSatRequestBAL.GetAllSATRequestsByIDRequest(rescheduledUserRequest.IdInterno);
                        // Candidates are every Descartada request plus any other request whose
                        // CodEstatus is in errorCodesToReschedule. The Contains check keeps a
                        // Descartada request with a listed code from being added twice. Example: A
                        // is Descartada with "300", B is Nueva with "1002", C is Finalizado with
                        // an empty code; the list is [A, B].
                        List<CLS_SolicitudInfo> discardedRequests = satRequests.FindAll(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Descartada);
                        //Validar si hay solicitudes que no se pudieron enviar disponibles para volver a enviar
                        satRequests.ForEach(x =>
                        {
                            if (!discardedRequests.Contains(x) && errorCodesToReschedule.Contains(x.CodEstatus))
                            {
                                discardedRequests.Add(x);
                            }
                        });
                        if (discardedRequests.Any())
                        {
                            //Buscar cuadres de peticiones descartadas para volverlas a enviar, para finalizar este clon
                            foreach (CLS_SolicitudInfo discardedSatRequest in discardedRequests)
                            {
                                // The request counts as finished when every daily squaring in its
                                // date range has Estatus 1 or -3 and the chosen metadata-vs-CFDI
                                // differences add up to zero. Example: Estatus 1, 1, -3 with
                                // differences 0, 2, -2 gives 3 == 3 and a sum of 0, so it is
                                // finished. An empty squaring list gives 0 == 0 with a sum of 0,
                                // which also counts as finished.
                                bool allRequestsFinished = false;
                                List<CLS_CuadresDiariosInfo> cuadres = projectSquaringBAL.GetDailySquaringsByDates(discardedSatRequest.FechaInicial, discardedSatRequest.FechaFinal);
                                // Emited requests are checked against the emitted difference
                                // column. Any other InvoiceType uses the received column.
                                if (discardedSatRequest.InvoiceType == SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited)
                                {
                                    allRequestsFinished = cuadres.Count == cuadres.Where(x => x.Estatus == 1 || x.Estatus == -3).Count() && cuadres.Sum(x => x.DiferenciaEmitidasMetaVsCFDI) == 0;
                                }
                                else
                                {
                                    allRequestsFinished = cuadres.Count == cuadres.Where(x => x.Estatus == 1 || x.Estatus == -3).Count() && cuadres.Sum(x => x.DiferenciaRecibidasMetaVsCFDI) == 0;
                                }

                                if (allRequestsFinished)
                                {
                                    // The SAT request is saved as Finalizado before its siblings
                                    // are queried, so the check below already counts it.
                                    discardedSatRequest.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado;
                                    projectSatRequestBAL.Save(discardedSatRequest);
                                    // Only requests created by splitting or reissuing another
                                    // request have a Padre, and only those can finish a parent.
                                    if (!string.IsNullOrWhiteSpace(discardedSatRequest.Padre))
                                    {
                                        List<CLS_SolicitudInfo> childSatRequests = projectSatRequestBAL.GetSATRequestsByParentID(discardedSatRequest);

                                        // The parent is finalized only when all requests sharing
                                        // that parent are Finalizado. An empty sibling list also
                                        // passes, since 0 == 0.
                                        if (childSatRequests.Count == childSatRequests.Where(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado).Count())
                                        {
                                            // The parent's message depends on its previous status.
                                            // For a status other than Expirada, Dividida or
                                            // Descartada, Mensaje is left unchanged, while
                                            // CodEstatus "5000" and Finalizado are still set.
                                            CLS_SolicitudInfo parentSatRequest = projectSatRequestBAL.GetByIdGenerico(discardedSatRequest.Padre);
                                            if (parentSatRequest.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Expirada)
                                            {
                                                parentSatRequest.Mensaje = "Solicitud dividida por vencimiento finalizada correctamente";
                                            }

                                            if (parentSatRequest.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Dividida)
                                            {
                                                parentSatRequest.Mensaje = "Solicitud dividida por error finalizada correctamente";
                                            }

                                            if (parentSatRequest.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Descartada)
                                            {
                                                parentSatRequest.Mensaje = "Solicitud descartada por error finalizada correctamente";
                                            }
                                            parentSatRequest.CodEstatus = "5000";

                                            parentSatRequest.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado;
                                            projectSatRequestBAL.Save(parentSatRequest);
                                            // The control record is deleted only after the
                                            // finalized parent has been saved.
                                            DeleteBal.EliminarRegistro(parentSatRequest.IdSolicitud);
                                        }
                                    }
                                }
                            }

                            // The list is reloaded so the Finalizado updates made above are taken
                            // into account.
                            satRequests = projectSatRequestBAL.GetAllSATRequestsByIDRequest(rescheduledUserRequest.IdInterno);
                            // The Any() guard matters because an empty list would otherwise pass
                            // the count comparison and complete a user request that has no SAT
                            // requests.
                            if (satRequests.Any() && satRequests.Count == satRequests.Where(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado).Count())
                            {
                                //Obtener la peticion de usuario y finalizarla
                                CLS_SolicitudUsuario_Info localClonedRescheduledUserRequest = projectUserRequestBAL.GetEntityObjectByIdInterno(rescheduledUserRequest.IdInterno);
                                CLS_SolicitudUsuario_Info centralClonedRescheduledUserRequest = CentralUserRequestBAL.GetEntityObjectByIdInterno(rescheduledUserRequest.IdInterno);
                                centralClonedRescheduledUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                                localClonedRescheduledUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                                CentralUserRequestBAL.Save(centralClonedRescheduledUserRequest);
                                projectUserRequestBAL.Save(localClonedRescheduledUserRequest);
                                CentralUserRequestBAL.SaveSolicitudUsuario(centralClonedRescheduledUserRequest);

                                ScheduledDocumentLogBAL.SaveLog(rescheduledUserRequest, eLogType.Information, "Ejecutando documento programado reagendado", string.Format("La solicitud de {0} se ha completado mediante cuadres diarios {1}", localClonedRescheduledUserRequest.TipoComprobante, mode));
                            }
                            else
                            {
                                //Validar si hay solicitudes SAT fallidas para crear una nueva peticion de usuario
                                List<CLS_SolicitudInfo> leftSatRequests = satRequests.FindAll(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Descartada);
                                satRequests.ForEach(x =>
                                {
                                    if (!leftSatRequests.Contains(x) && errorCodesToReschedule.Contains(x.CodEstatus))
                                    {
                                        leftSatRequests.Add(x);
                                    }
                                });

                                // The new user request is built from scratch instead of cloned. It
                                // starts as Procesando with every check flag already true, and its
                                // ParentUserRequest points at the original so
                                // CompleteParentRequest can find it.
                                if (leftSatRequests.Any())
                                {
                                    //Generar nueva peticion de usuario
                                    CLS_SolicitudUsuario_Info newUserRequest = new CLS_SolicitudUsuario_Info
                                    {
                                        IdInterno = Guid.NewGuid().ToString(),
                                        ParentUserRequest = rescheduledUserRequest.IdInterno,
                                        Fecha = Funciones.GetDateTimeNow(),
                                        FechaInicial = rescheduledUserRequest.FechaInicial,
                                        FechaFinal = rescheduledUserRequest.FechaFinal,
                                        TipoComprobante = rescheduledUserRequest.TipoComprobante,
                                        IdProject = rescheduledUserRequest.IdProject,
                                        NombreProyecto = rescheduledUserRequest.NombreProyecto,
                                        EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando,
                                        ModoEnvio = CLS_SolicitudUsuario_Info.Modo_Envio.AuditaNetService,
                                        TipoSolicitud = "CFDI",
                                        Metadatos = true,
                                        CFDI = true,
                                        CheckMetadatos = true,
                                        CheckCFDI = true,
                                        CheckSolicitudesSAT = true,
                                        DownloadedMetadata = true,
                                        IsScheduled = true,
                                        IsRescheduled = true,
                                        ScheduledDocumentID = document.Id,
                                        TotalComprobantes = rescheduledUserRequest.TotalComprobantes
                                    };

                                    // The new user request is saved to both stores before its SAT
                                    // requests are created, so they can refer to its IdInterno.
                                    CentralUserRequestBAL.Save(newUserRequest);
                                    projectUserRequestBAL.Save(newUserRequest);

                                    // Each remaining failure gets a new Nueva CFDI request whose
                                    // Padre is the old request's IdSolicitud. Dates, RFCs and
                                    // import flags are copied; status code, message and division
                                    // level are not. The old requests are left unchanged.
                                    foreach (CLS_SolicitudInfo oldSatRequest in leftSatRequests)
                                    {
                                        //Generar sat requests
                                        CLS_SolicitudInfo newSatReques = new CLS_SolicitudInfo
                                        {
                                            IdSolicitudUsuario = newUserRequest.IdInterno,
                                            Padre = oldSatRequest.IdSolicitud,
                                            FechaSolicitud = Funciones.GetDateTimeNow(),
                                            FechaInicial = oldSatRequest.FechaInicial,
                                            FechaFinal = oldSatRequest.FechaFinal,
                                            RFCSolicitante = oldSatRequest.RFCSolicitante,
                                            RFCEmisor = oldSatRequest.RFCEmisor,
                                            RFCReceptor = oldSatRequest.RFCReceptor,
                                            EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Nueva,
                                            TipoSolicitud = "CFDI",
                                            ImportClients = oldSatRequest.ImportClients,
                                            ImportEmployes = oldSatRequest.ImportEmployes,
                                            ImportProducts = oldSatRequest.ImportProducts,
                                            ImportSuppliers = oldSatRequest.ImportSuppliers,
                                            ImportEmployesProduct = oldSatRequest.ImportEmployesProduct,
                                            ImportSuplierProduct = oldSatRequest.ImportSuplierProduct,
                                        };
                                        newSatReques.Id = projectSatRequestBAL.Save(newSatReques);
                                    }
                                    ScheduledDocumentLogBAL.SaveLog(rescheduledUserRequest, eLogType.Information, "Ejecutando documento programado reagendado", string.Format("Se ha generado una solicitud de {0} para completar el periodo faltante {1}", newUserRequest.TipoComprobante, mode));
                                }
                            }
                        }
                    }
                    // After every request of this company has been handled, the original
                    // document's user requests are reloaded. The company is finished only when
                    // none of them is Reagendada and all of them are Completado.
                    var userRequestsOfParentDocument = projectUserRequestBAL.GetUserRequestsBySheduledDocument(document.RescheduledDocumentId);
                    if (!userRequestsOfParentDocument.Any(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada))
                    {
                        if (userRequestsOfParentDocument.Count == userRequestsOfParentDocument.Where(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado).Count())
                        {
                            // One timestamp is shared by every date set in this block.
                            DateTime now = Funciones.GetDateTimeNow();
                            companyInfo.Status = eStatus.FINISHED;
                            // DateTime.MinValue means the date was never set. Existing start and
                            // end dates are kept.
                            if (companyInfo.StartDate == DateTime.MinValue)
                            {
                                companyInfo.StartDate = now;
                            }
                            if (companyInfo.EndDate == DateTime.MinValue)
                            {
                                companyInfo.EndDate = now;
                            }
                            // The follow-up document becomes FINISHED once every one of its
                            // companies is FINISHED.
                            if (document.Companies.Count == document.Companies.Where(x => x.Status == eStatus.FINISHED).Count())
                            {
                                document.Status = eStatus.FINISHED;
                            }

                            // The follow-up document is saved before its parent is loaded and
                            // updated.
                            StandardSchedulingDocumentBAL.SaveSchedulingDocument(document);
                            //Obtener y actualizar documento padre, y validar si se completa
                            if (document.RescheduledDocumentId > 0)
                            {
                                // The parent is the original document that was rescheduled into
                                // this one.
                                CLS_SchedulingDocument_Info parentDocument = StandardSchedulingDocumentBAL.GetScheduledDocument(document.RescheduledDocumentId);
                                // The parent's company entry is matched on projectPermission.Id,
                                // the project resolved from this company's CompanyId.
                                CLS_SchedulingCompanies_Info parentDocumentCompany = parentDocument.Companies.Find(x => x.CompanyId == projectPermission.Id);

                                // When the parent has no matching company, nothing is updated for
                                // it, but the parent's overall status is still recomputed and
                                // saved below.
                                if (parentDocumentCompany != null && parentDocumentCompany.Status != eStatus.FINISHED)
                                {
                                    parentDocumentCompany.Status = eStatus.FINISHED;
                                    if (parentDocumentCompany.EndDate == DateTime.MinValue)
                                    {
                                        parentDocumentCompany.EndDate = now;
                                    }
                                }

                                if (parentDocument.Companies.Count == parentDocument.Companies.Where(x => x.Status == eStatus.FINISHED).Count())
                                {
                                    parentDocument.Status = eStatus.FINISHED;
                                }
                                if (parentDocument.Status == eStatus.FINISHED)
                                {
                                    // The notification is sent only for a FINISHED parent, and it
                                    // runs before the parent is saved.
                                    StandardSchedulingDocumentBAL.NotificationsRescheduleNotExecuted(parentDocument.Id);
                                }

                                StandardSchedulingDocumentBAL.SaveSchedulingDocument(parentDocument);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The log key matches the one used by the Metadatos path.
                Funciones.Log("ProcessRescheduledCFDIUserRequest: " + ex.Message, string.Format("RescheduledDocument-{0}-{1}", document.Id, document.SchedulingKey));
            }
        }

        /// <summary>
        /// Genera reagendado de peticion de validacion
        /// </summary>
        /// <param name="document">Objeto en ejecución</param>
        public void ProcessRescheduledCheckUserRequest(CLS_SchedulingDocument_Info document)
        {
            try
            {
                // The company loop follows the same filtering as the Metadatos path.
                foreach (CLS_SchedulingCompanies_Info companyInfo in document.Companies)
                {
                    if (companyInfo.Status == eStatus.FINISHED)
                    {
                        continue;
                    }

                    Project projectPermission = Permissions.GetProjectById(companyInfo.CompanyId);
                    if (projectPermission is null)
                    {
                        continue;
                    }
                    CLS_SolicitudUsuario_BAL projectUserRequestBAL = new CLS_SolicitudUsuario_BAL(projectPermission.EbookConnectionString);
                    CLS_Solicitud_BAL projectSatRequestBAL = new CLS_Solicitud_BAL(projectPermission.EbookConnectionString);

                    // Only requests flagged IsACheck that are Detenido or Reagendada are taken.
                    // This path creates no SAT requests.
                    List<CLS_SolicitudUsuario_Info> rescheduledUserRequests = projectUserRequestBAL.GetUserRequestsBySheduledDocument(document.RescheduledDocumentId).FindAll(x => (x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido || x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada) && x.IsACheck);

                    if (!rescheduledUserRequests.Any())
                    {
                        continue;
                    }


                    foreach (CLS_SolicitudUsuario_Info rescheduledUserRequest in rescheduledUserRequests)
                    {
                        string mode = rescheduledUserRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";
                        // Each qualifying request is cloned with its check flags, progress, totals
                        // and message cleared, so the check starts again under this document.
                        CLS_SolicitudUsuario_Info cloneRescheduledUserRequest = CloneCheckUserRequest(rescheduledUserRequest, document.Id);
                        // The clone is saved to the central store, then the project store, then
                        // passed to SaveSolicitudUsuario on the central copy, the same order used
                        // in the Metadatos path.
                        CentralUserRequestBAL.Save(cloneRescheduledUserRequest);
                        projectUserRequestBAL.Save(cloneRescheduledUserRequest);
                        CentralUserRequestBAL.SaveSolicitudUsuario(cloneRescheduledUserRequest);
                        // The log message uses the original request's TipoComprobante, which the
                        // clone shares.
                        ScheduledDocumentLogBAL.SaveLog(rescheduledUserRequest, eLogType.Information, "Ejecutando documento programado reagendado", string.Format("Se ha generado una solicitud de {0} para completar el periodo faltante {1}", rescheduledUserRequest.TipoComprobante, mode));
                    }

                }
            }
            catch (Exception ex)
            {
                Funciones.Log("ProcessRescheduledCheckUserRequest: " + ex.Message, string.Format("RescheduledDocument-{0}-{1}", document.Id, document.SchedulingKey));
            }
        }

        /// <summary>
        /// Realiza validaciones integras para reagendar peticion
        /// </summary>
        /// <param name="userRequest">Peticion de usuario</param>
        /// <param name="changeUserRequestStatus">True para marcar la peticion como reagendada antes de reagendar el documento</param>
        /// <param name="message">Mensaje que describe el motivo del reagendado, vacío por defecto</param>
        /// <returns>Estatus del reagendado</returns>
        public eReschedulingStatus RescheduleUserRequest(CLS_SolicitudUsuario_Info userRequest, bool changeUserRequestStatus, string message = "")
        {
            // Any exception is logged with the request's Id, IdInterno and ScheduledDocumentID,
            // and returned as Error.
            try
            {
                // When true, the status write happens before the document checks. A request marked
                // here stays Reagendada even if ImpossibleToReschedule is returned below.
                if (changeUserRequestStatus)
                {
                    // An unknown project yields InvalidInformation before anything has been
                    // written.
                    Project projectPermissions = Permissions.GetProjectById(userRequest.IdProject);
                    if (projectPermissions is null)
                    {
                        return eReschedulingStatus.InvalidInformation;
                    }

                    CLS_SolicitudUsuario_BAL centralUserRequestBAL = new CLS_SolicitudUsuario_BAL("");
                    CLS_SolicitudUsuario_BAL localUserRequestBAL = new CLS_SolicitudUsuario_BAL(projectPermissions.EbookConnectionString);

                    // Fresh copies are loaded from each store by IdInterno. The userRequest
                    // argument itself is not modified.
                    CLS_SolicitudUsuario_Info centralUserRequestInfo = centralUserRequestBAL.GetEntityObjectByIdInterno(userRequest.IdInterno);
                    CLS_SolicitudUsuario_Info localUserRequestInfo = localUserRequestBAL.GetEntityObjectByIdInterno(userRequest.IdInterno);


                    centralUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada;
                    localUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada;

                    // An empty or whitespace message keeps the stored Mensaje.
                    if (!string.IsNullOrWhiteSpace(message))
                    {
                        centralUserRequestInfo.Mensaje = message;
                        localUserRequestInfo.Mensaje = message;
                    }

                    centralUserRequestBAL.Save(centralUserRequestInfo);
                    localUserRequestBAL.Save(localUserRequestInfo);
                    centralUserRequestBAL.SaveSolicitudUsuario(centralUserRequestInfo);
                }

                string mode = userRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";

                bool allRequestsRescheduled = false;

                // The document loaded here is the one that created the user request.
                var scheduledDocumebt = StandardSchedulingDocumentBAL.GetScheduledDocument(userRequest.ScheduledDocumentID);

                // A document that is itself a reschedule (RescheduledDocumentId > 0), or is
                // processed as HISTORICO, is never rescheduled again. This limits rescheduling to
                // one level.
                if (scheduledDocumebt.RescheduledDocumentId > 0 || scheduledDocumebt.ProcessAs == SATProcessCore.EntityObjects.Enums.DownloadCenter.eProcessAs.HISTORICO)
                {
                    return eReschedulingStatus.ImpossibleToReschedule;
                }

                // allRequestsRescheduled ends true only when, for every company checked, each user
                // request is Completado or Reagendada. The first company that fails stops the loop
                // with false. Example: 5 requests with 3 Completado, 1 Reagendada and 1 Procesando
                // gives 5 != 4, so false.
                foreach (CLS_SchedulingCompanies_Info companyInfo in scheduledDocumebt.Companies)
                {
                    Project projectPermissions = Permissions.GetProjectById(companyInfo.CompanyId);
                    if (projectPermissions is null)
                    {
                        // Companies without a project are skipped. If none resolves, the flag
                        // stays false.
                        continue;
                    }

                    CLS_SolicitudUsuario_BAL projectReschedulingBAL = new CLS_SolicitudUsuario_BAL(projectPermissions.EbookConnectionString);
                    List<CLS_SolicitudUsuario_Info> userRequestsFromSchedulingDocument = projectReschedulingBAL.GetUserRequestsBySheduledDocument(scheduledDocumebt.Id);
                    int totalUserRequests = userRequestsFromSchedulingDocument.Count;

                    int completedRequests = userRequestsFromSchedulingDocument.Where(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado).Count();
                    int rescheduledRequests = userRequestsFromSchedulingDocument.Where(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada).Count();
                    // A company with no user requests gives 0 == 0 and counts as fully
                    // rescheduled.
                    allRequestsRescheduled = totalUserRequests == completedRequests + rescheduledRequests;
                    if (!allRequestsRescheduled)
                    {
                        break;
                    }
                }

                // The new execution date is the document's ExecutionDate plus one day. Example:
                // ExecutionDate of the 10th at 02:00 gives the 11th at 02:00. The project and the
                // all-rescheduled flag are passed to the scheduling layer along with it.
                StandardSchedulingDocumentBAL.RescheduleDownload(userRequest.ScheduledDocumentID, scheduledDocumebt.ExecutionDate.AddDays(1), userRequest.IdProject, allRequestsRescheduled);

                ScheduledDocumentLogBAL.SaveLog(userRequest, eLogType.Warning, "Reagendando documento programado", string.Format("La solicitud de {0} se ha reagendado {1}", userRequest.TipoComprobante, mode));

                // Done is returned once the reschedule call and the warning log have both
                // succeeded.
                return eReschedulingStatus.Done;
            }
            catch (Exception ex)
            {
                Funciones.Log("RescheduleUserRequest: " + ex.Message, string.Format("RescheduleUserRequest-{0}-{1}-{2}", userRequest.Id, userRequest.IdInterno, userRequest.ScheduledDocumentID));
                return eReschedulingStatus.Error;
            }
        }

        /// <summary>
        /// Marca la solicitud padre como completada cuando se usa checkbox de validar
        /// o se pasa como completada ya que las solicitudes SAT en el webservice son por 24h
        /// </summary>
        /// <param name="userRequest">Solicitud completada</param>
        public void CompleteParentRequest(CLS_SolicitudUsuario_Info userRequest)
        {
            // Exceptions are only logged, so the caller gets no signal that the parent was left
            // unchanged.
            try
            {
                SATProcessCore.EntityObjects.Permissions.Project projectPermissions = Permissions.GetProjectById(userRequest.IdProject);
                if (projectPermissions is null)
                {
                    // An unknown project returns silently.
                    return;
                }
                string mode = userRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";



                CLS_SolicitudUsuario_BAL centralUserRequestBAL = new CLS_SolicitudUsuario_BAL("");
                CLS_SolicitudUsuario_BAL localUserRequestBAL = new CLS_SolicitudUsuario_BAL(projectPermissions.EbookConnectionString);
                // The parent is found through ParentUserRequest, which every cloned or generated
                // rescheduled request receives in this class.
                CLS_SolicitudUsuario_Info centralParentUserRequestInfo = centralUserRequestBAL.GetEntityObjectByIdInterno(userRequest.ParentUserRequest);
                CLS_SolicitudUsuario_Info localParentUserRequestInfo = localUserRequestBAL.GetEntityObjectByIdInterno(userRequest.ParentUserRequest);

                // The update happens only when both copies exist and neither is already
                // Completado, so repeated calls do not overwrite a finished parent.
                if (centralParentUserRequestInfo != null && localParentUserRequestInfo != null
                    && centralParentUserRequestInfo.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado
                    && localParentUserRequestInfo.EstatusSolicitud != CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)
                {
                    centralParentUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                    localParentUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                    // The child's progress fields and totals are copied onto both parent copies.
                    // The message records the child's IdInterno.
                    centralParentUserRequestInfo.CheckMetadatos = userRequest.CheckMetadatos;
                    centralParentUserRequestInfo.CheckSolicitudesSAT = userRequest.CheckSolicitudesSAT;
                    centralParentUserRequestInfo.CheckCFDI = userRequest.CheckCFDI;
                    centralParentUserRequestInfo.DownloadedMetadata = userRequest.DownloadedMetadata;
                    centralParentUserRequestInfo.PorcentajeDescarga = userRequest.PorcentajeDescarga;
                    centralParentUserRequestInfo.TotalComprobantes = userRequest.TotalComprobantes;
                    centralParentUserRequestInfo.Mensaje = "Se completo mediante la solicitud [" + userRequest.IdInterno + "]";
                    localParentUserRequestInfo.CheckMetadatos = userRequest.CheckMetadatos;
                    localParentUserRequestInfo.CheckSolicitudesSAT = userRequest.CheckSolicitudesSAT;
                    localParentUserRequestInfo.CheckCFDI = userRequest.CheckCFDI;
                    localParentUserRequestInfo.DownloadedMetadata = userRequest.DownloadedMetadata;
                    localParentUserRequestInfo.PorcentajeDescarga = userRequest.PorcentajeDescarga;
                    localParentUserRequestInfo.TotalComprobantes = userRequest.TotalComprobantes;
                    localParentUserRequestInfo.Mensaje = "Se completo mediante la solicitud [" + userRequest.IdInterno + "]";

                    // Central saves go through the local central BAL and the CentralUserRequestBAL
                    // field; both use the empty connection string.
                    centralUserRequestBAL.Save(centralParentUserRequestInfo);
                    localUserRequestBAL.Save(localParentUserRequestInfo);
                    CentralUserRequestBAL.SaveSolicitudUsuario(centralParentUserRequestInfo);

                    // A log entry is written only when the parent was actually updated.
                    ScheduledDocumentLogBAL.SaveLog(userRequest, eLogType.Information, "Completando documento programado reagendado", string.Format("Solicitud de {0} reagendada completada correctamente {1}", userRequest.TipoComprobante, mode));
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("CompleteParentRequest: " + ex.Message, string.Format("RescheduleUserRequest-{0}-{1}-{2}", userRequest.Id, userRequest.IdInterno, userRequest.ScheduledDocumentID));
            }
        }

        /// <summary>
        /// Clones the user request as a new record: Id 0, a new guid, a parent link, the new
        /// document id, IsRescheduled and EnEspera. Every other field, including check flags and
        /// progress, is carried over. Any failure is rethrown with the method name as a prefix.
        /// </summary>
        private CLS_SolicitudUsuario_Info CloneUserRequest(CLS_SolicitudUsuario_Info userRequestToClone, int documentId)
        {
            try
            {
                CLS_SolicitudUsuario_Info newUserRequest = new CLS_SolicitudUsuario_Info();
                CLS_SolicitudUsuario_Info auxUserRequest = userRequestToClone.Clone() as CLS_SolicitudUsuario_Info;
                auxUserRequest.Id = 0;
                auxUserRequest.IdInterno = System.Guid.NewGuid().ToString();
                auxUserRequest.ParentUserRequest = userRequestToClone.IdInterno;
                auxUserRequest.ScheduledDocumentID = documentId;
                auxUserRequest.IsRescheduled = true;
                auxUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
                auxUserRequest.Fecha = Funciones.GetDateTimeNow();
                return auxUserRequest;
            }
            catch (Exception ex)
            {
                throw new Exception("CloneUserRequest: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Same as CloneUserRequest, but the check flags, DownloadedMetadata, PorcentajeDescarga,
        /// TotalComprobantes and Mensaje are also cleared, so the clone starts with no progress.
        /// </summary>
        private CLS_SolicitudUsuario_Info CloneCheckUserRequest(CLS_SolicitudUsuario_Info userRequestToClone, int documentId)
        {
            try
            {
                CLS_SolicitudUsuario_Info newUserRequest = new CLS_SolicitudUsuario_Info();
                CLS_SolicitudUsuario_Info auxUserRequest = userRequestToClone.Clone() as CLS_SolicitudUsuario_Info;
                auxUserRequest.Id = 0;
                auxUserRequest.IdInterno = System.Guid.NewGuid().ToString();
                auxUserRequest.ParentUserRequest = userRequestToClone.IdInterno;
                auxUserRequest.ScheduledDocumentID = documentId;
                auxUserRequest.IsRescheduled = true;
                auxUserRequest.CheckMetadatos = false;
                auxUserRequest.CheckCFDI = false;
                auxUserRequest.CheckSolicitudesSAT = false;
                auxUserRequest.DownloadedMetadata = false;
                auxUserRequest.PorcentajeDescarga = 0;
                auxUserRequest.TotalComprobantes = 0;
                auxUserRequest.Mensaje = string.Empty;
                auxUserRequest.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera;
                auxUserRequest.Fecha = Funciones.GetDateTimeNow();
                return auxUserRequest;
            }
            catch (Exception ex)
            {
                throw new Exception("CloneCheckUserRequest: " + ex.Message, ex);
            }
        }
        /// <summary>
        /// Clones a SAT request as a new Nueva record under the given user request. Padre is the
        /// source's IdSolicitud, IdSolicitud starts empty, and division level, verification count
        /// and CFDI count are zeroed along with code and message.
        /// </summary>
        private CLS_SolicitudInfo CloneSATRequest(CLS_SolicitudInfo satRequestToClone, string userRequestGuid)
        {
            try
            {
                CLS_SolicitudInfo newSatRequest = new CLS_SolicitudInfo();
                CLS_SolicitudInfo auxSatRequest = satRequestToClone.Clone() as CLS_SolicitudInfo;
                auxSatRequest.Id = 0;
                auxSatRequest.IdSolicitud = string.Empty;
                auxSatRequest.Padre = satRequestToClone.IdSolicitud;
                auxSatRequest.NivelDivision = 0;
                auxSatRequest.NumVerificaciones = 0;
                auxSatRequest.IdSolicitudUsuario = userRequestGuid;
                auxSatRequest.FechaSolicitud = Funciones.GetDateTimeNow();
                auxSatRequest.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Nueva;
                auxSatRequest.CodEstatus = string.Empty;
                auxSatRequest.Mensaje = string.Empty;
                auxSatRequest.NumeroCFDIs = 0;
                return auxSatRequest;
            }
            catch (Exception ex)
            {
                throw new Exception("CloneSATRequest: " + ex.Message, ex);
            }
        }
    }
}
