/*
 * Keeps the download state of user requests for the monitored SAT projects up to date, and runs
 * the scheduled service tasks. CheckingAvanceDescarga starts one task per monitored project; each
 * runs ExecutePorcentajeDescarga, which recalculates a request's percentage, sets Completado or
 * Detenido from the SAT requests under it, and writes both the project copy and the central copy
 * of the request. CheckingTray and CheckingTask are single checks that clear their own busy flag
 * (_bCheckingTray, _bCheckingTask) in a finally block. CheckingListas and ListasVacias work on the
 * four pending lists of SAT requests that the class shares. ExecuteDefaultTasks turns each
 * configured task into a schedule check and starts the due ones in the background.
 */
#region Librerias

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using static LORVAVEX.EVRERA.GLOBAL;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.Configuration;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Linq;
using System.ServiceProcess;
using System.Threading;
using System.Threading.Tasks;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info;
using static SATProcessCore.Global.Funciones;

#endregion Librerias

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        /// <summary>
        /// Verificación de la bandeja para detectar si se deshabilito u obtener su estatus
        /// </summary>
        private void CheckingTray()
        {
            // Any exception from the tray check is only logged, so the finally block still runs
            // and resets the flag.
            try
            {
                Thread.Sleep(100);
                CLS_Tray_BAL.VerifyTray();
            }
            catch (Exception ex1)
            {
                Log("CheckingTray: " + ex1.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
            finally
            {
                // The flag is cleared only after the configured wait, so it stays set during the
                // pause as well as during the check.
                Thread.Sleep(TiempoEspera);
                _bCheckingTray = false;
            }
        }

        /// <summary>
        /// Actualiza el porcentaje de descarga de las solicitudes aprobadas, pendientes o en proceso
        /// </summary>
        private void CheckingAvanceDescarga()
        {
            // A failure in one project does not stop the others, because each project gets its own
            // task and ExecutePorcentajeDescarga catches its own exceptions.
            try
            {
                List<Task> lstTasks = new List<Task>();
                foreach (ProjectSettings projectSettings in CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    // From C# 5 on, the foreach variable is a new variable on each pass, so each
                    // lambda captures its own projectSettings and not the last one.
                    lstTasks.Add(Task.Factory.StartNew(new Action(() =>
                    {
                        ExecutePorcentajeDescarga(projectSettings);
                    })));
                }

                try
                {
                    // Blocks until every project task has ended; if any task faulted, WaitAll
                    // throws an AggregateException, which is logged here so the outer finally
                    // still runs normally.
                    Task.WaitAll(lstTasks.ToArray());
                }
                catch (Exception ex1)
                {
                    Log("Task.WaitAll: " + ex1.Message, "CheckingPorcentajeDescarga");
                }

            }
            catch (Exception ex)
            {
                Log("CheckingPorcentajeDescarga: " + ex.Message, "CheckingAvanceDescarga");
            }
            finally
            {
                // Waits a fixed 10 seconds before clearing the busy flag, which sets the shortest
                // gap between two percentage passes.
                Thread.Sleep(10000);
                _bCheckingPorcentajeDescarga = false;
            }
        }

        /// <summary>
        /// For one project, walks each user request that is due for a percentage update and keeps
        /// two copies in step: su from the project store and solicitudUsuarioCentral from the
        /// central store, looked up by IdInterno. Each branch below ends by saving both copies.
        /// Exceptions for a single request mark it Detenido; other exceptions end the pass for the
        /// whole project and are only logged.
        /// </summary>
        private void ExecutePorcentajeDescarga(ProjectSettings projectSettings)
        {
            try
            {
                CLS_SolicitudUsuario_BAL bal = projectSettings.CentralSolicitudUsuario_BAL;
                CLS_SolicitudUsuario_BAL projectSolicitudUsuario_BAL = projectSettings.ProjectSolicitudUsuario_BAL;
                CLS_Solicitud_BAL solicitudSat_BAL = projectSettings.Solicitud_BAL;

                List<CLS_SolicitudUsuario_Info> solicitudesUsuario = projectSolicitudUsuario_BAL.GetSolicitudesUsuarioParaPorcentaje(projectSettings.ProjectId);

                // With no requests to update, the method returns before the log header is written
                // or the daily CFDI BAL is created.
                if (!solicitudesUsuario.Any())
                    return;

                SATProcessCore.Global.Funciones.Log("-------------------- CALCULO DE PORCENTAJES --------------------", "Porcentaje_Descarga");
                // Split (Dividida) and expired (Expirada) SAT requests are left out of every count
                // below, so only live requests decide whether a user request is finished.
                Predicate<CLS_SolicitudInfo> p = x => x.EstatusAuditaNET != SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Dividida && x.EstatusAuditaNET != SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Expirada;
                CLS_SatCfdiDiario_BAL satDailyBAL = new CLS_SatCfdiDiario_BAL(projectSettings.EbookConnectionString);
                foreach (CLS_SolicitudUsuario_Info su in solicitudesUsuario)
                {
                    string strWebMethod = su.ByWebScraping ? "[Web Scraping]" : "[Web Service]";
                    // This lookup is outside the per-request try, so an exception here goes to the
                    // outer catch and ends the loop for the rest of this project's requests.
                    CLS_SolicitudUsuario_Info solicitudUsuarioCentral = bal.GetEntityObjectByIdInterno(su.IdInterno);
                    try
                    {
                        double porcentajeDescarga = projectSolicitudUsuario_BAL.CalcularPorcentajeDescargaBySolicitud(su);

                        // A result of -1 skips the request with nothing saved, so neither copy of
                        // the request is changed on this pass.
                        if (porcentajeDescarga.Equals(-1))
                            continue;

                        su.PorcentajeDescarga = porcentajeDescarga;
                        solicitudUsuarioCentral.PorcentajeDescarga = porcentajeDescarga;

                        // A scheduled request that is at 0% because its metadata has not been
                        // downloaded gets a note to explain the zero; its status does not change.
                        if (porcentajeDescarga.Equals(0) && su.IsScheduled && !su.DownloadedMetadata)
                        {
                            su.Mensaje = "Sin metadatos disponibles para calcular el porcentaje de avance.";
                            solicitudUsuarioCentral.Mensaje = "Sin metadatos disponibles para calcular el porcentaje de avance.";
                        }

                        SATProcessCore.Global.Funciones.Log(string.Format("{0} | {1} | {2} | Repaso: {3} | {4}%", solicitudUsuarioCentral.NombreProyecto, solicitudUsuarioCentral.IdInterno, solicitudUsuarioCentral.TipoComprobante, solicitudUsuarioCentral.IsACheck, solicitudUsuarioCentral.PorcentajeDescarga), "Porcentaje_Descarga");
                        List<CLS_SolicitudInfo> lstSolicitudesSAT = solicitudSat_BAL.GetSolicitudesSATByIdInterno(su.IdInterno)?.FindAll(p);
                        // With no live SAT requests there is nothing to count, so only the new
                        // percentage and message are stored.
                        if (lstSolicitudesSAT == null || !lstSolicitudesSAT.Any())
                        {
                            bal.Save(solicitudUsuarioCentral);
                            projectSolicitudUsuario_BAL.Save(su);
                            continue;
                        }

                        // Stopped SAT requests are checked first. Any one that can be resolved
                        // lets the user request go on to the normal counting below.
                        List<CLS_SolicitudInfo> lstPendingRequests = lstSolicitudesSAT.FindAll(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Detenido);
                        if (lstPendingRequests.Any())
                        {
                            bool bIsStopped = true;
                            foreach (CLS_SolicitudInfo solicitudSat in lstPendingRequests)
                            {
                                List<CLS_SolicitudInfo> lstSolicitudesByPagination = solicitudSat_BAL.GetChildSATRequests(solicitudSat);
                                // A stopped request with no children ends the scan, so later
                                // stopped requests in the list are not checked on this pass.
                                if (!lstSolicitudesByPagination.Any())
                                    break;

                                if (lstSolicitudesByPagination.Count == lstSolicitudesByPagination.Count(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado))
                                {
                                    solicitudSat.Mensaje = "Solicitud dividida por error y finalizada correctamente";
                                    solicitudSat.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado;
                                    solicitudSat_BAL.Save(solicitudSat);
                                    solicitudSat.EstatusAuditaNET = SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado;
                                    bIsStopped = false;
                                }
                            }

                            // Reached only when no stopped request was resolved. The user request
                            // is marked Detenido in both stores, and the central copy is also
                            // written through SaveSolicitudUsuario.
                            if (bIsStopped)
                            {
                                solicitudUsuarioCentral.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                bal.Save(solicitudUsuarioCentral);
                                su.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                projectSolicitudUsuario_BAL.Save(su);
                                bal.SaveSolicitudUsuario(solicitudUsuarioCentral);
                                
                                SaveLog(su, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Error, "Deteniendo Solicitud", string.Format("La solicitud de {0} se ha detenido {1}", solicitudUsuarioCentral.TipoComprobante, strWebMethod), false);
                                continue;
                            }
                        }

                        // Example: 5 live SAT requests, of which 3 are Finalizado and 2 are
                        // Descartada, give requests = 5, finished = 3 and discarded = 2.
                        int requests = lstSolicitudesSAT.Count;
                        int finished = lstSolicitudesSAT.Count(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado);
                        int discarded = lstSolicitudesSAT.Count(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Descartada);
                        // With the numbers above, a scheduled request meets this test (2 > 0 and 5
                        // == 3 + 2). It is then rescheduled rather than completed, and the loop
                        // moves on without the save and daily squaring at the end.
                        if (solicitudUsuarioCentral.IsScheduled && discarded > 0 && requests == finished + discarded)
                        {
                            // Only when rescheduling reports ImpossibleToReschedule is the request
                            // marked Detenido and saved; for any other result nothing is saved
                            // here.
                            if (RescheduleUserRequest(solicitudUsuarioCentral, true, "") == SATProcessCore.EntityObjects.Enums.DownloadCenter.eReschedulingStatus.ImpossibleToReschedule)
                            {
                                solicitudUsuarioCentral.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                su.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                bal.Save(solicitudUsuarioCentral);
                                projectSolicitudUsuario_BAL.Save(su);
                            }

                            continue;
                        }

                        SATProcessCore.Global.Funciones.Log(string.Format("SOLICITUDES SAT: {0}", requests), "Porcentaje_Descarga");
                        SATProcessCore.Global.Funciones.Log(string.Format("FINALIZADAS SAT: {0}", finished), "Porcentaje_Descarga");

                        if (requests == finished)
                        {
                            SATProcessCore.BusinessLayer.SATWSProcess.CLS_VerificacionCFDIBAL verificationBal = new SATProcessCore.BusinessLayer.SATWSProcess.CLS_VerificacionCFDIBAL(projectSettings.EbookConnectionString, CLS_ServiceSettings.CentralConnectionString)
                            {
                                ProjectID = projectSettings.ProjectId,
                                ExecutionPath = SATProcessCore.Global.CLS_ServiceSettings.PathExecute
                            };
                            int missingInvoices = 0;
                            bool bFromWS = false;

                            try
                            {
                                List<SATProcessCore.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo> lstSatCfdiDiario = satDailyBAL.GetEntityObjectByRankType(su.FechaInicial, su.FechaFinal, (int)su.TipoComprobante);
                                // The day count treats FechaFinal as the last second of its day.
                                // For example, 1 Jan 00:00:00 to 31 Jan 23:59:59 becomes 1 Jan to
                                // 1 Feb 00:00:00, which is 31 days.
                                int daysBewteenDates = (su.FechaFinal.AddSeconds(1) - su.FechaInicial).Days;
                                // The daily CFDI status counts as complete only when there is one
                                // record for each day in the range, so 31 records for the January
                                // example.
                                bool bSatCfdiDailyStatusComplete = lstSatCfdiDiario.Any() && lstSatCfdiDiario.Count == daysBewteenDates;

                                // The missing-invoice check runs only when the request expects
                                // some vouchers and metadata exists, either downloaded or shown by
                                // a complete daily status. If it is skipped, missingInvoices stays
                                // 0.
                                if (solicitudUsuarioCentral.TotalComprobantes != 0 && (solicitudUsuarioCentral.DownloadedMetadata || bSatCfdiDailyStatusComplete))
                                {
                                    verificationBal.ValidateMissingInvoices(su);

                                    lstSolicitudesSAT = solicitudSat_BAL.GetSolicitudesSATByIdInterno(su.IdInterno)?.FindAll(p);
                                    missingInvoices = verificationBal.GetTotalMissingInvoices(su);
                                    bFromWS = missingInvoices < 0;
                                    SATProcessCore.Global.Funciones.Log(string.Format("CFDI FALTANTES: {0}", missingInvoices), "Porcentaje_Descarga");
                                }
                            }
                            catch (Exception exVerification)
                            {
                                // If verification fails, only the percentage and message are
                                // saved. The status is not changed and daily squaring is skipped
                                // for this request.
                                SATProcessCore.Global.Funciones.Log(string.Format("Error: {0} | Solicitud: {1}", exVerification.Message, su.Id), "ErroresPorcentaje");
                                bal.Save(solicitudUsuarioCentral);
                                projectSolicitudUsuario_BAL.Save(su);
                                continue;
                            }

                            // The status is decided only if the reload did not change the number
                            // of live SAT requests. When verification was skipped, the list is the
                            // same one and the counts match.
                            if (requests == lstSolicitudesSAT.Count)
                            {
                                missingInvoices = Math.Abs(missingInvoices);
                                if (missingInvoices > 0)
                                {
                                    solicitudUsuarioCentral.Mensaje = string.Format("No se pudieron descargar {0} CFDIs en {1}", missingInvoices, bFromWS ? "gMetadatosSAT" : "gMaestraSAT");
                                    su.Mensaje = string.Format("No se pudieron descargar {0} CFDIs en {1}", missingInvoices, bFromWS ? "gMetadatosSAT" : "gMaestraSAT");
                                }

                                // For a check run (IsACheck), any missing invoice sends an alert
                                // and stops the request, whatever the count.
                                if (su.IsACheck && missingInvoices > 0)
                                {
                                    verificationBal.SendAlertForIncompleteInvoices(su, missingInvoices);
                                    solicitudUsuarioCentral.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                    su.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                }
                                else
                                {
                                    // Completado is set first and then kept only when nothing is
                                    // missing. When invoices are missing on a request that is not
                                    // a check, the else branch below turns it to Detenido.
                                    solicitudUsuarioCentral.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                                    su.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                                    if (missingInvoices == 0)
                                    {
                                        solicitudUsuarioCentral.PorcentajeDescarga = 100;
                                        solicitudUsuarioCentral.Mensaje = string.Empty;

                                        su.PorcentajeDescarga = 100;
                                        su.Mensaje = string.Empty;

                                        SaveLog(su, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Information, "Procesando Solicitud", string.Format("La solicitud de {0} se ha completado {1}", su.TipoComprobante, strWebMethod), true);

                                        // Only a scheduled child request, with a document id and a
                                        // parent reference, passes completion on to its parent.
                                        if (solicitudUsuarioCentral.IsScheduled && solicitudUsuarioCentral.ScheduledDocumentID > 0 && !string.IsNullOrWhiteSpace(solicitudUsuarioCentral.ParentUserRequest))
                                        {
                                            CompleteParentRequest(solicitudUsuarioCentral);
                                        }

                                        SATProcessCore.Global.Funciones.Log("SOLICITUD COMPLETADA", "Porcentaje_Descarga");
                                    }
                                    else
                                    {
                                        solicitudUsuarioCentral.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                        su.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                        SaveLog(su, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Error, "Deteniendo Solicitud", string.Format("La solicitud de {0} se ha detenido {1}", su.TipoComprobante, strWebMethod), false);
                                    }
                                }
                            }
                        }

                        // Both copies are saved with whatever percentage, message and status the
                        // branches above left, and daily squaring then runs for this voucher type.
                        bal.Save(solicitudUsuarioCentral);
                        projectSolicitudUsuario_BAL.Save(su);

                        ExecuteDailySquaringByInvoiceType(solicitudUsuarioCentral, projectSettings);
                    }
                    catch (Exception e)
                    {
                        SATProcessCore.Global.Funciones.Log(string.Format("Error: {0} | Solicitud: {1}", e.Message, su.Id), "ErroresPorcentaje");

                        // Any failure while handling one request stops it. The exception message
                        // is stored on both copies, so the next request in the loop is still
                        // handled.
                        solicitudUsuarioCentral.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        solicitudUsuarioCentral.Mensaje = e.Message;
                        bal.Save(solicitudUsuarioCentral);
                        su.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        su.Mensaje = e.Message;
                        projectSolicitudUsuario_BAL.Save(su);
                        bal.SaveSolicitudUsuario(solicitudUsuarioCentral);
                        
                        SaveLog(su, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Error, "Deteniendo Solicitud", string.Format("La solicitud de {0} se ha detenido {1}", su.TipoComprobante, strWebMethod), false);
                    }
                }
            }
            catch (Exception e)
            {
                SATProcessCore.Global.Funciones.Log("Error: " + e.Message, "ExecuteProcentajeDescarga");
            }
        }

        /// <summary>
        /// Verificación de las listas para eliminar de estas las solicitudes que se deshabilitaron
        /// </summary>
        /// <param name="FindSolicitud"></param>
        private void CheckingListas(CLS_SolicitudInfo FindSolicitud)
        {
            // Runs the same check on each of the three pending lists: the download, extraction and
            // import lists.
            CLS_SolicitudInfo DescargaPendiente = _DescargasPendientes.FindByIdAndIdProject(FindSolicitud.Id, FindSolicitud.ProjectId);
            if (DescargaPendiente != null)
            {
                // If the pending copy's status differs from the request's current status, the copy
                // is dropped from its own list. If the status is the same, the request is dropped
                // from _SolicitudesPendientes instead.
                if (FindSolicitud.EstatusAuditaNET != DescargaPendiente.EstatusAuditaNET)
                {
                    _DescargasPendientes.Remove(DescargaPendiente.Id, DescargaPendiente.ProjectId);
                }
                else
                    _SolicitudesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
            }

            // The lists are checked separately, so a request found in more than one of them can be
            // removed from several lists in one call.
            CLS_SolicitudInfo ExtraccionPendiente = _ExtraccionesPendientes.FindByIdAndIdProject(FindSolicitud.Id, FindSolicitud.ProjectId);
            if (ExtraccionPendiente != null)
            {
                if (ExtraccionPendiente.EstatusAuditaNET != FindSolicitud.EstatusAuditaNET)
                {
                    _ExtraccionesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
                }
                else
                    _SolicitudesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
            }

            CLS_SolicitudInfo ImportacionPendiente = _ImportacionesPendientes.FindByIdAndIdProject(FindSolicitud.Id, FindSolicitud.ProjectId);
            if (ImportacionPendiente != null)
            {
                if (ImportacionPendiente.EstatusAuditaNET != FindSolicitud.EstatusAuditaNET)
                {
                    _ImportacionesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
                }
                else
                    _SolicitudesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
            }
        }

        /// <summary>
        /// Para detectar si las listas están vacias
        /// </summary>
        /// <returns></returns>
        private bool ListasVacias()
        {
            // Returns true only when all four pending lists are empty; a single entry in any of
            // them gives false.
            return (_SolicitudesPendientes.Count() <= 0 && _DescargasPendientes.Count() <= 0 && _ExtraccionesPendientes.Count() <= 0 && _ImportacionesPendientes.Count() <= 0);
        }

        /// <summary>
        /// Verificación de las tareas programadas
        /// </summary>
        private void CheckingTask()
        {
            // Any exception from the task check is only logged, so the busy flag is still reset.
            try
            {
                Thread.Sleep(100);
                ExecuteDefaultTasks();
            }
            catch (Exception ex1)
            {
                Log("CheckingTask: " + ex1.Message, "VerifyTasks");
            }
            finally
            {
                // Unlike the tray and percentage checks, this one waits only 1 ms before clearing
                // its flag.
                Thread.Sleep(1);
                _bCheckingTask = false;
            }
        }

        /// <summary>
        /// Each task that is due is first marked Executing and saved through ExecutionBal, and then
        /// started on a background task without waiting for it. Exceptions inside those tasks are
        /// not caught by this method's catch.
        /// </summary>
        private void ExecuteDefaultTasks()
        {
            try
            {
                // With no configuration or no configured tasks, the method returns and nothing is
                // checked.
                if (ConfigurationInfo == null || ConfigurationInfo.Tasks == null || ConfigurationInfo.Tasks.Count <= 0)
                    return;

                foreach (SATProcessCore.EntityObjects.Configuration.Service.CLS_Task_Info iTask in ConfigurationInfo.Tasks)
                {
                    // Tasks of type Cierres_Mensuales or Verificacion_Cancelados are never started
                    // from this loop.
                    if (iTask.ProcessType == SATProcessCore.EntityObjects.Enums.eProcessType.Cierres_Mensuales || iTask.ProcessType == SATProcessCore.EntityObjects.Enums.eProcessType.Verificacion_Cancelados)
                        continue;

                    // TaskKey joins the process type and the project code with an underscore, and
                    // every task uses the PrimerDia monthly rule whatever its configuration says.
                    CLS_ScheduledTask_Info ScheduledTaskInfo = new CLS_ScheduledTask_Info()
                    {
                        Key = iTask.Key,
                        TaskKey = string.Format("{0}_{1}", iTask.ProcessType, CONFIG.ProjectCode),
                        Retries = iTask.Retries,
                        RetryTime = iTask.RetryTime,
                        Time = iTask.ExecutionTime,
                        Periodicity = iTask.Periodicity,
                        DaysOfWeek = iTask.DaysOfWeek,
                        DaysOfMonth = iTask.DaysOfMonth,
                        MonthRule = ServerZeroCore.Global.Enumeradores.eReglasMensuales.PrimerDia
                    };
                    CLS_Execution_Info ExecutionInfo = ExecutionBal.IsTimeToExecuteTask(ScheduledTaskInfo);

                    // A null answer is treated as not due, so tasks the execution check cannot
                    // answer for are skipped.
                    if (ExecutionInfo == null || !ExecutionInfo.IsTimeToExecute)
                        continue;

                    // The time and the Executing flag are saved before the work starts, so the
                    // saved record shows a run in progress while the background task is still
                    // working.
                    ExecutionInfo.LastExecution = DateTime.Now;
                    ExecutionInfo.Executing = true;

                    ExecutionBal.SaveFile(ExecutionInfo);

                    CLS_PerformTask_BAL PerformTask_BAL = null;
                    // The task's Key picks which CLS_PerformTask_BAL operation to run. Any key not
                    // listed here falls to the general PerformTask, which also receives the whole
                    // configuration.
                    switch (ScheduledTaskInfo.Key)
                    {
                        case "178cb3b0-9b6c-41d0-bd45-da5d8a59c301":
                            PerformTask_BAL = new CLS_PerformTask_BAL();
                            Task.Factory.StartNew(() =>
                            {
                                PerformTask_BAL.PerformCierre(iTask, ExecutionInfo);
                            });
                            break;
                        case "7753e986-a80f-4cfb-bbac-32e81e1356d4":
                        // Both keys in this case run daily squaring; only the first one goes on to
                        // fill missing periods afterwards.
                        case "6e81c2a4-b7af-4e5d-b055-de8f9f4ac8ff":
                            PerformTask_BAL = new CLS_PerformTask_BAL();
                            Task.Factory.StartNew(() =>
                            {
                                SATProcessCore.EntityObjects.CLS_Bitacora_Info bitacora = PerformTask_BAL.PerformDailySquares(ScheduledTaskInfo.Key, ExecutionInfo);

                                // Missing periods are filled only when daily squaring returned a
                                // log with at least one detail entry.
                                if (ScheduledTaskInfo.Key == "7753e986-a80f-4cfb-bbac-32e81e1356d4" && bitacora != null && bitacora.Detalles != null && bitacora.Detalles.Any())
                                {
                                    string processCode = "FILL_MISSING_PERIODS";
                                    SATProcessCore.EntityObjects.CLS_Bitacora_Info bitacoraFillMissingPeriods = PerformTask_BAL.PerformFillMissingPeriods(bitacora, processCode);
                                
                                    foreach (ProjectSettings project in CLS_ServiceSettings.ProjectsMonitored.Values)
                                    {
                                        try
                                        {
                                            // A project is re-verified only if the
                                            // fill-missing-periods result has a successful detail
                                            // entry for its ProjectId; projects with no entry or a
                                            // failed one are skipped.
                                            SATProcessCore.EntityObjects.CLS_Bitacora_Info bitacoraProyecto = bitacoraFillMissingPeriods?.Detalles?.Find(x => x.IdProject == project.ProjectId);
                                            if (bitacoraProyecto == null || !bitacoraProyecto.Success)
                                                continue;
                                            
                                            // Errors while verifying one project are swallowed by
                                            // the empty catch, so the remaining projects are still
                                            // verified.
                                            VerificateUserRequestsAndSatRequestsStatus(project, true);
                                        }
                                        catch
                                        {
                                            
                                        }
                                    }
                                }
                            });
                            break;
                        case "8255b18d-66da-40cf-94f2-2e8e6f87539b":
                            PerformTask_BAL = new CLS_PerformTask_BAL();
                            Task.Factory.StartNew(() =>
                            {
                                PerformTask_BAL.PerformDownloadParametersByWS(iTask, ExecutionInfo);
                            });
                            break;
                        default:
                            PerformTask_BAL = new CLS_PerformTask_BAL();
                            Task.Factory.StartNew(() =>
                            {
                                PerformTask_BAL.PerformTask(iTask, ExecutionInfo, ConfigurationInfo);
                            });
                            break;
                    }
                }
            }
            catch (Exception ex1)
            {
                // Only errors raised while building or starting the tasks reach this log; failures
                // inside the started tasks do not.
                Log("ExecuteDefaultTasks: " + ex1.Message, "VerifyTasks");
            }
        }
    }
}
