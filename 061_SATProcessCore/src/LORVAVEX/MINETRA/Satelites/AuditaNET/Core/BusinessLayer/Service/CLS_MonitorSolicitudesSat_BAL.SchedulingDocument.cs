/*
 * Creates download requests for scheduled documents and downloads their files for each selected
 * company, and keeps user requests in step between the central store and each monitored project's
 * store. DownloadDefaultSPDocuments splits the template's date span into ranges, checks each
 * company against each range, and sends check or download requests; rescheduled documents go to
 * the reschedule logic instead. DownloadDocuments runs the download for each unfinished company,
 * writes each company's status as it goes, and gathers failures into a result summary. Both
 * methods write the document as INPROGRESS before any work and save the whole document, companies
 * included, at the end. CheckIntegrityOfUserRequests copies user requests found in only one of the
 * two stores into the other for every monitored project, then pauses and clears _bCheckIntegrity.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Linq.Expressions;
using System.ServiceModel;
using System.Threading;
using System.Timers;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer;
using CLS_Notifications_BAL = SATProcessCore.BusinessLayer.CLS_Notifications_BAL;
using LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.Global;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.EntityObjects.Enums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        #region METHODS

        #region SCHEDULING DOCUMENT
        /// <summary>
        /// Descarga los documentos programados de acuerdo a default.
        /// Genera las solicitudes
        /// </summary>
        private void DownloadDefaultSPDocuments(CLS_SchedulingDocument_Info SchedulingDocument, CLS_StandardSchedulingDocument StandardSchedulingDocumentBal)
        {
            try
            {
                // The key is compared ignoring case under the current culture. Metadata documents
                // that are not review runs skip range validation and take the metadata branch when
                // rescheduled.
                bool metadataFile = SchedulingDocument.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase);
                // The three review (REPASO) process types count as pending-resource runs, which
                // send check requests rather than download requests.
                bool isPendingresource = SchedulingDocument.ProcessAs == eProcessAs.REPASO_ESPECIAL || SchedulingDocument.ProcessAs == eProcessAs.REPASO_SEMANAL || SchedulingDocument.ProcessAs == eProcessAs.REPASO_MENSUAL;

                // The status is stored at once, before the company list is validated. The outer
                // catch does not reset it, so a throw leaves INPROGRESS in storage.
                SchedulingDocument.Status = eStatus.INPROGRESS;
                StandardSchedulingDocumentBal.SchedulingDocument.UpdateStatus(SchedulingDocument.Id, SchedulingDocument.Status);

                // A null or empty company list lands in the outer catch, where it is logged and
                // rethrown with the method name as a prefix.
                if (SchedulingDocument.Companies == null || SchedulingDocument.Companies.Count() <= 0)
                    throw new Exception("No se seleccionaron las compañías para la descarga de documentos.");

                /*Indicamos que el proceso comenzará*/
                foreach (CLS_SchedulingCompanies_Info companyInfo in SchedulingDocument.Companies)
                {
                    // Only companies that were never started get a start date here, so a resumed
                    // company keeps its first start. The change stays in memory until
                    // SaveSchedulingDocument at the end.
                    if (companyInfo.StartDate == DateTime.MinValue)
                    {
                        companyInfo.StartDate = Funciones.GetDateTimeNow();
                        companyInfo.Status = eStatus.INPROGRESS;
                    }
                }

                IPermissions permissionsBal = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                SATProcessCore.BusinessLayer.DownloadCenter.Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFieldsBal = new CLS_DownloadCenterTemplateFields_BAL(string.Empty);
                // The template's FechaInicial and FechaFinal bound the ranges built below.
                CLS_DownloadCenterTemplateFields_Info dwcFields = downloadCenterTemplateFieldsBal.GetEntityObjectByIdDocumentoProgramado(SchedulingDocument.Id);

                // Collects one line for each project that was excluded in each range. A non-empty
                // value later becomes the document's Information.
                string Information = string.Empty;
                //Se almacenan el número de solicitudes que estan fuera de rango para determinar si no es posible hacer más solicitudes
                Dictionary<int, int> CompanyDicExcludedRanges = new Dictionary<int, int>();

                // A positive RescheduledDocumentId sends the document to CLS_Reschedule_BAL. That
                // path skips range validation and exclusion counting.
                if (SchedulingDocument.RescheduledDocumentId <= 0)
                {
                    // Each inner list is read as [0] start and [1] end of one range.
                    List<List<DateTime>> ListRanges = StandardSchedulingDocumentBal.GenerateDateRangeByMonth(dwcFields.FechaInicial, dwcFields.FechaFinal);

                    foreach (List<DateTime> ListRange in ListRanges)
                    {
                        try
                        {
                            DateTime startDate = ListRange[0];
                            DateTime endDate = ListRange[1];

                            List<Project> listProject = new List<Project>();
                            List<Project> listProjectWithException = new List<Project>();
                            foreach (CLS_SchedulingCompanies_Info companyInfo in SchedulingDocument.Companies)
                            {
                                try
                                {
                                    // Finished companies are skipped, so they are never counted as
                                    // excluded in this range.
                                    if (companyInfo.Status == eStatus.FINISHED)
                                        continue;

                                    Project projectInfo = permissionsBal.GetProjectById(companyInfo.CompanyId, string.Empty);
                                    // A company without a project is skipped silently and does not
                                    // count as excluded.
                                    if (projectInfo == null)
                                        continue;

                                    // A null result from ValidaSolicitudProject marks the range as
                                    // closed for that project. The project found by id, not the
                                    // returned one, is queued.
                                    Project projectCheckRequest = metadataFile && !isPendingresource ? projectInfo : StandardSchedulingDocumentBal.ValidaSolicitudProject(projectInfo, startDate, endDate);

                                    if (projectCheckRequest != null)
                                        listProject.Add(projectInfo);
                                    else
                                    {
                                        listProjectWithException.Add(projectInfo);
                                        // Counts the excluded ranges for each company id. A
                                        // company rejected in three ranges ends with a value of 3.
                                        if (CompanyDicExcludedRanges.ContainsKey(companyInfo.CompanyId))
                                        {
                                            int valor = CompanyDicExcludedRanges[companyInfo.CompanyId];
                                            CompanyDicExcludedRanges[companyInfo.CompanyId] = valor + 1;
                                        }
                                        else
                                            CompanyDicExcludedRanges.Add(companyInfo.CompanyId, 1);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // An error for one company is logged and the loop moves on.
                                    // That company is neither queued nor counted for this range.
                                    Funciones.Log($"DownloadDefaultSPDocuments: {ex.Message}", $"ScheduledDocument-{SchedulingDocument.Id}-{SchedulingDocument.SchedulingKey}");
                                }
                            }

                            if (listProjectWithException != null && listProjectWithException.Count > 0)
                            {
                                listProjectWithException.ForEach(x =>
                                {
                                    Information += $"{Environment.NewLine}Solicitud del {startDate} al {endDate}. Proyectos: {x.Name}";

                                });
                            }

                            // A range with no valid project sends no request.
                            if (listProject == null || listProject.Count <= 0)
                                continue;

                            // Review runs send check requests. Other runs first compute the
                            // processing ranges with IsPossibleByWebScraping and pass them to
                            // SendRequest, together with metadataFile.
                            if (isPendingresource)
                                StandardSchedulingDocumentBal.SendCheckRequests(listProject, SchedulingDocument, startDate, endDate);
                            else
                            {
                                CLS_ProcessRange_BAL processRangeBal = new CLS_ProcessRange_BAL();
                                List<CLS_ProcessRange_Info> processRangeListProject = processRangeBal.IsPossibleByWebScraping(listProject, SchedulingDocument.Id);                                
                                StandardSchedulingDocumentBal.SendRequest(listProject, processRangeListProject, SchedulingDocument, startDate, endDate, metadataFile);
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failure in any range stops all the remaining ranges. It goes to
                            // the outer catch, which logs it again and wraps it.
                            Funciones.Log($"DownloadDefaultSPDocuments: {ex.Message}", $"ScheduledDocument-{SchedulingDocument.Id}-{SchedulingDocument.SchedulingKey}");
                            throw ex;
                        }
                    }

                    // The number of ranges is the threshold for treating a company as fully
                    // closed.
                    var nRanges = ListRanges != null && ListRanges.Any() ? ListRanges.Count : 0;
                    foreach (CLS_SchedulingCompanies_Info companyInfo in SchedulingDocument.Companies)
                    {
                        // With no exclusions, no company can reach the threshold, so the loop ends
                        // early.
                        if (CompanyDicExcludedRanges == null || !CompanyDicExcludedRanges.Any())
                            break;

                        // A company is closed only when every range excluded it. With 3 ranges, a
                        // count of 3 finishes it and a count of 2 leaves it unchanged. Ranges
                        // skipped because of an error are not counted, so such a company never
                        // reaches the threshold.
                        if (CompanyDicExcludedRanges.ContainsKey(companyInfo.CompanyId) && CompanyDicExcludedRanges[companyInfo.CompanyId] == nRanges)
                        {
                            DateTime datoFechaActual = Funciones.GetDateTimeNow();
                            companyInfo.StartDate = datoFechaActual;
                            companyInfo.Result = "Uno o varios meses se encuentran cerrados con respecto a los rangos solicitados.";
                            companyInfo.Status = eStatus.FINISHED;
                            companyInfo.EndDate = datoFechaActual;
                        }
                    }
                }
                else
                {
                    // The three conditions are mutually exclusive, so exactly one reschedule
                    // handler runs: metadata non-review, review, or non-metadata non-review.
                    CLS_Reschedule_BAL rescheduleBal = new CLS_Reschedule_BAL();
                    if (metadataFile && !isPendingresource)
                        rescheduleBal.ProcessRescheduledMetadataUserRequest(SchedulingDocument);

                    if (isPendingresource)
                        rescheduleBal.ProcessRescheduledCheckUserRequest(SchedulingDocument);

                    if (!metadataFile && !isPendingresource)
                        rescheduleBal.ProcessRescheduledCFDIUserRequest(SchedulingDocument);
                }

                if (!string.IsNullOrWhiteSpace(Information))
                {
                    // A fixed heading goes before the lines collected per range.
                    SchedulingDocument.Information = "Uno o varios proyectos tienen cerrado el año/mes con respecto a los rangos solicitados." + Environment.NewLine + Information;
                }

                // The document is finished here only when at least one company was excluded and
                // every company is now FINISHED. On the reschedule path the dictionary stays
                // empty, so this never applies there.
                if (CompanyDicExcludedRanges != null && CompanyDicExcludedRanges.Any())
                {
                    //Si ninguna de las Compañias tiene una Solicitud Procesada, termina el proceso (Resultado de validación) 
                    if (SchedulingDocument.Companies.Count == SchedulingDocument.Companies.Count(x => x.Status == eStatus.FINISHED))
                    {
                        SchedulingDocument.Status = eStatus.FINISHED;
                    }
                }

                // This is reached when some company still needs work. The document stays
                // INPROGRESS while user requests exist for it, and otherwise drops back to
                // TOSTART, so a document that generated no requests can be picked up again.
                if (SchedulingDocument.Status != eStatus.FINISHED)
                {
                    CLS_SolicitudUsuario_BAL userRequestBal = new CLS_SolicitudUsuario_BAL();
                    List<CLS_SolicitudUsuario_Info> usrReqInfoList = userRequestBal.GetUserRequestsBySheduledDocument(SchedulingDocument.Id);
                    SchedulingDocument.Status = usrReqInfoList.Any() ? eStatus.INPROGRESS : eStatus.TOSTART;
                }

                // This save also writes the start dates, results and statuses set on the companies
                // in memory above.
                StandardSchedulingDocumentBal.SaveSchedulingDocument(SchedulingDocument);
            }
            catch (Exception ex)
            {
                // Only the message goes into the new exception, prefixed with the method name. The
                // original exception type is not passed on.
                Funciones.Log($"DownloadDefaultSPDocuments: {ex.Message}", $"ScheduledDocument-{SchedulingDocument.Id}-{SchedulingDocument.SchedulingKey}");
                throw new Exception($"DownloadDefaultSPDocuments: {ex.Message}");
            }
        }

        /// <summary>
        /// Comienza el proceso de descarga a partir de un documento programado
        /// </summary>
        private void DownloadDocuments(CLS_SchedulingDocument_Info SchedulingDocument, CLS_StandardSchedulingDocument StandardSchedulingDocumentBal)
        {
            CLS_Notifications_BAL notBal = null;
            CLS_StartProcess_Info start = null;
            CLS_ResultadoProceso_Info resultado = null;
            // Notifications and the result summary exist only for RECURRENTE runs. For other
            // execution types, resultado stays null and every use below is guarded.
            if (SchedulingDocument.ExecutionType == eExecutionType.RECURRENTE)
            {
                // StartProcess here is paired with EndProcess in the finally block, which runs
                // only when notBal was created.
                notBal = new CLS_Notifications_BAL();
                start = notBal.StartProcess();
                resultado = new CLS_ResultadoProceso_Info("DOWNLOAD_CENTER");
            }

            try
            {
                SchedulingDocument.Status = eStatus.INPROGRESS;
                StandardSchedulingDocumentBal.SchedulingDocument.UpdateStatus(SchedulingDocument.Id, SchedulingDocument.Status);

                if (SchedulingDocument.Companies == null || SchedulingDocument.Companies.Count() <= 0)
                    throw new Exception("No se seleccionaron las compañías para la descarga de documentos.");

                SATProcessCore.BusinessLayer.Interfaces.IExceptionsDictionary exceptionsBal = new CLS_ExceptionsDictionary_BAL();

                IPermissions permissionsBal = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                SATProcessCore.BusinessLayer.DownloadCenter.Interfaces.IDocumentType documentTypeBal = new CLS_DocumentType_BAL("");

                SATProcessCore.BusinessLayer.DownloadCenter.Interfaces.IDownloadCenterTemplateFields downloadCenterTemplateFieldsBal = new CLS_DownloadCenterTemplateFields_BAL(string.Empty);
                CLS_DownloadCenterTemplateFields_Info dwcFields = downloadCenterTemplateFieldsBal.GetEntityObjectByIdDocumentoProgramado(SchedulingDocument.Id);
                // Holds one entry for each failed company. Its count is the error total reported
                // at the end.
                List<CLS_ResultadoProceso_Info.CLS_FieldRelation_Info> fieldsRelations = new List<CLS_ResultadoProceso_Info.CLS_FieldRelation_Info>();
                foreach (CLS_SchedulingCompanies_Info companyInfo in SchedulingDocument.Companies)
                {
                    // Companies left in DOWNLOAD_ERROR by an earlier run are tried again. Only
                    // FINISHED ones are skipped.
                    if (companyInfo.Status != eStatus.FINISHED/*Evita repetir las solicitudes de la empresa*/)
                    {
                        // A company whose project is not found is skipped. Its status does not
                        // change and it is not counted as an error.
                        Project project = permissionsBal.GetProjectById(companyInfo.CompanyId, string.Empty);
                        if (project != null)
                        {
                            try
                            {
                                companyInfo.StartDate = Funciones.GetDateTimeNow();
                                companyInfo.Status = eStatus.INPROGRESS;
                                // The company's status and start date are written to storage at
                                // once, separately from the final save of the whole document.
                                StandardSchedulingDocumentBal.SchedulingCompanies.UpdateStatusAndStartDate(companyInfo.Id, companyInfo.Status, companyInfo.StartDate);

                                // Each company downloads through its own project's eBook
                                // connection string.
                                SATProcessCore.BusinessLayer.DownloadCenter.Interfaces.IDownloadDocuments downloadDocumentsBal = new CLS_DownloadDocuments_BAL() { ConnectionString = project.EbookConnectionString };
                                downloadDocumentsBal.DownloadDocuments(SchedulingDocument, companyInfo, dwcFields);

                                companyInfo.Status = eStatus.FINISHED;
                                StandardSchedulingDocumentBal.SchedulingCompanies.UpdateStatus(companyInfo.Id, companyInfo.Status);
                                // The "Ok" result is kept in memory only, until
                                // SaveSchedulingDocument runs in the finally block.
                                companyInfo.Result = "Ok";
                            }
                            catch (Exception ex)
                            {
                                //cuando ocurre una excepción cambiamos el estado a ERROR_DESCARGA
                                companyInfo.Status = eStatus.DOWNLOAD_ERROR;
                                // A failed company is marked DOWNLOAD_ERROR in storage, so the
                                // next run tries it again.
                                StandardSchedulingDocumentBal.SchedulingCompanies.UpdateStatus(companyInfo.Id, companyInfo.Status);

                                CLS_ExceptionsDictionary_Info descriptionExceptionInfo = new CLS_ExceptionsDictionary_Info() { Description = "Error no identificado, por favor póngase en contacto con el soporte técnico de Grupo LORVAVEX Tecnología." };
                                // Only this exact message maps to the login-failure text. Any
                                // other message keeps the generic support text.
                                if (ex.Message.Equals("RequestOpinion: OpinionCumplimiento: OpinionCumplimiento"))
                                {
                                    descriptionExceptionInfo.Description = "No se logro iniciar la sesión correctamente";
                                }

                                //Actualizamos el Resultado de los proyectos excluidos por una solicitud
                                companyInfo.Result = descriptionExceptionInfo.Description;

                                // The fields hold: DetData0 the project name, DetData1 the
                                // document type name, DetData2 the user-facing description,
                                // DetData3 the timestamp, and DetData4 the raw exception message.
                                CLS_ResultadoProceso_Info.CLS_FieldRelation_Info fieldRelation = new CLS_ResultadoProceso_Info.CLS_FieldRelation_Info();
                                fieldRelation.DetData0 = project.Name.Trim();
                                fieldRelation.DetData2 = descriptionExceptionInfo.Description;
                                // This uses a 24-hour clock, so a morning time and an evening
                                // time format differently.
                                fieldRelation.DetData3 = DateTime.Now.ToString("dd-MM-yyyy HH:mm:ss");
                                fieldRelation.DetData4 = ex.Message;

                                // The document type is looked up again for each failure. If none
                                // is found, DetData1 stays unset.
                                CLS_DocumentType_Info documentTypeInfo = documentTypeBal.GetEntityObjectByDocumentKey(SchedulingDocument.DocumentKey);
                                if (documentTypeInfo != null)
                                {
                                    fieldRelation.DetData1 = documentTypeInfo.Name;
                                }

                                fieldsRelations.Add(fieldRelation);
                            }
                            finally
                            {
                                // The end date is set after both success and failure.
                                companyInfo.EndDate = Funciones.GetDateTimeNow();
                            }
                        }
                    }
                }

                if (resultado != null)
                {
                    resultado.FieldsRelations = fieldsRelations;
                }

                // With 5 companies and 2 failures, nerrors is 2. The description becomes "Se
                // encontraron 2 descarga(s) fallida(s)." and the status DOWNLOAD_ERROR.
                int nerrors = (fieldsRelations != null && fieldsRelations.Count > 0) ? fieldsRelations.Count() : 0;
                if (resultado != null)
                {
                    resultado.Caption = "Resumen de los errores de las descargas de documentos.";
                    resultado.Description = $"Se encontraron {nerrors} descarga(s) fallida(s).";
                    resultado.Data0 = nerrors.ToString();
                    // SuccessExecution stays true even when companies failed, because the run
                    // itself completed. The catch block sets it to false.
                    resultado.SuccessExecution = true;
                }

                // Recurrent runs take the summary description. Other runs build the same text
                // directly. With no errors, the result is "Ok".
                SchedulingDocument.Result = nerrors > 0 ? resultado != null ? resultado.Description : $"Se encontraron {nerrors} descarga(s) fallida(s)." : "Ok";
                SchedulingDocument.Status = nerrors > 0 ? eStatus.DOWNLOAD_ERROR : eStatus.FINISHED;
                StandardSchedulingDocumentBal.SchedulingDocument.UpdateStatus(SchedulingDocument.Id, SchedulingDocument.Status);

                // The finally block still runs after this return and saves the document.
                return;
            }
            catch (Exception ex)
            {
                // A failure outside the per-company handling marks the whole document
                // DOWNLOAD_ERROR. The exception is rethrown after the finally block runs.
                SchedulingDocument.Status = eStatus.DOWNLOAD_ERROR;
                StandardSchedulingDocumentBal.SchedulingDocument.UpdateStatus(SchedulingDocument.Id, SchedulingDocument.Status);

                SchedulingDocument.Result = ex.Message;
                if (resultado != null)
                {
                    resultado.Description = ex.Message;
                    resultado.SuccessExecution = false;
                }
                throw ex;
            }
            finally
            {
                // The save runs on every path, so company and document results persist even when
                // an exception is rethrown.
                StandardSchedulingDocumentBal.SaveSchedulingDocument(SchedulingDocument);
                if (notBal != null)
                {
                    notBal.EndProcess(start, resultado);
                }
                // A finished rescheduled run also marks the document it was rescheduled from as
                // FINISHED.
                if (SchedulingDocument.Status == eStatus.FINISHED)
                {
                    //Actualizamos el estatus a finalizado al reporgramado
                    if (SchedulingDocument.RescheduledDocumentId > 0)
                        StandardSchedulingDocumentBal.SchedulingDocument.UpdateStatus(SchedulingDocument.RescheduledDocumentId, SchedulingDocument.Status);

                    if (SchedulingDocument.Manual)
                    {
                        //Verificamos si existe el archivo y lo removemos
                        string tempUrl = AppDomain.CurrentDomain.BaseDirectory;
                        // The file name is built from the key and the id. For key CD_METADATOS and
                        // id 42, it is TEMP\TASKEXEC\CD_METADATOS_42.date under the base
                        // directory.
                        tempUrl += System.IO.Path.Combine(@"TEMP\TASKEXEC\", $"{SchedulingDocument.DocumentKey}_{SchedulingDocument.Id}.date");
                        if (System.IO.File.Exists(tempUrl))
                        {
                            // A failed delete is ignored, so this cleanup never changes the
                            // outcome.
                            try { System.IO.File.Delete(tempUrl); }
                            catch (Exception) { }
                        }
                    }
                }

                // The reschedule notification is sent whatever the final status is.
                if (SchedulingDocument.RescheduledDocumentId > 0)
                    StandardSchedulingDocumentBal.SendRescheduleNotification(SchedulingDocument);

                if (SchedulingDocument.ExecutionType == eExecutionType.RECURRENTE)
                {
                    StandardSchedulingDocumentBal.CheckPreregistrationsExist(SchedulingDocument);
                }
            }
        }
        #endregion SCHEDULING DOCUMENT

        #region CHECK INTEGRITY
        /// <summary>
        /// Verifica si ocurrio un error/saturación al momento de realizar la solicitud
        /// generando así que no se realizaran los registros en SAT_Solicitud
        /// </summary>
        void CheckIntegrityOfUserRequests()
        {
            try
            {
                // The try block wraps the whole loop, so an exception in one project stops the
                // check for the projects after it.
                foreach (ProjectSettings _project in CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    RestoreMissingUserRequests(_project);
                    // The missing requests are restored before the statuses of user and SAT
                    // requests are checked.
                    VerificateUserRequestsAndSatRequestsStatus(_project);
                }
            }
            catch (Exception ex)
            {
                Funciones.Log($"CheckIntegrityOfUserRequests: {ex.Message}", "IntegrityTask");
            }
            finally
            {
                // The pause blocks the calling thread for 60 seconds. The flag is cleared only
                // afterwards, even when the check failed.
                Thread.Sleep(60000);
                _bCheckIntegrity = false;
            }
        }

        private void RestoreMissingUserRequests(ProjectSettings project)
        {
            // The central list is filtered by project id. The project's own store returns all of
            // its user requests.
            List<CLS_SolicitudUsuario_Info> satUserRequestList = project.CentralSolicitudUsuario_BAL.GetAllUserRequest(project.ProjectId);
            List<CLS_SolicitudUsuario_Info> userRequestList = project.ProjectSolicitudUsuario_BAL.GetAllUserRequest();
            
            // The set difference uses UserRequestComparer and returns distinct items. The
            // IdInterno lookup then skips records the comparer treats as different but that
            // already exist in the project store.
            foreach (var satUserRequest in satUserRequestList.Except(userRequestList, new UserRequestComparer()).ToList())
            {   
                if(project.ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(satUserRequest.IdInterno) == null)
                {
                    // A copy is built from the central record, and Save assigns its id in the
                    // project store.
                    var userRequest = RestoreUserRequest(satUserRequest);
                    userRequest.Id = project.ProjectSolicitudUsuario_BAL.Save(userRequest);
                }
            }

            // This is the reverse direction: project requests missing from the central store are
            // copied there.
            foreach (var userRequest in userRequestList.Except(satUserRequestList, new UserRequestComparer()).ToList())
            {
                if (project.CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(userRequest.IdInterno) == null)
                {
                    var satUserRequest = RestoreUserRequest(userRequest);
                    satUserRequest.Id = project.CentralSolicitudUsuario_BAL.Save(satUserRequest);
                    // After Save returns the central id, the same object is also passed to
                    // SaveSolicitudUsuario.
                    project.CentralSolicitudUsuario_BAL.SaveSolicitudUsuario(satUserRequest);
                }
            }
        }
        #endregion CHECK INTEGRITY

        #endregion METHODS
    }
}
