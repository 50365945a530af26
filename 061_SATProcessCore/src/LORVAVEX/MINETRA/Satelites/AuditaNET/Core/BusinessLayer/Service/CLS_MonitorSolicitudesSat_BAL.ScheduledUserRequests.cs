/*
 * Runs two background passes over every monitored project. VerifyScheduledUserRequests groups each
 * project's scheduled user requests by scheduled document. From the counts of waiting, processing,
 * stopped, rescheduled and completed requests it sets a status and message on the project's
 * company entry and on the document, saves the document, and then sends error notifications for
 * the documents it collected. CheckMetadataDownloads gathers at most one metadata request per
 * project into the shared MetadataUserRequests list, runs DownloadMetadata for each on its own
 * task and waits for all of them. Each method logs its exceptions and clears its own busy flag in
 * finally, so the flag resets however the method exits.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;




namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        /// <summary>
        /// Any exception ends the whole pass, including the remaining projects and the notification
        /// loop.
        /// </summary>
        private void VerifyScheduledUserRequests()
        {
            try
            {
                Thread.Sleep(5000);

                // Holds (document ID, company ID, flag) entries for rescheduled documents whose
                // requests all ended stopped or completed; they are notified only after every
                // project has been processed.
                List<Tuple<int, int, bool>> LstDocumentResechedules = new List<Tuple<int, int, bool>>();
                // One set of BAL instances serves all projects and documents in this pass.
                CLS_StandardSchedulingDocument StandardSchedulingDocumentBAL = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""), new CLS_SchedulingCompanies_BAL(""), "");
                CLS_ScheduledDocumentLog_BAL ScheduledDocumentLogBAL = new CLS_ScheduledDocumentLog_BAL("");

                foreach (ProjectSettings project in CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    // Only scheduled requests tied to a positive document ID are kept, so
                    // unscheduled requests never reach the grouping.
                    List<CLS_SolicitudUsuario_Info> ListUserRequest = project.CentralSolicitudUsuario_BAL.GetAllUserRequest(project.ProjectId)
                        .FindAll(x => x.IsScheduled && x.ScheduledDocumentID > 0);

                    // One group per scheduled document, so each document is loaded, updated and
                    // saved once per project.
                    IEnumerable<IGrouping<int, CLS_SolicitudUsuario_Info>> SolicitudUsuarioList = ListUserRequest.GroupBy(x => x.ScheduledDocumentID);

                    foreach (IGrouping<int, CLS_SolicitudUsuario_Info> request in SolicitudUsuarioList)
                    {
                        CLS_SchedulingDocument_Info ScheduledDocument = StandardSchedulingDocumentBAL.GetScheduledDocument(request.Key);
                        
                        // Missing or already finished documents are left untouched and are not
                        // saved.
                        if (ScheduledDocument == null || ScheduledDocument.Status == eStatus.FINISHED)
                            continue;

                        // A document lists several companies; only the entry whose CompanyId
                        // equals this project's ID is updated here.
                        var currentCompany = ScheduledDocument.Companies.Find(x => x.CompanyId == project.ProjectId);
                        if (currentCompany == null || currentCompany.Status == eStatus.FINISHED)
                            continue;

                        // The counts use the project-level BAL's list for the document, not the
                        // central list grouped above, so the grouping only chooses which documents
                        // to check.
                        List<CLS_SolicitudUsuario_Info> currentRequest =
                                    project.ProjectSolicitudUsuario_BAL.GetUserRequestsBySheduledDocument(request.Key);

                        if (!currentRequest.Any())
                            continue;

                        // The status counts below need not add up to total, because requests in
                        // other statuses are counted by none of them.
                        int total = currentRequest.Count;
                        int statusWaiting = currentRequest.Count(x =>
                            (x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEspera ||
                             x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.EnEsperaDeRecursosDisponibles));
                        int statusProcessing = currentRequest.Count(x =>
                            x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando);
                        int statusStopped = currentRequest.Count(x =>
                            x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido);
                        int statusCompleted = currentRequest.Count(x =>
                            x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado);
                        int statusRescheduled = currentRequest.Count(x =>
                            x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada);

                        // The checks below are not exclusive and run in order, so a later matching
                        // branch overwrites an earlier status. Example: 5 requests with 2
                        // processing and 1 stopped skip the processing branch and end as
                        // DOWNLOAD_ERROR.
                        if (statusWaiting == total)
                        {
                            currentCompany.Status = eStatus.INPROGRESS;
                            currentCompany.Information = "Esperando.";
                            ScheduledDocument.Status = eStatus.INPROGRESS;
                            ScheduledDocument.Information = "Esperando.";
                        }

                        if (statusProcessing > 0 && statusStopped == 0 && statusRescheduled == 0)
                        {
                            currentCompany.Status = eStatus.INPROGRESS;
                            // StartDate is stamped only the first time processing is seen;
                            // DateTime.MinValue marks it as unset.
                            if (currentCompany.StartDate == DateTime.MinValue)
                            {
                                currentCompany.StartDate = SATProcessCore.Global.Funciones.GetDateTimeNow();
                            }
                            currentCompany.Information = $"{statusProcessing} de {total} descarga(s) en proceso.";
                            ScheduledDocument.Status = eStatus.INPROGRESS;
                            ScheduledDocument.Information = "Descarga(s) en proceso.";
                        }

                        if (statusStopped > 0)
                        {
                            currentCompany.Status = eStatus.DOWNLOAD_ERROR;
                            currentCompany.Information = $"Se detuvieron {statusStopped} de {total} solicitud(es).";
                            ScheduledDocument.Status = eStatus.DOWNLOAD_ERROR;
                            // The count includes the current company, whose status was set just
                            // above.
                            string information = $"Se han detenido una o varias solicitudes en {ScheduledDocument.Companies.Count(x => (x.Status == eStatus.DOWNLOAD_ERROR))} empresa(s).";
                            ScheduledDocument.Information = information;
                            // Example: total 4 with 1 stopped and 3 completed gives 1 + 3 == 4, so
                            // a document with a RescheduledDocumentId and no request still pending
                            // is queued for an error notification.
                            if (ScheduledDocument.RescheduledDocumentId > 0 && (statusCompleted + statusStopped == total))
                            {
                                LstDocumentResechedules.Add(new Tuple<int, int, bool>(ScheduledDocument.Id, currentCompany.CompanyId, true));
                            }
                        }

                        // Stopped requests take precedence, because this branch runs only when no
                        // request is stopped.
                        if (statusRescheduled > 0 && statusStopped == 0)
                        {
                            currentCompany.Status = eStatus.RESCHEDULE;
                            currentCompany.Information = $"Se reagendaron {statusRescheduled} de {total} solicitud(es).";
                            ScheduledDocument.Status = eStatus.RESCHEDULE;
                            string information = $"Se han reagendado una o varias solicitudes en {ScheduledDocument.Companies.Count(x => (x.Status == eStatus.RESCHEDULE))} empresa(s).";
                            ScheduledDocument.Information = information;

                            // Requests are rescheduled only while the document's Sent flag is
                            // false.
                            if (!ScheduledDocument.Sent)
                            {
                                CLS_SchedulingDocument_Info DocumentReschedule = StandardSchedulingDocumentBAL.GetRescheduledDocument(ScheduledDocument.Id);

                                // Rescheduling needs every request to be rescheduled or completed,
                                // and either no rescheduled document or one without an entry for
                                // this company; the null-conditional makes a null Companies list
                                // count as no entry.
                                if ((statusRescheduled + statusCompleted == total) && (DocumentReschedule == null || DocumentReschedule.Companies?.Find(x => x.CompanyId == currentCompany.CompanyId) == null))
                                {
                                    foreach (var item in currentRequest.FindAll(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada))
                                        RescheduleUserRequest(item, false, "");
                                }
                            }                            
                        }

                        // The document's own Status is not set here; it becomes FINISHED only
                        // through the all-companies check below.
                        if (statusCompleted == total)
                        {
                            currentCompany.Status = eStatus.FINISHED;
                            if (currentCompany.EndDate == DateTime.MinValue)
                            {
                                currentCompany.EndDate = SATProcessCore.Global.Funciones.GetDateTimeNow();
                            }                            
                            currentCompany.Information = $"{statusCompleted} de {total} solicitud(es) completada(s) correctamente.";
                            string information = $"Se han completado la(s) descarga(s) en {ScheduledDocument.Companies.Count(x => (x.Status == eStatus.FINISHED))} empresa(s).";
                            ScheduledDocument.Information = information;

                            // This project's company entry in the document referenced by
                            // RescheduledDocumentId is also marked FINISHED, and that document is
                            // saved.
                            if (ScheduledDocument.RescheduledDocumentId > 0)
                            {
                                var documentReschedule = StandardSchedulingDocumentBAL.GetScheduledDocument(ScheduledDocument.RescheduledDocumentId);
                                var company = documentReschedule.Companies.Find(x => x.CompanyId == project.ProjectId);
                                if (company != null)
                                {
                                    company.Status = eStatus.FINISHED;
                                    if (company.EndDate == DateTime.MinValue)
                                    {
                                        company.EndDate = SATProcessCore.Global.Funciones.GetDateTimeNow();
                                    }
                                }                               
                                StandardSchedulingDocumentBAL.SaveSchedulingDocument(documentReschedule);
                            }
                        }

                        // This check runs for every group, so the document becomes FINISHED once
                        // every company entry is FINISHED, whichever branch ran above.
                        if (ScheduledDocument.Companies.Count == ScheduledDocument.Companies.Count(x => x.Status == eStatus.FINISHED))
                        {
                            ScheduledDocument.Status = eStatus.FINISHED;
                            ScheduledDocument.Information = "Documento completado correctamente.";
                            if (ScheduledDocument.RescheduledDocumentId > 0)
                            {
                                var documentReschedule = StandardSchedulingDocumentBAL.GetScheduledDocument(ScheduledDocument.RescheduledDocumentId);
                                // The referenced document is set to FINISHED only when all its
                                // companies are, and the success notification is sent whenever its
                                // status is FINISHED, including when it already was.
                                if (documentReschedule.Companies.Count == documentReschedule.Companies.Count(x => x.Status == eStatus.FINISHED))
                                    documentReschedule.Status = eStatus.FINISHED;
                                if (documentReschedule.Status == eStatus.FINISHED) StandardSchedulingDocumentBAL.SendRescheduleCorrectNotification(documentReschedule);
                                
                                StandardSchedulingDocumentBAL.SaveSchedulingDocument(documentReschedule);
                            }
                        }

                        // Saved for every group that passed the early continues, whether or not a
                        // status changed.
                        StandardSchedulingDocumentBAL.SaveSchedulingDocument(ScheduledDocument);
                    }
                }

                if (LstDocumentResechedules.Any())
                {
                    // Grouping by document ID sends at most one error notification per document
                    // even when several companies queued it, and reloading the document lets the
                    // Sent check see the values saved above.
                    foreach (var item in LstDocumentResechedules.GroupBy(x => x.Item1))
                    {
                        var doc = StandardSchedulingDocumentBAL.GetScheduledDocument(item.Key);
                        if (doc != null)
                        {
                            if (item.Count(x => x.Item3) > 0 && (!doc.Sent))
                                StandardSchedulingDocumentBAL.SendRescheduleErrorNotification(doc);
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Only the exception message is logged; the stack trace and inner exceptions are
                // not.
                SATProcessCore.Global.Funciones.Log("VerifyScheduledUserRequests: " + ex.Message, "VerifyScheduledUserRequests");
            }
            finally
            {
                // The pause comes before the flag is cleared, so the flag stays set during it.
                Thread.Sleep(5000);

                _bCheckRequestsByScheduledDocument = false;
            }
        }

        /// <summary>
        /// An early return when no requests are found still runs the outer finally, so the pause
        /// and the flag reset happen on every exit.
        /// </summary>
        private void CheckMetadataDownloads()
        {
            try
            {
                Thread.Sleep(1000);

                foreach (var project in CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    // Stops gathering once the list holds one request per monitored project, since
                    // no more can be added.
                    if (MetadataUserRequests.Count == CLS_ServiceSettings.ProjectsMonitored.Count)
                        break;

                    var list = project.ProjectSolicitudUsuario_BAL.GetSolicitudUsuarioMetadata(CLS_SolicitudUsuario_Info.Tipo_Solicitud.Metadatos);
                    // Only the first request returned for a project is taken, and a project that
                    // already has an entry is skipped, so the list holds at most one request per
                    // project.
                    if (list != null && list.Any() && MetadataUserRequests.Find(x => x.IdProject == project.ProjectId) == null)
                        MetadataUserRequests.Add(list[0]);
                }

                if (!MetadataUserRequests.Any())
                    return;

                var tasks = new List<Task>();

                foreach (var metadataRequest in MetadataUserRequests)
                {
                    var projectSettings = CLS_ServiceSettings.ProjectsMonitored[metadataRequest.IdProject];
                    // The foreach variable is captured per iteration in C#, so each task gets its
                    // own request and settings.
                    tasks.Add(Task.Factory.StartNew(() => DownloadMetadata(metadataRequest, projectSettings)));
                    // Task starts are spaced 100 ms apart.
                    Thread.Sleep(100);
                }

                try
                {
                    // Blocks until every download task ends; if any task faulted, WaitAll throws
                    // an AggregateException, and the outer catch logs that exception's message.
                    Task.WaitAll(tasks.ToArray());
                }
                finally
                {
                    // Clearing in finally empties the shared list even when a task failed, so the
                    // next pass gathers requests afresh.
                    if (MetadataUserRequests.Any())
                        MetadataUserRequests.Clear();
                }
            }
            catch (Exception ex)
            {
                SATProcessCore.Global.Funciones.Log("CheckMetadataDownloads: " + ex.Message, "CheckMetadataDownloads");
            }
            finally
            {
                Thread.Sleep(500);

                _bCheckMetadataRequests = false;
            }
        }
    }
}
