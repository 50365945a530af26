/*
 * Runs two polling passes over the monitored projects: one downloads CFDI metadata for pending
 * user requests, the other counts vouchers or splits scheduled requests into SAT requests. Each
 * pass picks at most one request per project, starts one task per picked request and waits for all
 * of them. It then pauses for TiempoEspera and clears its busy flag (_bCheckingMetadatos or
 * _bCheckingConteoXML). Every user request has a central copy and a project copy, both found by
 * IdInterno; the workers change both and save each through its own handler. Exceptions are caught
 * and logged, so one failing request does not stop the other tasks.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer.Divisions;
using SATProcessCore.BusinessLayer.SATWSProcess;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        #region metodos

        /// <summary>
        /// Collects at most one pending CFDI metadata request per monitored project into the
        /// ListDescargaMetadatos field, runs DescargarMetadatos for each on its own task, and
        /// returns only after all tasks end and the pause has elapsed.
        /// </summary>
        private void CheckingDescargaMetadatos()
        {
            try
            {
                System.Threading.Thread.Sleep(100);
                // ProjectsMonitored is keyed by project id: its values are walked here, and the
                // indexer below maps a request's IdProject back to its settings.
                foreach (SATProcessCore.BusinessLayer.Service.ProjectSettings project in SATProcessCore.Global.CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    // Once the list holds one entry per project, no project can add another, so
                    // the remaining queries are skipped; with 3 projects the loop stops after the
                    // third entry.
                    if (ListDescargaMetadatos.Count == SATProcessCore.Global.CLS_ServiceSettings.ProjectsMonitored.Count)
                        break;

                    // Only the first request returned for a project is processed in this pass; the
                    // rest wait for later passes.
                    List<CLS_SolicitudUsuario_Info> SolicitudesUsuario = project.ProjectSolicitudUsuario_BAL.GetSolicitudUsuarioMetadata(CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI);
                    if (SolicitudesUsuario != null && SolicitudesUsuario.Any())
                    {
                        // Keeps the rule of one request per project, so two tasks never work on
                        // the same project at once.
                        if (ListDescargaMetadatos.Find(x => x.IdProject == project.ProjectId) == null)
                            ListDescargaMetadatos.Add(SolicitudesUsuario[0]);
                    }
                }

                if (ListDescargaMetadatos != null && ListDescargaMetadatos.Any())
                {
                    var tasks = new List<Task>();
                    for (int i = 0; i < ListDescargaMetadatos.Count; i++)
                    {
                        // The for variable is shared by every iteration, so each lambda captures
                        // its own copy; without it, tasks starting late could read an index equal
                        // to Count and fail.
                        int indice = i;
                        // The settings are resolved here on the polling thread; an IdProject
                        // missing from ProjectsMonitored throws and ends the whole pass in the
                        // outer catch.
                        SATProcessCore.BusinessLayer.Service.ProjectSettings projectSettings = SATProcessCore.Global.CLS_ServiceSettings.ProjectsMonitored[ListDescargaMetadatos[indice].IdProject];

                        tasks.Add(Task.Factory.StartNew(() =>
                        {
                            // The task reads the shared list by index, so the list must not change
                            // until WaitAll returns, which is why it is cleared only in the
                            // finally below.
                            DescargarMetadatos(ListDescargaMetadatos[indice], projectSettings);
                        }));
                        System.Threading.Thread.Sleep(10);
                    }
                    try
                    {
                        // WaitAll waits for every task before throwing an AggregateException for
                        // those that faulted; only that exception's message is logged.
                        Task.WaitAll(tasks.ToArray());
                    }
                    catch (Exception ex)
                    {
                        SATProcessCore.Global.Funciones.Log("Task.WaitAll: " + ex.Message, "CheckingDescargaMetadatos");
                    }
                    finally
                    {
                        // Emptying the field lets the next pass rebuild the selection from the
                        // current database state.
                        if (ListDescargaMetadatos.Count > 0)
                            ListDescargaMetadatos.Clear();

                    }
                }
            }
            catch (Exception ex)
            {
                SATProcessCore.Global.Funciones.Log("CheckingDescargaMetadatos: " + ex.Message, "CheckingDescargaMetadatos");
            }
            finally
            {
                // The busy flag stays set during the TiempoEspera pause and is reset even when an
                // exception was logged above.
                System.Threading.Thread.Sleep(TiempoEspera);
                _bCheckingMetadatos = false;
            }
        }

        /// <summary>
        /// Moves one user request through metadata download: marks both copies as processing, then
        /// follows exactly one path, stopping it when all its SAT requests are stopped, handling a
        /// check, handling a scheduled request, or running the normal download, before updating
        /// status and totals on both copies.
        /// </summary>
        private void DescargarMetadatos(CLS_SolicitudUsuario_Info SolicitudUsuario, SATProcessCore.BusinessLayer.Service.ProjectSettings projectSettings)
        {
            int ProjectId = SolicitudUsuario.IdProject;
            CLS_SolicitudUsuario_BAL CentralSolicitudUsuario_BAL = projectSettings.CentralSolicitudUsuario_BAL;
            CLS_SolicitudUsuario_BAL ProjectSolicitudUsuario_BAL = projectSettings.ProjectSolicitudUsuario_BAL;
            CLS_Solicitud_BAL Solicitud_BAL = projectSettings.Solicitud_BAL;
            CLS_VerificacionCFDIBAL VerificacionCFDIBAL = projectSettings.VerificacionCFDIBAL;
            // This label appears only in the log texts, marking whether the request was made by
            // web scraping or through the web service.
            string MetodoDescarga = (SolicitudUsuario.ByWebScraping ? "[Web Scraping]" : "[Web Service]");
            try
            {
                // Both copies are read fresh by IdInterno, so the status changes below start from
                // the stored state rather than from the object passed in.
                CLS_SolicitudUsuario_Info SolicitudUsuarioCentralInfo = CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                CLS_SolicitudUsuario_Info SolicitudUsuarioInfo = ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                // One timestamp is shared so that both copies get the same ProcessingStartDate.
                DateTime now = Funciones.GetDateTimeNow();
                if (SolicitudUsuarioCentralInfo != null)
                {
                    SolicitudUsuarioCentralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                    // The start date is stamped only the first time a check is processed; a later
                    // pass leaves it unchanged while it is no longer DateTime.MinValue.
                    if (SolicitudUsuarioCentralInfo.ProcessingStartDate == DateTime.MinValue && SolicitudUsuarioCentralInfo.IsACheck)
                        SolicitudUsuarioCentralInfo.ProcessingStartDate = now;

                    CentralSolicitudUsuario_BAL.Save(SolicitudUsuarioCentralInfo);
                    SATProcessCore.Global.Funciones.Log("Metadatos. Solicitud usuario Central procesando", "Solicitud_" + SolicitudUsuario.IdInterno);
                }
                if (SolicitudUsuarioInfo != null)
                {
                    SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Procesando;
                    if (SolicitudUsuarioInfo.ProcessingStartDate == DateTime.MinValue && SolicitudUsuarioInfo.IsACheck)
                        SolicitudUsuarioInfo.ProcessingStartDate = now;

                    ProjectSolicitudUsuario_BAL.Save(SolicitudUsuarioInfo);
                    SATProcessCore.Global.Funciones.Log("Metadatos. Solicitud " + SolicitudUsuario.NombreProyecto + " procesando", "Solicitud_" + SolicitudUsuario.IdInterno);
                }

                // From here SolicitudUsuarioInfo is dereferenced without a null test, so a request
                // with no project copy reaches the catch block.
                SaveLog(SolicitudUsuarioInfo, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Information
                , "Procesando Solicitud", string.Format("La solicitud de {0} se ha iniciado {1}", SolicitudUsuarioInfo.TipoComprobante, MetodoDescarga), true);

                // The SAT requests already created for this user request decide whether it must
                // stop before any download is tried.
                List<CLS_SolicitudInfo> Lst = Solicitud_BAL.GetSolicitudesMetadataByIdInterno(SolicitudUsuarioInfo.IdInterno);
                if (Lst.Any())
                {
                    int count = Lst.Count;
                    // The request is stopped only when every SAT request is stopped; for example,
                    // 3 stopped out of 3 stops it, 2 out of 3 carries on, and an empty list skips
                    // this test.
                    int id = Lst.Count(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Detenido);
                    if (count == id)
                    {
                        if (SolicitudUsuarioCentralInfo != null)
                        {
                            SolicitudUsuarioCentralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                            // The message of the last SAT request in the list is copied onto both
                            // copies as the reason for stopping.
                            SolicitudUsuarioCentralInfo.Mensaje = Lst.Last().Mensaje;
                            CentralSolicitudUsuario_BAL.Save(SolicitudUsuarioCentralInfo);
                        }
                        if (SolicitudUsuarioInfo != null)
                        {
                            SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                            SolicitudUsuarioInfo.Mensaje = Lst.Last().Mensaje;
                            ProjectSolicitudUsuario_BAL.Save(SolicitudUsuarioInfo);
                        }
                        return;
                    }
                }

                // Both copies must be checks for this path; if only one is, the scheduled test
                // below is tried next.
                if (SolicitudUsuarioCentralInfo.IsACheck && SolicitudUsuarioInfo.IsACheck)
                {
                    // Checks can only run when ActiveSatWS is true; otherwise both copies are
                    // stopped with a message that checks require the metadata.
                    if (ActiveSatWS)
                    {
                        // VerificacionCFDIBAL is a per-project object, so its context is set and
                        // MetadataResults is reset before each call to avoid reusing values from
                        // an earlier request.
                        VerificacionCFDIBAL.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                        VerificacionCFDIBAL.ProjectID = SolicitudUsuarioInfo.IdProject;
                        VerificacionCFDIBAL.ProjectName = SolicitudUsuarioInfo.NombreProyecto;
                        VerificacionCFDIBAL.ModoDeEnvio = SolicitudUsuarioInfo.ModoEnvio;
                        VerificacionCFDIBAL.MetadataResults = new List<int>();

                        VerificacionCFDIBAL.ProcessRequestLikeACheck(SolicitudUsuarioCentralInfo, SolicitudUsuarioInfo);
                        // Only the central copy's status is tested to decide whether to log
                        // completion.
                        if (SolicitudUsuarioCentralInfo.EstatusSolicitud == CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado)
                        {
                            SaveLog(SolicitudUsuarioInfo, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Information
                                , "Procesando Solicitud", string.Format("La solicitud de {0} se ha completado {1}", SolicitudUsuarioInfo.TipoComprobante, MetodoDescarga), true);
                        }
                    }
                    else
                    {
                        SolicitudUsuarioCentralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        SolicitudUsuarioCentralInfo.Mensaje = "Los repasos requieren los metadatos";
                        SolicitudUsuarioInfo.Mensaje = "Los repasos requieren los metadatos";

                        CentralSolicitudUsuario_BAL.Save(SolicitudUsuarioCentralInfo);
                        ProjectSolicitudUsuario_BAL.Save(SolicitudUsuarioInfo);
                        SaveLog(SolicitudUsuarioInfo, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Error
                        , "Deteniendo Solicitud", string.Format("La solicitud de {0} se ha detenido {1}", SolicitudUsuarioInfo.TipoComprobante, MetodoDescarga), false);
                    }
                    // Checks never reach the scheduled path or the normal download below.
                    return;
                }
                else if (SolicitudUsuarioCentralInfo.IsScheduled && SolicitudUsuarioInfo.IsScheduled)
                {
                    CLS_SatCfdiDiario_BAL SatCfdiDiarioBAL = new CLS_SatCfdiDiario_BAL(projectSettings.EbookConnectionString);
                    // Daily CFDI counts already stored for the date range and voucher type are
                    // used to decide whether the metadata must be downloaded.
                    List<CLS_SatCfdiDiarioInfo> ListSatCfdiDiario = SatCfdiDiarioBAL.GetEntityObjectByRankType(SolicitudUsuarioCentralInfo.FechaInicial, SolicitudUsuarioCentralInfo.FechaFinal, (int)SolicitudUsuarioCentralInfo.TipoComprobante);

                    // Adding one second turns an end time such as 23:59:59 into the next midnight;
                    // from the 1st at 00:00:00 to the 3rd at 23:59:59 this gives 3 days.
                    int days = (SolicitudUsuarioCentralInfo.FechaFinal.AddSeconds(1) - SolicitudUsuarioCentralInfo.FechaInicial).Days;
                    // Metadata counts as missing when no daily entry exists or fewer entries exist
                    // than days; with 3 days and 2 entries it is missing.
                    bool NoExistenMetaDatos = !ListSatCfdiDiario.Any() || ListSatCfdiDiario.Count < days;

                    bool resultado1 = false;
                    bool resultado2 = false;
                    bool resultado3 = false;

                    // Web scraping requests never download here; they fall to the else branch even
                    // when the daily entries are missing.
                    if (NoExistenMetaDatos && !SolicitudUsuarioCentralInfo.ByWebScraping)
                    {
                        VerificacionCFDIBAL.ExecutionPath = AppDomain.CurrentDomain.BaseDirectory;
                        VerificacionCFDIBAL.ProjectID = SolicitudUsuarioInfo.IdProject;
                        VerificacionCFDIBAL.ProjectName = SolicitudUsuarioInfo.NombreProyecto;
                        VerificacionCFDIBAL.ModoDeEnvio = SolicitudUsuarioInfo.ModoEnvio;
                        VerificacionCFDIBAL.MetadataResults = new List<int>();

                        VerificacionCFDIBAL.DownloadAndImportMetadata(SolicitudUsuarioCentralInfo);
                        // Each MetadataResults value comes from one download: resultado1 means
                        // none is negative, resultado2 means all are zero, resultado3 means all
                        // are negative. With [5, 0, 3] only resultado1 holds, and with [-1, 2]
                        // none holds. An empty list makes all three true.
                        resultado1 = VerificacionCFDIBAL.MetadataResults.Count == VerificacionCFDIBAL.MetadataResults.Count((x) => x >= 0);
                        resultado2 = VerificacionCFDIBAL.MetadataResults.Count == VerificacionCFDIBAL.MetadataResults.Count((x) => x == 0);// no hay nada por descargar
                        resultado3 = VerificacionCFDIBAL.MetadataResults.Count == VerificacionCFDIBAL.MetadataResults.Count((x) => x < 0);
                        if (resultado1)
                        {
                            // The total is stored only when no result is negative; [5, 0, 3] gives
                            // 8.
                            SolicitudUsuarioCentralInfo.TotalComprobantes = VerificacionCFDIBAL.MetadataResults.Sum();
                            SolicitudUsuarioInfo.TotalComprobantes = VerificacionCFDIBAL.MetadataResults.Sum();
                        }
                    }
                    else
                    {
                        // With stored metadata the download counts as done; resultado2 holds only
                        // when there is exactly one entry per day and every Cantidad is zero.
                        resultado1 = true;
                        resultado2 = ListSatCfdiDiario.Any() && ListSatCfdiDiario.Count == days && ListSatCfdiDiario.Count == ListSatCfdiDiario.Count((x) => x.Cantidad == 0);
                        SolicitudUsuarioCentralInfo.TotalComprobantes = ListSatCfdiDiario.Sum((x) => x.Cantidad);
                        SolicitudUsuarioInfo.TotalComprobantes = ListSatCfdiDiario.Sum((x) => x.Cantidad);
                    }

                    // DownloadedMetadata and CheckMetadatos are derived from the three results in
                    // the same way for both copies.
                    SolicitudUsuarioCentralInfo.DownloadedMetadata = resultado1 || resultado2;
                    SolicitudUsuarioInfo.DownloadedMetadata = resultado1 || resultado2;
                    SolicitudUsuarioCentralInfo.CheckMetadatos = resultado1 || resultado3;
                    SolicitudUsuarioInfo.CheckMetadatos = resultado1 || resultado3;
                    // Nothing to download finishes the request at once at 100 percent; otherwise
                    // its status stays processing for the later steps.
                    if (resultado2)
                    {
                        SolicitudUsuarioCentralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                        SolicitudUsuarioCentralInfo.PorcentajeDescarga = 100;
                        SolicitudUsuarioInfo.PorcentajeDescarga = 100;
                        SolicitudUsuarioCentralInfo.Mensaje = "No hay metadatos a descargar";
                        SolicitudUsuarioInfo.Mensaje = "No hay metadatos a descargar";
                        SaveLog(SolicitudUsuarioInfo, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Information
                            , "Procesando Solicitud", string.Format("La solicitud de {0} se ha completado {1}", SolicitudUsuarioInfo.TipoComprobante, MetodoDescarga), true);
                    }
                    // Both copies are saved on every scheduled path, and the normal download below
                    // is never reached.
                    CentralSolicitudUsuario_BAL.Save(SolicitudUsuarioCentralInfo);
                    ProjectSolicitudUsuario_BAL.Save(SolicitudUsuarioInfo);
                    return;
                }

                // The exception carries the project and request ids and is handled by the catch
                // block below.
                if (Solicitud_BAL == null)
                    throw new Exception(string.Format("SolicitudSATBAL : NULL | ProjectId : {0} | Solicitud : {1}", SolicitudUsuario.IdProject, SolicitudUsuario.Id));

                // The returned total of vouchers is kept to decide, once all SAT requests are
                // finished, whether there was anything to download.
                int totalComprobantes = Solicitud_BAL.StartDescargaMetadatos(SolicitudUsuario, null);
                var metaStatus = new MetadataStatus();
                // The request goes on only when every restored status item is processed; then the
                // stored status is dropped. Otherwise the method returns and leaves the request as
                // it is for a later pass. An empty status list counts as fully processed.
                var status = metaStatus.RestoreStatus(SolicitudUsuario.IdInterno);
                if (status.Count == status.Count((x) => x.Processed))
                    metaStatus.DropFile(SolicitudUsuario.IdInterno);
                else
                    return;

                // Both copies are completed only when every SAT request of this user is
                // Finalizado; an empty list also passes this test.
                List<CLS_SolicitudInfo> lstSolicitudSAT = Solicitud_BAL.GetSolicitudesSATByIdUsuario(SolicitudUsuario.IdInterno);
                if (ProjectSolicitudUsuario_BAL != null)
                {
                    List<CLS_SolicitudInfo> lst = lstSolicitudSAT.FindAll(x => x.EstatusAuditaNET == SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status.Finalizado);
                    if (lst != null && lst.Count == lstSolicitudSAT.Count)
                    {
                        // Both copies are read again so that the final flags are applied to their
                        // current stored state.
                        SolicitudUsuarioCentralInfo = CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                        SolicitudUsuarioInfo = ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                        if (SolicitudUsuarioInfo != null && SolicitudUsuarioCentralInfo != null)
                        {
                            // A total of zero completes the request at 100 percent; a positive
                            // total only sets the metadata flags and leaves the status as it is.
                            if (totalComprobantes == 0)
                            {
                                SolicitudUsuarioCentralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                                SolicitudUsuarioCentralInfo.CheckMetadatos = true;
                                SolicitudUsuarioCentralInfo.PorcentajeDescarga = 100;
                                SolicitudUsuarioCentralInfo.Mensaje = "No hay metadatos a descargar";
                                SolicitudUsuarioCentralInfo.DownloadedMetadata = true;

                                SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado;
                                SolicitudUsuarioInfo.CheckMetadatos = true;
                                SolicitudUsuarioInfo.PorcentajeDescarga = 100;
                                SolicitudUsuarioInfo.Mensaje = "No hay metadatos a descargar";
                                SolicitudUsuarioInfo.DownloadedMetadata = true;
                                SATProcessCore.Global.Funciones.Log("Metadatos Completado. Solicitud usuarioCental  msg:" + SolicitudUsuarioCentralInfo.Mensaje, "Solicitud_" + SolicitudUsuario.IdInterno);
                            }
                            else
                            {
                                SolicitudUsuarioCentralInfo.CheckMetadatos = true;
                                SolicitudUsuarioCentralInfo.DownloadedMetadata = true;

                                SolicitudUsuarioInfo.CheckMetadatos = true;
                                SolicitudUsuarioInfo.DownloadedMetadata = true;
                                SATProcessCore.Global.Funciones.Log("Metadatos Completado. Solicitud usuarioCental  CheckMetadatos", "Solicitud_" + SolicitudUsuario.IdInterno);
                            }
                            // The total from StartDescargaMetadatos is written to both copies on
                            // either branch.
                            SolicitudUsuarioCentralInfo.TotalComprobantes = totalComprobantes;
                            CentralSolicitudUsuario_BAL.Save(SolicitudUsuarioCentralInfo);
                            SATProcessCore.Global.Funciones.Log(string.Format("Metadatos save. Solicitud usuarioCentral totalComprobantes={0}", totalComprobantes), "Solicitud_" + SolicitudUsuario.IdInterno);

                            SolicitudUsuarioInfo.TotalComprobantes = totalComprobantes;
                            ProjectSolicitudUsuario_BAL.Save(SolicitudUsuarioInfo);
                            SATProcessCore.Global.Funciones.Log(string.Format("Metadatos save. Solicitud usuario totalComprobantes={0}", totalComprobantes), "Solicitud_" + SolicitudUsuario.IdInterno);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Solicitud_BAL may be the missing handler that threw above; it then counts as no
                // SAT requests, so the request is stopped.
                List<CLS_SolicitudInfo> lstSolicitudSAT = Solicitud_BAL?.GetSolicitudesSATByIdUsuario(SolicitudUsuario.IdInterno);
                // No SAT requests found, or no handler to ask, counts as zero.
                int solicitudesSAT = lstSolicitudSAT?.Count ?? 0;
                // The request is stopped when it has no SAT requests yet or is a check; a normal
                // request that already has SAT requests keeps its status.
                if (solicitudesSAT == 0 || SolicitudUsuario.IsACheck)
                {
                    CLS_SolicitudUsuario_Info SolicitudUsuarioCentralInfo = CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                    CLS_SolicitudUsuario_Info SolicitudUsuarioInfo = ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                    if (SolicitudUsuarioCentralInfo != null)
                    {
                        SolicitudUsuarioCentralInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        CentralSolicitudUsuario_BAL.Save(SolicitudUsuarioCentralInfo);
                        SATProcessCore.Global.Funciones.Log("Metadatos fallo, save. Solicitud usuarioCentral detenido", "Solicitud_" + SolicitudUsuario.IdInterno);
                    }
                    if (SolicitudUsuarioInfo != null)
                    {
                        SolicitudUsuarioInfo.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                        ProjectSolicitudUsuario_BAL.Save(SolicitudUsuarioInfo);
                        ProjectSolicitudUsuario_BAL.SaveSolicitudUsuarioAsync(SolicitudUsuarioInfo);
                        SATProcessCore.Global.Funciones.Log("Metadatos fallo, save. Solicitud usuario detenido", "Solicitud_" + SolicitudUsuario.IdInterno);
                        SaveLog(SolicitudUsuarioInfo, SATProcessCore.EntityObjects.Enums.DownloadCenter.eLogType.Error
                            , "Deteniendo Solicitud", string.Format("La solicitud de {0} se ha detenido {1}", SolicitudUsuarioInfo.TipoComprobante, MetodoDescarga), false);
                    }
                    // The failing ids also go to the ErroresMetadatos log so they can be found in
                    // one place.
                    SATProcessCore.Global.Funciones.Log(string.Format("Id: {0} | {1} | ProjectId: {2}", SolicitudUsuario.Id, SolicitudUsuario.IdInterno, ProjectId), "ErroresMetadatos");
                }

                // The exception message is logged on every failure, both in the general log and in
                // the request's own log, whether or not the request was stopped.
                Funciones.Log("DescargarMetadatos: " + ex.Message);
                Funciones.Log("Metadatos fallo, " + ex.Message, "Solicitud_" + SolicitudUsuario.IdInterno);
            }
        }

        /// <summary>
        /// Same selection pattern as CheckingDescargaMetadatos, but for requests waiting for the
        /// voucher count; the list is local, so a fresh list is built on each pass.
        /// </summary>
        private void CheckingConteoComprobantes()
        {
            List<CLS_SolicitudUsuario_Info> ListConteoXML;
            try
            {
                List<CLS_SolicitudUsuario_Info> SolicitudesUsuario = new List<CLS_SolicitudUsuario_Info>();
                ListConteoXML = new List<CLS_SolicitudUsuario_Info>();

                foreach (SATProcessCore.BusinessLayer.Service.ProjectSettings project in SATProcessCore.Global.CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    // The loop stops once every project holds one request, as in the metadata
                    // pass.
                    if (ListConteoXML.Count == SATProcessCore.Global.CLS_ServiceSettings.ProjectsMonitored.Count)
                        break;

                    // Only the first request returned per project is taken in this pass.
                    SolicitudesUsuario = project.ProjectSolicitudUsuario_BAL.GetSolicitudesUsuarioParaConteo();
                    if (SolicitudesUsuario != null && SolicitudesUsuario.Any())
                    {
                        if (ListConteoXML.Find(x => x.IdProject == project.ProjectId) == null)
                            ListConteoXML.Add(SolicitudesUsuario[0]);
                    }
                }

                if (ListConteoXML != null && ListConteoXML.Any())
                {
                    var tasks = new List<Task>();
                    for (int i = 0; i < ListConteoXML.Count; i++)
                    {
                        // Each task captures its own index copy instead of the shared loop
                        // variable.
                        int indice = i;
                        SATProcessCore.BusinessLayer.Service.ProjectSettings projectSettings = SATProcessCore.Global.CLS_ServiceSettings.ProjectsMonitored[ListConteoXML[indice].IdProject];
                        tasks.Add(Task.Factory.StartNew(() =>
                        {
                            ExecuteConteo(ListConteoXML[indice], projectSettings);
                        }));
                        System.Threading.Thread.Sleep(10);
                    }

                    try
                    {
                        // Every task finishes before any fault is reported, and only the aggregate
                        // message is logged.
                        Task.WaitAll(tasks.ToArray());
                    }
                    catch (Exception ex)
                    {
                        SATProcessCore.Global.Funciones.Log("Task.WaitAll: " + ex.Message, "CheckingDescargaMetadatos");
                    }
                }
            }
            catch (Exception ex)
            {
                SATProcessCore.Global.Funciones.Log("CheckingConteoComprobantes: " + ex.Message, "CheckingConteoComprobantes");
            }
            finally
            {
                // The pause runs before _bCheckingConteoXML is reset, even after a logged
                // exception.
                System.Threading.Thread.Sleep(TiempoEspera);
                _bCheckingConteoXML = false;
            }
        }

        /// <summary>
        /// Either splits a scheduled request into SAT requests or starts the voucher count, then
        /// marks both copies as having their SAT requests checked.
        /// </summary>
        private void ExecuteConteo(CLS_SolicitudUsuario_Info SolicitudUsuario, SATProcessCore.BusinessLayer.Service.ProjectSettings projectSettings)
        {
            try
            {
                SATProcessCore.Global.Funciones.Log(string.Format("ID: {0}", SolicitudUsuario.Id), "CheckingConteoComprobantes");

                SATProcessCore.Global.Funciones.Log("Conteo de Comprobantes", "Solicitud_" + SolicitudUsuario.IdInterno);

                CLS_Solicitud_BAL SolicitudBAL = projectSettings.Solicitud_BAL;
                CLS_SolicitudUsuario_BAL ProjectSolicitudUsuario_BAL = projectSettings.ProjectSolicitudUsuario_BAL;
                CLS_SolicitudUsuario_BAL CentralSolicitudUsuario_BAL = projectSettings.CentralSolicitudUsuario_BAL;
                // The exception is only logged by the catch below, so neither copy gets the
                // CheckSolicitudesSAT flag.
                if (SolicitudBAL == null)
                    throw new Exception(string.Format("SolicitudSATBAL : NULL | ProjectId : {0} | Solicitud : {1}", SolicitudUsuario.IdProject, SolicitudUsuario.Id));

                var SolicitudUsuarioCentralInfo = CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);
                var SolicitudUsuarioInfo = ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(SolicitudUsuario.IdInterno);

                // Only a scheduled request that has a ScheduledDocumentID above zero is split; any
                // other request goes to the voucher count.
                if (SolicitudUsuarioCentralInfo.ScheduledDocumentID > 0 && SolicitudUsuarioCentralInfo.IsScheduled)
                {
                    // The split is told the metadata was downloaded only when both copies say so.
                    bool DownloadedMetadata = SolicitudUsuarioCentralInfo.DownloadedMetadata && SolicitudUsuarioInfo.DownloadedMetadata;
                    CLS_Division_BAL DivisionBAL = new CLS_Division_BAL(projectSettings.ProjectId, projectSettings.EbookConnectionString, "");
                    List<CLS_SolicitudInfo> ListRequests = DivisionBAL.SplitByUserRequest(SolicitudUsuarioCentralInfo, DownloadedMetadata);
                    if (ListRequests.Any())
                    {
                        // SAT requests are saved only when the split returns at least one.
                        DivisionBAL.SaveSATRequests(ListRequests);
                    }
                }
                else
                {
                    // The project copy is passed to the count, not the central one.
                    SolicitudBAL.StartConteoComprobantes(SolicitudUsuarioInfo);
                }

                // The flag is set on both copies even when the split returns no requests.
                SolicitudUsuarioCentralInfo.CheckSolicitudesSAT = true;
                CentralSolicitudUsuario_BAL.Save(SolicitudUsuarioCentralInfo);

                SolicitudUsuarioInfo.CheckSolicitudesSAT = true;
                ProjectSolicitudUsuario_BAL.Save(SolicitudUsuarioInfo);
                SATProcessCore.Global.Funciones.Log("Conteo de Comprobantes", "Solicitud_" + SolicitudUsuario.IdInterno);
            }
            catch (Exception ex)
            {
                // Failures are only logged; both copies keep their current flags.
                SATProcessCore.Global.Funciones.Log("CheckingConteoComprobantes: " + ex.Message, "CheckingConteoComprobantes");
            }
        }
        #endregion metodos
    }
}
