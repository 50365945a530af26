/*
 * Runs one user request through metadata download and keeps its central and project copies in
 * step: both are marked Procesando, SAT requests are generated, expired ones are fetched by web
 * scraping, and when every SAT request of the user request is Finalizado both copies become
 * Completado. Any failure goes to one catch that either stops the request or asks for a
 * reschedule. Resource verification event handlers update the shared flags _bCheckAllTasks,
 * ActiveSatWS, ActiveSatWebsite and EverythingIsOK and send a notification when checks fail.
 * Helpers clone a user request, copy progress fields between copies, and close CFDI sub-requests
 * that have no missing UUIDs.
 */
#pragma warning disable CS0168
#region NameSpaces
using System;
using System.Collections.Generic;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer;
using CLS_Notifications_BAL = SATProcessCore.BusinessLayer.CLS_Notifications_BAL;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATDownloaderCore;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.BusinessLayer.SystemResources;
using SATProcessCore.BusinessLayer.WebScraping;
using SATProcessCore.BusinessLayer.WebService;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.Global;
using ESolicitudSAT = SATProcessCore.EntityObjects.Enums.SolicitudSAT;
#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        #region Private Methods

        /// <summary>
        /// Read the database to check the user requests and its associated SAT requests to decide if the columns DownloadType and DownloadedMetadata needs to be modified
        /// </summary>
        private void DownloadMetadata(CLS_SolicitudUsuario_Info userRequest, ProjectSettings projectSettings)
        {
            // The central and project BALs hold two copies of the same user request, keyed by
            // IdInterno; every status change below is applied and saved to both.
            CLS_SolicitudUsuario_BAL userRequestBAL = projectSettings.CentralSolicitudUsuario_BAL;
            CLS_SolicitudUsuario_BAL projectUserRequestBAL = projectSettings.ProjectSolicitudUsuario_BAL;
            CLS_Solicitud_BAL satRequestBAL = projectSettings.Solicitud_BAL;
            // Created outside the try so the catch block can use the same helper to reload the
            // scheduled document.
            CLS_StandardSchedulingDocument schedulingDocumentNoAsync = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""), new CLS_SchedulingCompanies_BAL(""), "");
            // Label appended to every log message so the log shows which download channel the user
            // request uses.
            string downloadTypeLog = userRequest.ByWebScraping ? "[Web Scraping]" : "[Web Service]";

            try
            {
                var userRequestCentrals = userRequestBAL.GetEntityObjectByIdInterno(userRequest.IdInterno);
                var userProjectCentrals = projectUserRequestBAL.GetEntityObjectByIdInterno(userRequest.IdInterno);
                CLS_SchedulingDocument_Info scheduledDocument = schedulingDocumentNoAsync.GetScheduledDocument(userRequest.ScheduledDocumentID);
                // Procesando is saved before any SAT request is generated, so the status is
                // persisted even if a later step throws; the catch then replaces it with Detenido
                // or hands the request to rescheduling.
                userRequestCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                userProjectCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                userRequestBAL.Save(userRequestCentrals);
                projectUserRequestBAL.Save(userProjectCentrals);
                SaveLog(userRequest, eLogType.Information, "Procesando Solicitud", $"La solicitud de {userRequest.TipoComprobante} se ha iniciado {downloadTypeLog}", true);

                CLS_MetadataProcesses_BAL metadata_bal = new CLS_MetadataProcesses_BAL(projectSettings.EbookConnectionString, "");
                // True for every ProcessAs value except HISTORICO, and passed straight to
                // ProcessMetadataUserRequest.
                bool ignoreRequetedTechanicalAccount = scheduledDocument.ProcessAs != eProcessAs.HISTORICO;
                List<CLS_SolicitudInfo> satRequests = metadata_bal.ProcessMetadataUserRequest(userRequest, ignoreRequetedTechanicalAccount);

                // An empty result is treated as a failure: the throw lands in the outer catch,
                // which stops or reschedules the request. The extra error log is written only when
                // the scheduled document is a reschedule (RescheduledDocumentId > 0).
                if (!satRequests.Any())
                {
                    if (scheduledDocument.RescheduledDocumentId > 0)
                    {
                        SaveLog(userRequest, eLogType.Error, "Procesando Reagenda", $"La solicitud de {userRequest.TipoComprobante} no genero ninguna solicitud SAT {downloadTypeLog}", false);
                    }
                    throw new Exception("La solicitud no genero ninguna solicitud SAT");
                }

                // Holds only counts imported by web scraping in this call; it replaces the stored
                // total at the end whenever any expired request was found.
                int numberOfMetadata = 0;

                // Vencida requests are not waited on; each one is downloaded here directly through
                // web scraping.
                bool hasExpiredSATRequests = satRequests.Any(x => x.EstatusAuditaNET == ESolicitudSAT.Status.Vencida);
                if (hasExpiredSATRequests)
                {
                    CLS_PhpWebScraping_BAL webScrapingBAL = new CLS_PhpWebScraping_BAL(projectSettings.ProjectId, projectSettings.EbookConnectionString, "");
                    CLS_SatCfdiDiario_BAL satCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL(projectSettings.EbookConnectionString);

                    List<CLS_SolicitudInfo> expiredSatRequests = satRequests.FindAll(x => x.EstatusAuditaNET == ESolicitudSAT.Status.Vencida);
                    // The inner try/catch handles each expired request on its own, so one failure
                    // marks only that request and the loop goes on with the rest.
                    foreach (CLS_SolicitudInfo expiredSatRequest in expiredSatRequests)
                    {
                        try
                        {
                            // The imported count is added before the over-500 check, so it stays
                            // in numberOfMetadata even when that check then marks the request
                            // Detenido.
                            int importedMetadata = webScrapingBAL.DownloadAndImportMetadata(expiredSatRequest.FechaInicial, expiredSatRequest.FechaFinal, expiredSatRequest.InvoiceType, false);
                            numberOfMetadata += importedMetadata;

                            // Daily rows for the same date range and invoice type are read back;
                            // if any of them has MasQuinientos set, the throw sends this request
                            // to the inner catch.
                            List<CLS_SatCfdiDiarioInfo> satCfdiDiarios =
                                            satCfdiDiarioBAL
                                            .GetEntityObjectByRankType(expiredSatRequest.FechaInicial, expiredSatRequest.FechaFinal,
                                                                       (int)expiredSatRequest.InvoiceType);
                            bool hasMoreThan500 = satCfdiDiarios.Any(x => x.MasQuinientos);

                            if (hasMoreThan500)
                            {
                                throw new Exception("Se detectaron más de 500 comprobantes en mismo segundo");
                            }

                            // Success path: the request becomes Finalizado, is flagged as done by
                            // web scraping, and its NumeroCFDIs is the count just imported.
                            expiredSatRequest.CodEstatus = "5000";
                            expiredSatRequest.EstatusAuditaNET = ESolicitudSAT.Status.Finalizado;
                            expiredSatRequest.Mensaje = "Solicitud Finalizada";
                            expiredSatRequest.ByWebScraping = true;
                            expiredSatRequest.NumeroCFDIs = importedMetadata;
                        }
                        catch (Exception ex)
                        {
                            // Failure path: the request becomes Detenido with the exception text
                            // as its message, and NumeroCFDIs is set to -2.
                            expiredSatRequest.CodEstatus = "999";
                            expiredSatRequest.EstatusAuditaNET = ESolicitudSAT.Status.Detenido;
                            expiredSatRequest.Mensaje = ex.Message;

                            expiredSatRequest.NumeroCFDIs = -2;
                        }
                        finally
                        {
                            // Runs after either path, so every expired request is saved whatever
                            // its outcome, and the Id returned by Save is written back onto it.
                            expiredSatRequest.Id = satRequestBAL.Save(expiredSatRequest);
                        }
                    }
                }

                // This information log is written only for rescheduled documents that had expired
                // requests to scrape.
                if (scheduledDocument.RescheduledDocumentId > 0 && hasExpiredSATRequests)
                {
                    SaveLog(userRequest, eLogType.Information, "Procesando Reagenda", $"La solicitud de {userRequest.TipoComprobante} se descargo mediante Web Scraping {downloadTypeLog}", false);
                }

                // One Detenido request is enough to stop the user request. That includes requests
                // stopped in the scraping loop above.
                bool isStoppedRequestToWorry = satRequests.Any(x => x.EstatusAuditaNET == ESolicitudSAT.Status.Detenido);

                if (isStoppedRequestToWorry)
                {
                    string globalMessage = string.Empty;
                    // The message gathers every SAT request, not only the stopped ones, as "code -
                    // message" followed by a blank line.
                    satRequests.ForEach(x => { globalMessage += x.CodEstatus + " - " + x.Mensaje + "\n\n"; });
                    SaveLog(userRequest, eLogType.Error, "Deteniendo Solicitud", string.IsNullOrWhiteSpace(globalMessage) ? (satRequests.FirstOrDefault()?.Mensaje ?? string.Empty) : globalMessage, false);

                    if (!string.IsNullOrWhiteSpace(globalMessage))
                    {
                        // Throwing passes the combined message to the outer catch, which uses it
                        // as the stop or reschedule reason.
                        throw new Exception(globalMessage);
                    }
                }

                // Completion is judged from all SAT requests stored for this IdInterno, not only
                // those returned above. If any of them is not Finalizado, the method ends here and
                // both copies stay Procesando.
                var allSatRequests = satRequestBAL.GetSolicitudesSATByIdUsuario(userRequest.IdInterno);
                var requestComplete = allSatRequests.FindAll(x => x.EstatusAuditaNET == ESolicitudSAT.Status.Finalizado);
                if (requestComplete.Count == allSatRequests.Count)
                {
                    // Sets the message only when the stored SAT requests hold zero CFDIs in total;
                    // the status still moves to Completado.
                    if (allSatRequests.Sum(x => x.NumeroCFDIs) == 0)
                    {
                        userRequestCentrals.Mensaje = "No hay metadatos para descargar";
                        userProjectCentrals.Mensaje = "No hay metadatos para descargar";
                    }

                    userRequestCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                    userRequestCentrals.PorcentajeDescarga = 100;
                    userRequestCentrals.CheckMetadatos = true;
                    userRequestCentrals.DownloadedMetadata = true;
                    // When expired requests were scraped in this call, the total counts only those
                    // imports. For example, one request finalized earlier with 40 CFDIs plus one
                    // expired request scraped with 10 gives TotalComprobantes = 10, not 50.
                    userRequestCentrals.TotalComprobantes = hasExpiredSATRequests ? numberOfMetadata : allSatRequests.Sum(x => x.NumeroCFDIs);

                    userProjectCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                    userProjectCentrals.PorcentajeDescarga = 100;
                    userProjectCentrals.CheckMetadatos = true;
                    userProjectCentrals.DownloadedMetadata = true;
                    userProjectCentrals.TotalComprobantes = hasExpiredSATRequests ? numberOfMetadata : allSatRequests.Sum(x => x.NumeroCFDIs);

                    // Both copies are saved only after all their fields are set, so neither is
                    // stored as Completado with stale totals.
                    userRequestBAL.Save(userRequestCentrals);
                    projectUserRequestBAL.Save(userProjectCentrals);

                    SaveLog(userRequest, eLogType.Information, "Procesando Solicitud", $"La solicitud de {userRequest.TipoComprobante} se ha completado {downloadTypeLog}", true);
                    // If the request is for a recurrent SAT request we need to fulfill the parent
                    if (!string.IsNullOrWhiteSpace(userRequestCentrals.ParentUserRequest))
                    {
                        CompleteParentRequest(userRequestCentrals);
                    }

                    // Runs only on the completed path, after both copies are saved, and receives
                    // the updated central copy.
                    ValidateHistoricalUserRequests(projectSettings, scheduledDocument, userRequestCentrals);
                }
            }
            catch (Exception ex)
            {
                // The log key joins Id, IdInterno and ScheduledDocumentID, so each user request's
                // failures go to their own entry.
                Funciones.Log("DownloadMetadata: " + ex.Message, $"DownloadMetadata-{userRequest.Id}-{userRequest.IdInterno}-{userRequest.ScheduledDocumentID}");
                // Reloaded because the try-block variables are out of scope here; if one of these
                // loads throws, that exception leaves the method.
                CLS_SchedulingDocument_Info scheduledDocument = schedulingDocumentNoAsync.GetScheduledDocument(userRequest.ScheduledDocumentID);
                var userRequestCentrals = userRequestBAL.GetEntityObjectByIdInterno(userRequest.IdInterno);
                var userProjectCentrals = projectUserRequestBAL.GetEntityObjectByIdInterno(userRequest.IdInterno);
                //Try reschedule the request. If it is not possible there is nothing we can do
                if (scheduledDocument.ProcessAs == eProcessAs.HISTORICO)
                {
                    userRequestCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    userProjectCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    userRequestCentrals.Mensaje = ex.Message;
                    userProjectCentrals.Mensaje = ex.Message;
                    userRequestBAL.Save(userRequestCentrals);
                    projectUserRequestBAL.Save(userProjectCentrals);
                }
                else if (RescheduleUserRequest(userRequest, true, ex.Message) == eReschedulingStatus.ImpossibleToReschedule)
                {
                    userRequestCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    userProjectCentrals.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                    userRequestCentrals.Mensaje = ex.Message;
                    userProjectCentrals.Mensaje = ex.Message;
                    userRequestBAL.Save(userRequestCentrals);
                    projectUserRequestBAL.Save(userProjectCentrals);
                }
            }
        }

        private void Verify_OnResourcesVerificationSuccess(object sender, List<CLS_VerifyResources.ResourceInfo> e)
        {
            // A successful verification lets the task check run again.
            _bCheckAllTasks = true;
        }

        private void Verify_OnResourcesVerificationError(object sender, List<CLS_VerifyResources.ResourceInfo> e)
        {
            try
            {
                // The flag is cleared first; the only path that sets it back to true is a failure
                // of the SAT web service alone.
                _bCheckAllTasks = false;

                // A null or empty list sends no notification and leaves the flag false.
                if (e != null)
                    if (e.Count > 0)
                    {
                        CLS_Notifications_BAL notifications_BAL = new CLS_Notifications_BAL();
                        // The notification process is started before the message is built, and the
                        // finally block always ends it, even if building the message throws.
                        CLS_StartProcess_Info startProcess = notifications_BAL.StartProcess();
                        CLS_ResultadoProceso_Info resultadoProceso = new CLS_ResultadoProceso_Info(eNotificationProcess.SATPROCESS_RESOURCES_VERIFICATION.ToString());

                        try
                        {
                            System.Text.StringBuilder sb = new System.Text.StringBuilder();
                            foreach (CLS_VerifyResources.ResourceInfo ri in e)
                            {
                                // Failing resources are joined into one comma-separated sentence.
                                if (sb.Length > 0)
                                {
                                    sb.Append(", ");
                                }

                                switch (ri.Resource)
                                {
                                    case CLS_VerifyResources.eResources.INTERNET:
                                        sb.Append("Sin conexión a internet");
                                        break;
                                    case CLS_VerifyResources.eResources.DATABASE:
                                        sb.Append("Sin conexión con la base de datos");
                                        break;
                                    case CLS_VerifyResources.eResources.DISKSPACE:
                                        sb.Append("Espacio insuficiente en disco");
                                        break;
                                    case CLS_VerifyResources.eResources.FOLDER_PERMISSIONS:
                                        // The message includes the application's base directory so
                                        // the folder lacking permissions is named.
                                        sb.AppendFormat("No hay permiso de lectura/escritura en carpeta ({0})", AppDomain.CurrentDomain.BaseDirectory);
                                        break;
                                    case CLS_VerifyResources.eResources.WEB_SERVICES:
                                        sb.Append("Sin conexión con WebService de LORVAVEX");
                                        break;
                                    case CLS_VerifyResources.eResources.RAM_USAGE:
                                        sb.Append("Memoria (RAM) insuficiente");
                                        break;
                                    case CLS_VerifyResources.eResources.CPU_USAGE:
                                        sb.Append("Alto porcentaje de consumo de CPU");
                                        break;
                                    case CLS_VerifyResources.eResources.WEB_SERVICES_SAT:
                                        sb.Append("Sin conexión con WS del SAT");
                                        // Only this case and PORTAL_SAT change availability flags;
                                        // every other resource only adds text.
                                        ActiveSatWS = false;
                                        break;
                                    case CLS_VerifyResources.eResources.PORTAL_SAT:
                                        sb.Append("Sin conexión con el SAT");
                                        ActiveSatWebsite = false;
                                        break;
                                }
                            }

                            // Neither flag is set back to true here, so a channel marked down
                            // stays down until the status handler reports it again. For example,
                            // if only WEB_SERVICES_SAT fails while ActiveSatWebsite is true,
                            // EverythingIsOK stays true.
                            EverythingIsOK = ActiveSatWS || ActiveSatWebsite;

                            // The service keeps running only when exactly one resource fails and
                            // it is WEB_SERVICES_SAT. Two failures that include it still give the
                            // stopped message and leave _bCheckAllTasks false.
                            if (e.Count == 1)
                            {
                                if (e.Exists(x => x.Resource == CLS_VerifyResources.eResources.WEB_SERVICES_SAT))
                                {
                                    sb.Insert(0, "El servicio de descargas podría verse afectado por los siguientes conflictos: ");
                                    sb.Append("El servicio sigue funcionando con otros métodos de descarga. ");
                                    resultadoProceso.Data0 = "Servicio de descargas funcionando solo con webscrapping";
                                    _bCheckAllTasks = true;
                                }
                                else
                                {
                                    sb.Insert(0, "El servicio de descargas se ha detenido a causa de los siguientes conflictos: ");
                                    sb.Append(".");
                                    resultadoProceso.Data0 = "Servicio de descargas detenido";
                                }
                            }
                            else
                            {
                                sb.Insert(0, "El servicio de descargas se ha detenido a causa de los siguientes conflictos: ");
                                sb.Append(".");
                                resultadoProceso.Data0 = "Servicio de descargas detenido";
                            }

                            resultadoProceso.Description = "Verificación de recursos";
                            resultadoProceso.Data1 = sb.ToString();
                            // Set to true on every branch, including those that report the service
                            // as stopped.
                            resultadoProceso.SuccessExecution = true;

                            Funciones.Log(sb.ToString(), "VerifyResources");
                        }
                        finally
                        {
                            notifications_BAL.EndProcess(startProcess, resultadoProceso);
                        }
                    }

            }
            catch (Exception ex)
            {
                // Exceptions are only written to the console, so the event source never sees them.
                Console.WriteLine("Verify_OnResourcesVerificationError: {0}", ex.Message);
            }
        }

        private void Verify_OnResourcesVerificationStatus(object sender, List<CLS_VerifyResources.ResourceInfo> e)
        {
            try
            {
                CLS_Resources_BAL resources_BAL = new CLS_Resources_BAL();
                // The full status list is saved to a file before any flag is read from it.
                resources_BAL.SaveFile(e);

                // Each flag changes only when its resource is in the list and Success has a value;
                // a missing entry or a null Success keeps the previous value.
                CLS_VerifyResources.ResourceInfo wssat = e.Find(x => x.Resource == CLS_VerifyResources.eResources.WEB_SERVICES_SAT);
                if (wssat != null)
                {
                    if (wssat.Success != null)
                    {
                        ActiveSatWS = wssat.Success.Value;
                    }
                }

                CLS_VerifyResources.ResourceInfo satpp = e.Find(x => x.Resource == CLS_VerifyResources.eResources.PORTAL_SAT);
                if (satpp != null)
                {
                    if (satpp.Success != null)
                    {
                        ActiveSatWebsite = satpp.Success.Value;
                    }
                }

                // Recomputed from the two flags after each status report, so one reachable SAT
                // channel is enough.
                EverythingIsOK = ActiveSatWS || ActiveSatWebsite;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
            }
        }

        private CLS_SolicitudUsuario_Info RestoreUserRequest(CLS_SolicitudUsuario_Info userRequestToClone)
        {
            try
            {
                CLS_SolicitudUsuario_Info newUserRequest = new CLS_SolicitudUsuario_Info();
                // The instance made on the line above is replaced at once by the clone. If Clone
                // returns another type, the as cast yields null, the Id assignment throws, and the
                // catch wraps that error.
                newUserRequest = (userRequestToClone.Clone()) as CLS_SolicitudUsuario_Info;

                // Just to be sure
                newUserRequest.Id = 0;

                return newUserRequest;
            }
            catch (Exception ex)
            {
                // The method name is prefixed to the message and the original exception is kept as
                // the inner exception.
                throw new Exception("RestoreUserRequest: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Copies only the five check, status and percentage fields from the right request onto the
        /// wrong one; all other fields keep their values.
        /// </summary>
        private void CorrectUserRequest(CLS_SolicitudUsuario_Info wrongUserRequest,
                                        CLS_SolicitudUsuario_Info rightUserRequest,
                                        CLS_SolicitudUsuario_BAL userRequestBAL,
                                        bool sendToCentral)
        {
            wrongUserRequest.CheckMetadatos = rightUserRequest.CheckMetadatos;
            wrongUserRequest.CheckCFDI = rightUserRequest.CheckCFDI;
            wrongUserRequest.CheckSolicitudesSAT = rightUserRequest.CheckSolicitudesSAT;
            wrongUserRequest.EstatusSolicitud = rightUserRequest.EstatusSolicitud;
            wrongUserRequest.PorcentajeDescarga = rightUserRequest.PorcentajeDescarga;

            // The local save always runs; SaveSolicitudUsuario is also called only when
            // sendToCentral is true.
            userRequestBAL.Save(wrongUserRequest);

            if (sendToCentral)
            {
                userRequestBAL.SaveSolicitudUsuario(wrongUserRequest);
            }
        }

        /// <summary>
        /// Read the database and check if all the requests that are not finished contains 0 missing documents. If so, mark the subrequest as finished and report whether all of them are finished.
        /// </summary>
        private bool CompleteUserRequest(CLS_SolicitudUsuario_Info userRequest, ProjectSettings project)
        {
            CLS_MetadatosSAT_BAL metadatosBAL = new CLS_MetadatosSAT_BAL(project.EbookConnectionString);
            // Only requests whose type is CFDI, compared after ToUpper so case does not matter.
            List<CLS_SolicitudInfo> userRequests = project.Solicitud_BAL.GetRequestsInfoByIDRequest(userRequest.IdInterno).FindAll(x => x.TipoSolicitud.ToUpper() == "CFDI");
            // The statuses listed here are the unfinished ones that may be closed if no UUIDs are
            // missing.
            List<CLS_SolicitudInfo> userRequestsDivided = userRequests.FindAll(x =>
                x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Detenido ||
                x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Dividida ||
                x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Expirada ||
                x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.DescargaFallida ||
                x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.ExtraccionFallida ||
                x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.ImportacionFallida ||
                x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.ErrorInterno
                );

            // The -1 start value is overwritten for every item and is not read after the loop.
            int missingUUIDs = -1;
            foreach (var item in userRequestsDivided)
            {
                missingUUIDs = 0;
                // Emited requests are checked against emitted UUIDs; every other invoice type is
                // checked against received UUIDs.
                if (item.InvoiceType == SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited)
                {
                    missingUUIDs = metadatosBAL.GetMissingEmitedUUIDs(item.FechaInicial, item.FechaFinal, item.RFCSolicitante).Rows.Count;
                }
                else
                {
                    missingUUIDs = metadatosBAL.GetMissingReceivedUUIDs(item.FechaInicial, item.FechaFinal, item.RFCSolicitante).Rows.Count;
                }

                // A zero row count marks the sub-request Finalizado and saves it at once. For
                // example, three divided requests with 0, 2 and 0 missing rows lead to two saves.
                if (missingUUIDs == 0)
                {
                    item.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado;
                    project.Solicitud_BAL.Save(item);
                }
            }

            // Returns true only if there is at least one CFDI request, at least one unfinished
            // request was examined, and every CFDI request is now Finalizado. If there were no
            // unfinished requests, the result is false even when all are already Finalizado.
            if (userRequests.Any() && userRequestsDivided.Any())
            {
                // Counts finished requests over all CFDI requests, so requests already Finalizado
                // before this call count together with the ones finished here.
                return userRequests.Count == userRequests.Count(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado);
            }

            // Also reached when the user request has no CFDI requests at all.
            return false;
        }
        #endregion
    }
}
