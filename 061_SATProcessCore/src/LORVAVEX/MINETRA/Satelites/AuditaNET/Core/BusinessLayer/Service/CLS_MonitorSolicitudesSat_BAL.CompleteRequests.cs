/*
 * Closes out the work behind user requests and their SAT requests. It finishes historical analyses
 * and decides whether a scheduled user request is done by comparing SAT request statuses with
 * daily squaring records. It also closes parent SAT requests once all their children are
 * Finalizado, and runs web-scraping downloads. Data is read and saved through the BAL objects
 * carried by ProjectSettings, and the central and project copies of a user request are updated
 * together. Rescheduling, parent completion and logging go to new CLS_Reschedule_BAL and
 * CLS_ScheduledDocumentLog_BAL instances, and the historical and web-scraping paths log their
 * exceptions instead of rethrowing them.
 */
#region NAMESPACES

using System;
using System.Linq;
using System.Net.NetworkInformation;
using System.Collections.Generic;
using System.Media;
using System.Web;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer.SATProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.Global;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using System.ServiceModel;

using SATProcessCore.EntityObjects.Enums;
using Microsoft.Win32.TaskScheduler;
using Task = System.Threading.Tasks.Task;
using SATProcessCore.EntityObjects.Configuration.Historics;
using SATProcessCore.BusinessLayer.Historics;
using SATProcessCore.EntityObjects.Enums.Historics;
using Newtonsoft.Json;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.SATProcess;
using SATProcessCore.BusinessLayer.WebScraping;
using SATProcessCore.BusinessLayer.Divisions;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        /// <summary>
        /// Finaliza la solicitud historica
        /// </summary>
        /// <param name="historicalUserRequest"></param>
        private void FinishHistoricalUserRequests(ProjectSettings project, CLS_SolicitudUsuario_Info historicalUserRequest)
        {
            // Every failure below, including the exceptions thrown on purpose for missing data,
            // ends in the catch at the bottom, so the caller never sees an error and nothing after
            // the failing step runs.
            try
            {

                // Only historical projects with Process set are searched, and the one whose ID
                // matches the project is taken; if none matches, the method stops here.
                var HistoricalProject = HistoricsConfiguration?.HistoricProjects?.FindAll(x => x.Process).Find(x => x.ID == project.ProjectId);
                if (HistoricalProject == null)
                {
                    throw new Exception("No se encontro la informacion del proyecto historico");
                }

                CLS_Analysis_BAL analysisBAL = new CLS_Analysis_BAL(project.EbookConnectionString);
                // The analysis comes from the project's own ebook database, identified by the user
                // request's AnalysisID.
                CLS_Analysis_Info analysisInfo = analysisBAL.GetEntityObject(historicalUserRequest.AnalysisID);
                if (analysisInfo.IsNullObject)
                {
                    throw new Exception("El analisis no puede ser nulo");
                }

                // The detail row is chosen from the month and year of FechaInicial only, so a
                // request starting on 2 March matches the March detail whatever its end date.
                int year = historicalUserRequest.FechaInicial.Year;
                int month = historicalUserRequest.FechaInicial.Month;
                var analysisDetailInfo = analysisInfo.Details.Find(x => x.Year == year && x.MonthNumber == month);
                if (analysisDetailInfo == null)
                {
                    throw new Exception("El detalle del analisis historico no puede ser nulo");
                }

                // The sibling user requests are looked up by the detail's analysis, year and
                // month, so all requests of that month are counted, not just this one.
                var completedSolicitudes = project.CentralSolicitudUsuario_BAL.GetHistoricalUserRequests(analysisDetailInfo.AnalysisID, project.ProjectId, analysisDetailInfo.Year, analysisDetailInfo.MonthNumber);
                //Si todas las solicitudes usuarios estan terminadas pump IC
                if (completedSolicitudes.Any() && completedSolicitudes.Count == completedSolicitudes.Count(x => x.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado) && HistoricalProject.ImportIncidents)
                {

                    // The metadata import runs only when the list is non-empty, every entry is
                    // Completado and the historical project has ImportIncidents set.
                    new CLS_MetadatosHistoricos_BAL(project.EbookConnectionString).BulkHistoricMetadataTogMetadata(analysisDetailInfo);

                }
                //Solo si el analisis esta terminado se va a marcar Solved como true
                if (analysisInfo.Details.Count == analysisInfo.Details.Count(x => x.Step == eHistoricStep.Done))
                {
                    // By this point Details holds at least the matched detail, so this check
                    // cannot pass on an empty list; the analysis is saved as solved only when
                    // every detail's Step is Done.
                    analysisInfo.Solved = true;
                    analysisInfo.Result = "OK";
                    analysisBAL.Save(analysisInfo);
                }
            }
            catch (Exception ex)
            {
                // The log entry carries the user request's IdInterno, and the log name is built
                // from the project id, so each project gets its own log.
                Funciones.Log("FinishHistoricalUserRequests-" + historicalUserRequest.IdInterno + ": " + ex.Message, string.Format("FinishHistoricalUserRequests-{0}", project.ProjectId));
            }

        }

        /// <summary>
        /// Reprograma una solicitud de usuario
        /// </summary>
        /// <param name="userRequest">Información de la solicitud de usuario</param>
        /// <param name="changeUserRequestStatus">Indica si se quiere cambiar el estatus de la solicitud usuario a reprogramada</param>
        private eReschedulingStatus RescheduleUserRequest(CLS_SolicitudUsuario_Info userRequest, bool changeUserRequestStatus, string message = "")
        {
            // A new rescheduling BAL is created per call; the return value reports the
            // rescheduling outcome and the caller may ignore it.
            CLS_Reschedule_BAL rescheduleBAL = new CLS_Reschedule_BAL();
            return rescheduleBAL.RescheduleUserRequest(userRequest, changeUserRequestStatus, message);
        }

        /// <summary>
        /// Completa a la solicitud padre y agenda la continuacion de la solicitus hijas
        /// </summary>
        /// <param name="userRequest">Solicitud de usuario</param>
        private void CompleteParentRequest(CLS_SolicitudUsuario_Info userRequest)
        {
            CLS_Reschedule_BAL rescheduleBAL = new CLS_Reschedule_BAL();
            rescheduleBAL.CompleteParentRequest(userRequest);
        }

        /// <summary>
        /// Completa la solicitus usuario cuando todas las solicitudes sat que le pertenecen se han finalizado
        /// </summary>
        /// <param name="userRequest"></param>
        /// <param name="project"></param>
        /// <returns></returns>
        private bool CompleteScheduledUserRequest(CLS_SolicitudUsuario_Info userRequest, ProjectSettings project, bool verifyComplete)
        {
            // One squaring BAL, bound to the project's ebook connection, serves both branches
            // below.
            CLS_CuadresDiariosBAL cuadresBAL = new CLS_CuadresDiariosBAL(project.EbookConnectionString);
            if (verifyComplete)
            {
                // With verifyComplete the method only checks and saves nothing, comparing every
                // SAT request of the user request against the user request's own date range.
                List<CLS_SolicitudInfo> solicitudes = project.Solicitud_BAL.GetAllSATRequestsByIDRequest(userRequest.IdInterno);
                // An empty list counts as not finished, so a user request with no SAT requests
                // never completes here.
                bool descargasFinalizadas = solicitudes.Any() && solicitudes.Count == solicitudes.Count(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado);

                List<CLS_CuadresDiariosInfo> cuadres = cuadresBAL.GetDailySquaringsByDates(userRequest.FechaInicial, userRequest.FechaFinal);
                // The range is inclusive, so the count of days adds one; for 1 January to 31
                // January this gives 31, and the squarings must hold exactly 31 rows.
                int dias = ((userRequest.FechaFinal.Date.AddDays(1)) - userRequest.FechaInicial.Date).Days;
                bool cuadresTerminados = false;
                // With no squaring rows the result is false no matter what the download statuses
                // are.
                if (!cuadres.Any())
                    return false;
                // A range is complete when there is one row per day, no row still pending (Estatus
                // 0) for the missing invoice type being checked, and the summed metadata-vs-CFDI
                // difference for that type is zero; any type other than Emitidos is checked as
                // received.
                if (userRequest.TipoComprobante == CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos)
                    cuadresTerminados = cuadres.Count == dias && !cuadres.Any(x => x.TipoComprobantesFaltantes == eMissingInvoiceType.Emitidos && x.Estatus == 0) && cuadres.Sum(x => x.DiferenciaEmitidasMetaVsCFDI) == 0;
                else
                    cuadresTerminados = cuadres.Count == dias && !cuadres.Any(x => x.TipoComprobantesFaltantes == eMissingInvoiceType.Recibidos && x.Estatus == 0) && cuadres.Sum(x => x.DiferenciaRecibidasMetaVsCFDI) == 0;

                return descargasFinalizadas && cuadresTerminados;
            }
            else
            {
                // Without verifyComplete the method closes what it can: only CFDI requests count,
                // and the type name is compared in upper case.
                List<CLS_SolicitudInfo> solicitudes = project.Solicitud_BAL.GetRequestsInfoByIDRequest(userRequest.IdInterno).FindAll(x => x.TipoSolicitud.ToUpper() == "CFDI");
                // Seven statuses are treated as open here; Finalizado and Descartada are not among
                // them, so such requests are never reopened or re-saved by the loop.
                List<CLS_SolicitudInfo> unfinishedSolicitudes = solicitudes.FindAll(x => x.EstatusAuditaNET == SolicitudSAT.Status.Detenido || x.EstatusAuditaNET == SolicitudSAT.Status.Dividida || x.EstatusAuditaNET == SolicitudSAT.Status.Expirada || x.EstatusAuditaNET == SolicitudSAT.Status.DescargaFallida || x.EstatusAuditaNET == SolicitudSAT.Status.ExtraccionFallida || x.EstatusAuditaNET == SolicitudSAT.Status.ImportacionFallida || x.EstatusAuditaNET == SolicitudSAT.Status.ErrorInterno);

                foreach (var solicitud in unfinishedSolicitudes)
                {
                    bool isRequestEnd = false;
                    // Each open request is judged against squarings for its own date range, not
                    // the user request's range.
                    List<CLS_CuadresDiariosInfo> cuadres = cuadresBAL.GetDailySquaringsByDates(solicitud.FechaInicial, solicitud.FechaFinal);
                    int dias = ((solicitud.FechaFinal.Date.AddDays(1)) - solicitud.FechaInicial.Date).Days;
                    if (cuadres.Any())
                    {
                        if (solicitud.InvoiceType == SolicitudSAT.InvoiceType.Emited)
                            isRequestEnd = cuadres.Count == dias && !cuadres.Any(x => x.TipoComprobantesFaltantes == eMissingInvoiceType.Emitidos && x.Estatus == 0) && cuadres.Sum(x => x.DiferenciaEmitidasMetaVsCFDI) == 0;
                        else
                            isRequestEnd = cuadres.Count == dias && !cuadres.Any(x => x.TipoComprobantesFaltantes == eMissingInvoiceType.Recibidos && x.Estatus == 0) && cuadres.Sum(x => x.DiferenciaRecibidasMetaVsCFDI) == 0;

                        // A request whose range squares is saved as Finalizado at once, before its
                        // parent is looked at.
                        if (isRequestEnd)
                        {
                            solicitud.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                            project.Solicitud_BAL.Save(solicitud);

                            // Only a child request, one with Padre set, can lead to closing a
                            // parent.
                            if (!String.IsNullOrWhiteSpace(solicitud.Padre))
                            {
                                // The children are fetched after the save above; the parent closes
                                // only when every child returned is Finalizado.
                                List<CLS_SolicitudInfo> subSolicitudes = project.Solicitud_BAL.GetSATRequestsByParentID(solicitud);

                                if (subSolicitudes.Count == subSolicitudes.Count(x => x.EstatusAuditaNET == SolicitudSAT.Status.Finalizado))
                                {
                                    CLS_SolicitudInfo parentRequest = project.Solicitud_BAL.GetByIdGenerico(solicitud.Padre);

                                    if (parentRequest.EstatusAuditaNET == SolicitudSAT.Status.Expirada)
                                        parentRequest.Mensaje = "Solicitud dividida por vencimiento finalizada correctamente";

                                    if (parentRequest.EstatusAuditaNET == SolicitudSAT.Status.Dividida)
                                        parentRequest.Mensaje = "Solicitud dividida por error finalizada correctamente";

                                    if (parentRequest.EstatusAuditaNET == SolicitudSAT.Status.Descartada)
                                        parentRequest.Mensaje = "Solicitud descartada por error finalizada correctamente";

                                    // Code "5000" is the same status code the web-scraping path
                                    // sets on a successful download.
                                    parentRequest.CodEstatus = "5000";
                                    parentRequest.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;

                                    project.Solicitud_BAL.Save(parentRequest);

                                    // Once the parent is Finalizado, its control record is deleted
                                    // by IdSolicitud.
                                    project.ControlSolicitud_BAL.EliminarRegistro(parentRequest.IdSolicitud);
                                }
                            }
                        }
                    }
                }

                // Only the unfinished subset can have been moved to Finalizado in the loop above,
                // so this is true when every CFDI request is Finalizado, whether it was already
                // finished at the start or closed in this pass. If none were unfinished, the result
                // is false.
                if (solicitudes.Any() && unfinishedSolicitudes.Any())
                    return solicitudes.Count == solicitudes.Count(x => x.EstatusAuditaNET == SolicitudSAT.Status.Finalizado);

                return false;
            }
        }

        /// <summary>
        /// Agrega un registro a la bitácora de una solicitud de visualización
        /// </summary>
        /// <param name="userRequest">Solicitud de usuario</param>
        /// <param name="logType">Tipo de bitácora</param>
        /// <param name="step">Paso en el que se está</param>
        /// <param name="message">Mensaje en el que se está</param>
        /// <param name="findLast">Indica si se quiere buscar la última bitácora existente para modificarla en caso de que exista</param>
        /// <returns></returns>
        private CLS_ScheduledDocumentLog_Info SaveLog(CLS_SolicitudUsuario_Info userRequest, eLogType logType, string step, string message, bool findLast)
        {
            // Same as the overload below with the level fixed at UserAndSupport.
            CLS_ScheduledDocumentLog_BAL scheduledDocumentLogBAL = new CLS_ScheduledDocumentLog_BAL("");
            return scheduledDocumentLogBAL.SaveLog(userRequest, logType, step, message, findLast, eLogLevel.UserAndSupport);
        }

        /// <summary>
        /// Agrega un registro a la bitácora de una solicitud de visualización
        /// </summary>
        /// <param name="userRequest">Solicitud de usuario</param>
        /// <param name="logType">Tipo de bitácora</param>
        /// <param name="step">Paso en el que se está</param>
        /// <param name="message">Mensaje en el que se está</param>
        /// <param name="findLast">Indica si se quiere buscar la última bitácora existente para modificarla en caso de que exista</param>
        /// <returns></returns>
        private CLS_ScheduledDocumentLog_Info SaveLog(CLS_SolicitudUsuario_Info userRequest, eLogType logType, string step, string message, bool findLast, eLogLevel logLevel)
        {
            // Each call creates a new log BAL; findLast lets the BAL update the latest existing
            // entry instead of adding a new one.
            CLS_ScheduledDocumentLog_BAL scheduledDocumentLogBAL = new CLS_ScheduledDocumentLog_BAL("");
            return scheduledDocumentLogBAL.SaveLog(userRequest, logType, step, message, findLast, logLevel);
        }

        /// <summary>
        /// Ejecuta la descarga de una solicitud mediante web scraping
        /// </summary>
        /// <param name="project"></param>
        /// <param name="satRequest"></param>
        private void DownloadSATRequestByWebScraping(ProjectSettings project, CLS_SolicitudInfo satRequest)
        {
            //No es una peticion web scraping no realiza nada
            try
            {
                // The check sits inside the try, so even this early exit is covered by the outer
                // log handler.
                if (!satRequest.ByWebScraping)
                    return;
                bool errorEnDescarga = false;

                // Both the central and the project copy of the user request are loaded by
                // IdInterno, and every later status change is applied to both.
                CLS_SolicitudUsuario_Info centralUserRequestInfo = project.CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(satRequest.IdSolicitudUsuario);
                CLS_SolicitudUsuario_Info projectUserRequestInfo = project.ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(satRequest.IdSolicitudUsuario);
                // The label follows the central copy's flag and is used only in the log text.
                string webScrapingText = centralUserRequestInfo != null && centralUserRequestInfo.ByWebScraping ? "[Web Scraping]" : "[Web Service]";

                // Nothing is downloaded unless both copies exist and both are marked as scheduled.
                if (centralUserRequestInfo == null || projectUserRequestInfo == null || !centralUserRequestInfo.IsScheduled || !projectUserRequestInfo.IsScheduled)
                    return;

                // When both copies are Reagendada, the SAT request is discarded and saved without
                // trying a download.
                if (centralUserRequestInfo.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada && projectUserRequestInfo.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Reagendada)
                {
                    satRequest.EstatusAuditaNET = SolicitudSAT.Status.Descartada;
                    satRequest.Mensaje = "Solicitud descartada (Web Scraping)";
                    project.Solicitud_BAL.Save(satRequest);
                    return;
                }

                int totalComprobantes = 0;
                //Conexion al sistema php
                CLS_PhpWebScraping_BAL phpWebScrapingBAL = new CLS_PhpWebScraping_BAL(project.ProjectId, project.EbookConnectionString, "");
                CLS_Division_BAL divisionBAL = new CLS_Division_BAL(project.ProjectId, project.EbookConnectionString, "");
                var invoiceType = satRequest.InvoiceType == SATProcessCore.EntityObjects.Enums.SolicitudSAT.InvoiceType.Emited;
                // The expected invoice count is taken from daily data first, and from an average
                // only when the daily figure is zero; the bool passed is true for emitted
                // invoices.
                int numeroCFDIs = divisionBAL.CalculateTotalInvoicesByDaily(satRequest.FechaInicial, satRequest.FechaFinal, invoiceType);

                if (numeroCFDIs.Equals(0))
                {
                    numeroCFDIs = divisionBAL.CalculateTotalInvoicesByAverage(satRequest.FechaInicial, satRequest.FechaFinal, invoiceType);
                }

                // Availability is judged from the estimate before downloading, and this flag
                // decides both the final status and whether the user request is rescheduled.
                bool downloadAvailable = phpWebScrapingBAL.DownloadsAvailable(numeroCFDIs);

                try
                {
                    // The download runs even when availability is false; in that case a successful
                    // download still ends as Descartada.
                    totalComprobantes = phpWebScrapingBAL.DownloadAndImportXml(satRequest.FechaInicial, satRequest.FechaFinal, satRequest.InvoiceType, false);
                    satRequest.CodEstatus = "5000";
                    // When nothing is downloaded, the estimate is stored as the CFDI count, so a
                    // zero result records numeroCFDIs instead.
                    satRequest.NumeroCFDIs = totalComprobantes == 0 ? numeroCFDIs : totalComprobantes;
                    if (downloadAvailable)
                    {
                        satRequest.EstatusAuditaNET = SolicitudSAT.Status.Finalizado;
                        satRequest.Mensaje = "Solicitud descargada mediante Web Scraping";
                    }
                    else
                    {
                        satRequest.EstatusAuditaNET = SolicitudSAT.Status.Descartada;
                        satRequest.Mensaje = "Solicitud descartada (Web Scraping)";
                    }



                }
                catch (Exception ex)
                {
                    errorEnDescarga = true;
                    satRequest.CodEstatus = "999";
                    satRequest.Mensaje = ex.Message;
                    // A failed download becomes ErrorInterno when downloads were available and
                    // Expirada when they were not.
                    satRequest.EstatusAuditaNET = downloadAvailable ? SolicitudSAT.Status.ErrorInterno : SolicitudSAT.Status.Expirada;
                }
                finally
                {
                    // The SAT request is saved on success and on failure; if this save throws, the
                    // outer catch logs it and the user requests are left unchanged.
                    project.Solicitud_BAL.Save(satRequest);
                }

                bool reschedule = false;

                // With availability, the user request copies are stopped on error or completed on
                // success; without it, they are handed to rescheduling.
                if (downloadAvailable)
                {
                    if (errorEnDescarga)
                    {
                        centralUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        projectUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;

                        project.CentralSolicitudUsuario_BAL.Save(centralUserRequestInfo);
                        project.ProjectSolicitudUsuario_BAL.Save(projectUserRequestInfo);

                        // findLast is false, so a new error entry is always added.
                        SaveLog(centralUserRequestInfo, eLogType.Error, "Deteniendo Solicitud", String.Format("La solicitud de {0} se ha detenido {1}", centralUserRequestInfo.TipoComprobante, webScrapingText), false);
                    }
                    else
                    {
                        centralUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        projectUserRequestInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;

                        // Completion sets progress to 100 and stores the actual downloaded count,
                        // which can be zero even when an estimate was stored on the SAT request.
                        centralUserRequestInfo.PorcentajeDescarga = 100;
                        centralUserRequestInfo.TotalComprobantes = totalComprobantes;

                        projectUserRequestInfo.PorcentajeDescarga = 100;
                        projectUserRequestInfo.TotalComprobantes = totalComprobantes;

                        project.CentralSolicitudUsuario_BAL.Save(centralUserRequestInfo);
                        project.ProjectSolicitudUsuario_BAL.Save(projectUserRequestInfo);

                        SaveLog(centralUserRequestInfo, eLogType.Information, "Procesando Solicitud", String.Format("La solicitud de {0} se ha completado {1}", centralUserRequestInfo.TipoComprobante, webScrapingText), true);
                    }

                    eLogType logType = errorEnDescarga ? eLogType.Error : eLogType.Information;
                    string logMessage = String.Format("La solicitud se ha {0} {1}", errorEnDescarga ? "detenido" : "descargado mediante Web Scraping", webScrapingText);
                    // A second entry at Support level is written for both outcomes, worded as
                    // stopped or downloaded.
                    SaveLog(centralUserRequestInfo, logType, "Descargando por Web Scraping", logMessage, false, eLogLevel.Support);
                }
                else
                {
                    reschedule = true;
                    // Rescheduling is asked to change the user request status, and its result is
                    // not used.
                    RescheduleUserRequest(centralUserRequestInfo, true);
                }

                if (!reschedule)
                {
                    // The central copy is saved again through SaveSolicitudUsuario only when it
                    // was not rescheduled.
                    project.CentralSolicitudUsuario_BAL.SaveSolicitudUsuario(centralUserRequestInfo);
                }
            }
            catch (Exception ex)
            {
                // The log file name joins the SAT request's Id, IdSolicitud and
                // IdSolicitudUsuario, so each request writes to its own file.
                Funciones.Log("DownloadSATRequestByWebScraping: " + ex.Message, $"DownloadSATRequestByWebScraping-{satRequest.Id}-{satRequest.IdSolicitud}-{satRequest.IdSolicitudUsuario}.txt");
            }
        }

    }

}
