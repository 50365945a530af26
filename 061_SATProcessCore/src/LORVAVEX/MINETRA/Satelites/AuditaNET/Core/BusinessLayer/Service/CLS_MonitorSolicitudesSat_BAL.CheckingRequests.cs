/*
 * Runs one pass of each polling step of a monitor over SAT requests across every project in
 * CLS_ServiceSettings.ProjectsMonitored. CheckingRequests reloads each project's requests and
 * keeps the in-memory _SolicitudesPendientes list in step with their stored status. It then hands
 * pending requests to the download, extraction or import queues through AddDescarga, AddExtraccion
 * and AddImportacion. CheckingDownloads, CheckingExtracctions and CheckingImportations start each
 * idle queued request on a background task through the project's SmartEngine, and store an
 * internal error if that task faults. The remaining two steps send CuadresGlobales on a schedule
 * and send usage and error statistics, and every step clears its own _b flag in finally.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Global;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.Global;
using Funciones = SATProcessCore.Global.Funciones;
using CLS_Execution_BAL = ServerZeroCore.BusinessLayer.CLS_Execution_BAL;
using System.Threading;
using System.ServiceProcess;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using System.Web;
using System.Diagnostics;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.BusinessLayer.SATWSProcess;
using System.Threading.Tasks;
using Ionic.Zip;
using SATProcessCore.BusinessLayer.SATProcess;
using SATProcessCore.EntityObjects.Enums;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        /// <summary>
        /// Rebuilds SolicitudesSat from every monitored project on each call, then reconciles it
        /// with _SolicitudesPendientes: new requests with a non-terminal status are added, known
        /// ones take the stored status, and finished ones are dropped. Pending requests are then
        /// dispatched by status. Any exception is logged and ends the pass. The finally sleeps one
        /// second and clears _bCheckingRequests, and it does so even after the early return.
        /// </summary>
        private void CheckingRequests(CLS_Config99 _Config99)
        {
            try
            {
                System.Threading.Thread.Sleep(100);
                // GLOBAL.CONFIG is overwritten with the argument on every pass, so the BAL calls
                // below run against the configuration handed to this call.
                GLOBAL.CONFIG = _Config99;
                string systemConnectionString = GLOBAL.CONFIG.SystemConnectionString;
                #region Code Actions Request

                #region SMARTWEB

                #region SOLICITUDES
                // Both working lists are emptied first, so each pass starts from a fresh read
                // through each project's Solicitud_BAL; otherwise TempSolicitudes would still hold
                // entries from the previous pass.
                if (TempSolicitudes.Count > 0)
                {
                    TempSolicitudes.Clear();
                }

                if (SolicitudesSat.Count > 0)
                {
                    SolicitudesSat.Clear();
                }
                foreach (ProjectSettings projectSettings in CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    List<CLS_SolicitudInfo> solicitudesSatList = projectSettings.Solicitud_BAL.GetSolicitudes();
                    // ProjectId is stamped here because every later lookup and removal keys on the
                    // pair of Id and ProjectId.
                    solicitudesSatList.ForEach(x => x.ProjectId = projectSettings.ProjectId);
                    if (solicitudesSatList.Count > 0)
                        SolicitudesSat.AddRange(solicitudesSatList);
                }

                foreach (var iSolicitudSat in SolicitudesSat)
                {
                    {
                        // A request that is not yet pending is classified by its stored status.
                        // One that is already pending either takes the stored status or, when
                        // Finalizado, is removed.
                        CLS_SolicitudInfo solicitudPendiente = _SolicitudesPendientes.FindByIdAndIdProject(iSolicitudSat.Id, iSolicitudSat.ProjectId);
                        if (solicitudPendiente == null)
                        {
                            // Detenido has no case in this switch, so a Detenido request that is
                            // not pending falls to default and is added; the dispatch loop below
                            // then removes it in the same pass.
                            switch (iSolicitudSat.EstatusAuditaNET)
                            {
                                case SolicitudSAT.Status.Finalizado:
                                    continue;
                                case SolicitudSAT.Status.Dividida:
                                    continue;
                                case SolicitudSAT.Status.Expirada:
                                    continue;
                                case SolicitudSAT.Status.Descartada:
                                    continue;
                                // A request found mid-stage but not pending is marked Detenido
                                // only when its latest control record predates ServiceStartDate.
                                // Example: service started 09:00 and last record at 08:30 means it
                                // is stopped; a record at 09:15 leaves it as is. In neither case
                                // is it added to pending.
                                case SolicitudSAT.Status.Descargando:
                                case SolicitudSAT.Status.Extrayendo:
                                case SolicitudSAT.Status.Importando:
                                    // First throws when no project has this key, which the outer
                                    // catch turns into a logged error that ends the whole pass.
                                    var p = CLS_ServiceSettings.ProjectsMonitored.First(x => x.Key == iSolicitudSat.ProjectId);
                                    if (p.Value == null)
                                        continue;
                                    CLS_controlsolicitudInfo lastControlSolicitudInfo = p.Value.ControlSolicitud_BAL.GetLastControlSolicitudInfo(iSolicitudSat.IdSolicitudUsuario, iSolicitudSat.IdSolicitud);
                                    // A null control record means there is no stage history, so
                                    // the request is skipped without being stopped.
                                    if (lastControlSolicitudInfo != null && CLS_ServiceSettings.ServiceStartDate > lastControlSolicitudInfo.FechaAlta)
                                    {
                                        // The stop is written to the request, to the central user
                                        // request and to the project user request, and the central
                                        // record is also passed to the project's
                                        // SaveSolicitudUsuario.
                                        iSolicitudSat.EstatusAuditaNET = SolicitudSAT.Status.Detenido;
                                        p.Value.Solicitud_BAL.Save(iSolicitudSat);

                                        // The user request returned here is used without a null
                                        // check, so if it is missing the line below throws after
                                        // the request itself has already been saved as Detenido.
                                        CLS_SolicitudUsuario_Info central_solicitud_usuario = p.Value.CentralSolicitudUsuario_BAL.GetEntityObjectByIdInterno(iSolicitudSat.IdSolicitudUsuario);
                                        central_solicitud_usuario.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                        p.Value.CentralSolicitudUsuario_BAL.Save(central_solicitud_usuario);

                                        CLS_SolicitudUsuario_Info project_solicitud_usuario = p.Value.ProjectSolicitudUsuario_BAL.GetEntityObjectByIdInterno(iSolicitudSat.IdSolicitudUsuario);
                                        project_solicitud_usuario.EstatusSolicitud = CLS_SolicitudUsuario_Info.Estatus_Solicitud.Detenido;
                                        p.Value.ProjectSolicitudUsuario_BAL.Save(project_solicitud_usuario);
                                        p.Value.ProjectSolicitudUsuario_BAL.SaveSolicitudUsuario(central_solicitud_usuario);
                                        continue;
                                    }
                                    continue;
                                default:
                                    // Every status not listed above, Detenido included, enters the
                                    // pending list and is dispatched below.
                                    _SolicitudesPendientes.Add(iSolicitudSat);
                                    continue;
                            }
                        }
                        else if (iSolicitudSat.EstatusAuditaNET != SolicitudSAT.Status.Finalizado)
                        {
                            // Only the status and its description are copied onto the pending
                            // object, so flags such as Procesando that earlier passes set on it
                            // are kept.
                            solicitudPendiente.EstatusAuditaNET = iSolicitudSat.EstatusAuditaNET;
                            solicitudPendiente.DescEstatusAuditaNET = iSolicitudSat.DescEstatusAuditaNET;
                        }
                        else
                        {
                            // A finished request leaves the pending list here, before dispatch.
                            _SolicitudesPendientes.Remove(solicitudPendiente.Id, solicitudPendiente.ProjectId);
                        }
                    }
                }
                #endregion
                // When ListasVacias() reports true, the pass waits TiempoEspera and returns; the
                // finally still adds its one-second sleep and clears the flag.
                if (ListasVacias())
                {
                    System.Threading.Thread.Sleep(TiempoEspera);
                    return;
                }

                // CheckPendientRequestsBeforeProcess runs between reconciliation and the copy
                // below, so whatever it leaves in _SolicitudesPendientes is what gets dispatched.
                CheckPendientRequestsBeforeProcess();

                // Dispatch walks TempSolicitudes instead of the pending list because the branches
                // below remove entries from _SolicitudesPendientes during the loop. The Find check
                // keeps one entry per Id and ProjectId.
                foreach (CLS_SolicitudInfo iRequest in _SolicitudesPendientes.GetAll())
                {
                    if (TempSolicitudes.Find(x => x.Id == iRequest.Id && x.ProjectId == iRequest.ProjectId) == null)
                        TempSolicitudes.Add(iRequest);
                }

                foreach (CLS_SolicitudInfo dr in TempSolicitudes)
                {
                    Funciones.Log($"Solicitud: {dr.IdSolicitud} | {dr.InvoiceType} | {dr.EstatusAuditaNET} | {dr.FechaInicial} - {dr.FechaFinal}", "General-Monitor");

                    // The lookup pairs Id with ProjectId, so another project's request with the
                    // same IdSolicitud is not taken for this one.
                    CLS_SolicitudInfo dt = _SolicitudesPendientes.FindByIdAndIdProject(dr.Id, dr.ProjectId);
                    if(dt != null)
                    {
                        // A web-scraping request is downloaded synchronously on this thread first.
                        // Procesando, the flag the Checking loops test before starting a request,
                        // is raised around the call. If the call throws, the flag stays true and
                        // the pass ends. Otherwise the switch below acts on the status the request
                        // holds afterwards.
                        if (dt.ByWebScraping)
                        {
                            //Sacamos de la descarga automatica
                            dt.Procesando = true;
                            var projectSetting = CLS_ServiceSettings.ProjectsMonitored[dt.ProjectId];
                            DownloadSATRequestByWebScraping(projectSetting, dt);
                            dt.Procesando = false;
                        }
                        
                        // Each stage status hands the request to its queue. The Add methods remove
                        // it from pending only when it is actually queued.
                        switch (dt.EstatusAuditaNET)
                        {
                            case SolicitudSAT.Status.Descargando:
                                AddDescarga(dt);
                                Funciones.Log("AddDescarga", "Solicitud_" + dr.IdSolicitud);
                                break;
                            case SolicitudSAT.Status.Extrayendo:
                                AddExtraccion(dt);
                                Funciones.Log("AddExtraction", "Solicitud_" + dr.IdSolicitud);
                                break;
                            case SolicitudSAT.Status.Importando:
                                AddImportacion(dt);
                                Funciones.Log("AddImportation", "Solicitud_" + dr.IdSolicitud);
                                break;
                            case SolicitudSAT.Status.Detenido:
                            case SolicitudSAT.Status.Finalizado:
                            case SolicitudSAT.Status.Dividida:
                            case SolicitudSAT.Status.Expirada:
                            case SolicitudSAT.Status.Descartada:
                                // Stopped and terminal requests leave the pending list. For
                                // Descartada, the project's SmartEngine web-scraping download is
                                // then called with dr.
                                _SolicitudesPendientes.Remove(dr.Id, dr.ProjectId);
                                Funciones.Log("RemoveInList", "Solicitud_" + dr.IdSolicitud);

                                if (dr.EstatusAuditaNET == SolicitudSAT.Status.Descartada)
                                    CLS_ServiceSettings.ProjectsMonitored[dt.ProjectId].SmartEngine.DownloadSATRequestByWebScraping(dr);

                                break;
                            default:
                                // Other statuses run SmartEngine.Processing synchronously here.
                                // Procesando is set before the call and is not cleared in this
                                // method, so while the request stays pending, later passes skip
                                // it.
                                if (!dt.Procesando)
                                {
                                    ProjectSettings projectSettings = CLS_ServiceSettings.ProjectsMonitored[dt.ProjectId];
                                    dt.Procesando = true;

                                    projectSettings.SmartEngine.Processing(dt);
                                }
                                break;
                        }
                    }
                }

      
                #endregion

                #endregion
            }
            catch (Exception eX)
            {
                // Only the message is logged; the requests not yet reached in this pass are not
                // dispatched.
                Funciones.Log("CheckingRequests: " + eX.Message, EventLogEntryType.Error);
            }
            finally
            {
                // This one-second sleep runs on every exit path before the flag is cleared.
                System.Threading.Thread.Sleep(1000);
                _bCheckingRequests = false;
            }
        }
  
        /// <summary>
        /// Moves a request from pending to the download queue when the queue has room and does not
        /// already hold it by Id and ProjectId. The room check uses &lt;=, so with
        /// ParallelDownloads = 2 a request is accepted while two are queued, making three. If the
        /// request is already queued, its stored record is reloaded by IdSolicitud, and the queued
        /// entry is dropped unless that status is EnColaDescarga. With no room nothing changes, and
        /// the request stays pending for the next pass.
        /// </summary>
        private void AddDescarga(CLS_SolicitudInfo solicitud)
        {
            if (_DescargasPendientes.Count() <= ConfigurationInfo.ParallelDownloads)
            {
                if (_DescargasPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId) == null)
                {
                    _DescargasPendientes.Add(solicitud);
                    // Once it is out of pending, the next CheckingRequests pass finds the request
                    // mid-stage and not pending, so it is not added back unless it gets stopped.
                    _SolicitudesPendientes.Remove(solicitud);
                }
                else
                {
                    CLS_Solicitud_BAL solictud_bal = CLS_ServiceSettings.ProjectsMonitored[solicitud.ProjectId].Solicitud_BAL;
                    if (solictud_bal != null)
                    {
                        var conwkSatInfo = solictud_bal.GetEntityObjectId(solicitud.IdSolicitud);
                        if (conwkSatInfo != null)
                        {
                            if (conwkSatInfo.EstatusAuditaNET != SolicitudSAT.Status.EnColaDescarga)
                                _DescargasPendientes.Remove(solicitud);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same flow as AddDescarga for the extraction queue. The room check also uses
        /// ConfigurationInfo.ParallelDownloads, and a queued entry is dropped once its stored
        /// status is no longer Extrayendo.
        /// </summary>
        private void AddExtraccion(CLS_SolicitudInfo solicitud)
        {
            if (_ExtraccionesPendientes.Count() <= ConfigurationInfo.ParallelDownloads)
            {

                if (_ExtraccionesPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId) == null)
                {
                    _ExtraccionesPendientes.Add(solicitud);
                    _SolicitudesPendientes.Remove(solicitud);
                }
                else
                {
                    CLS_Solicitud_BAL solictud_bal = CLS_ServiceSettings.ProjectsMonitored[solicitud.ProjectId].Solicitud_BAL;
                    if (solictud_bal != null)
                    {
                        var conwkSatInfo = solictud_bal.GetEntityObjectId(solicitud.IdSolicitud);
                        if (conwkSatInfo != null)
                        {
                            if (conwkSatInfo.EstatusAuditaNET != SolicitudSAT.Status.Extrayendo)
                                _ExtraccionesPendientes.Remove(solicitud);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Same flow as AddDescarga for the import queue, limited by ParallelImportations. A queued
        /// entry is dropped once its stored status is no longer Importando.
        /// </summary>
        private void AddImportacion(CLS_SolicitudInfo solicitud)
        {
            if (_ImportacionesPendientes.Count() <= ConfigurationInfo.ParallelImportations)
            {
                if (_ImportacionesPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId) == null)
                {
                    _ImportacionesPendientes.Add(solicitud);
                    _SolicitudesPendientes.Remove(solicitud);
                }
                else
                {
                    CLS_Solicitud_BAL solictud_bal = CLS_ServiceSettings.ProjectsMonitored[solicitud.ProjectId].Solicitud_BAL;
                    if (solictud_bal != null)
                    {
                        var conwkSatInfo = solictud_bal.GetEntityObjectId(solicitud.IdSolicitud);
                        if (conwkSatInfo != null)
                        {
                            if (conwkSatInfo.EstatusAuditaNET != SolicitudSAT.Status.Importando)
                                _ImportacionesPendientes.Remove(solicitud);
                        }
                    }
                }
            }
        }

        #region Threads

        /// <summary>
        /// Starts each queued download that is idle and still Descargando on its own task, through
        /// the project's SmartEngine. Procesando is raised before the task starts and is not
        /// cleared here, so this loop launches each entry at most once. An empty queue costs one
        /// TiempoEspera sleep, and the finally clears _bCheckingDownloads.
        /// </summary>
        private void CheckingDownloads(CLS_Config99 _Config99)
        {
            try
            {
                if (_DescargasPendientes.Count() <= 0)
                {
                    System.Threading.Thread.Sleep(TiempoEspera);
                    return;
                }
                GLOBAL.CONFIG = _Config99;

                foreach (CLS_SolicitudInfo iDescarga in _DescargasPendientes.GetAll())
                {
                    if (!iDescarga.Procesando && iDescarga.EstatusAuditaNET == SolicitudSAT.Status.Descargando)
                    {
                        // The project's BALs are captured in locals so that the continuation,
                        // which may run after this loop has moved on, works with the same
                        // project's objects.
                        var projectSettings = CLS_ServiceSettings.ProjectsMonitored[iDescarga.ProjectId];
                        var smartBAL = projectSettings.SmartEngine;
                        var EstatusBAL = projectSettings.Estatus_BAL;
                        var SolicitudSATBALActual = projectSettings.Solicitud_BAL;
                        var controlsolicitudBAL = projectSettings.ControlSolicitud_BAL;
                        iDescarga.Procesando = true;
                        Funciones.Log($"Solicitud_{iDescarga.IdSolicitud} | {iDescarga.InvoiceType} | {iDescarga.EstatusAuditaNET} | {iDescarga.FechaInicial} - {iDescarga.FechaFinal}", "CheckingDownloads");
                        // Exceptions from Processing stay inside the task and never reach the
                        // catch below; only the OnlyOnFaulted continuation reacts to them. A task
                        // that ends normally leaves the entry queued with Procesando still true.
                        Task.Factory.StartNew(() =>
                        {
                            smartBAL.Processing(iDescarga);
                        })
                        .ContinueWith((tsk) =>
                        {
                            // On a fault the stored request is reloaded by IdSolicitud and marked
                            // ErrorInterno with code 1012 and the matching text from
                            // Estatus_BAL.DiccionarioCodigos. It is then saved, and a control
                            // record is written for the change from Descargando to DescargaFallida
                            // under Acciones.Descargar.
                            var solicitudSAT = SolicitudSATBALActual.GetEntityObjectId(iDescarga.IdSolicitud);

                            if (solicitudSAT != null)
                            {
                                solicitudSAT.EstatusAuditaNET = SolicitudSAT.Status.ErrorInterno;
                                solicitudSAT.CodEstatus = "1012";
                                solicitudSAT.Mensaje = EstatusBAL.DiccionarioCodigos[solicitudSAT.CodEstatus];
                                SolicitudSATBALActual.Save(solicitudSAT);

                                CLS_controlsolicitudInfo controlsolicitud = controlsolicitudBAL.BuildControlSolicitud(solicitudSAT, SolicitudSAT.Status.Descargando, SolicitudSAT.Status.DescargaFallida, Acciones.Descargar, solicitudSAT.Mensaje, true);
                                controlsolicitudBAL.Save(controlsolicitud);
                            }

                        }, TaskContinuationOptions.OnlyOnFaulted);
                        // Sleeping after each launch staggers the tasks, so a pass over n idle
                        // downloads takes at least n × TiempoEspera.
                        System.Threading.Thread.Sleep(TiempoEspera);
                    }
                }
            }
            catch (Exception eX)
            {
                // Errors raised by the loop itself, such as a failed lookup in ProjectsMonitored,
                // are logged here; tasks that were already started keep running.
                Funciones.Log("CheckingDownloads:" + eX.Message, EventLogEntryType.Error);
            }
            finally
            {
                _bCheckingDownloads = false;
            }
        }

        /// <summary>
        /// Mirrors CheckingDownloads for idle Extrayendo entries. A faulted task stores
        /// ErrorInterno with code 1013 and a control record from Extrayendo to ExtraccionFallida
        /// under Acciones.Extraer. Only this continuation skips the save when the project's
        /// Solicitud_BAL is null.
        /// </summary>
        private void CheckingExtracctions(CLS_Config99 _Config99)
        {
            try
            {
                if (_ExtraccionesPendientes.Count() <= 0)
                {
                    System.Threading.Thread.Sleep(TiempoEspera);
                    return;
                }
                GLOBAL.CONFIG = _Config99;

                foreach (CLS_SolicitudInfo iExtraccion in _ExtraccionesPendientes.GetAll())
                {
                    if (!iExtraccion.Procesando && iExtraccion.EstatusAuditaNET == SolicitudSAT.Status.Extrayendo)
                    {
                        var projectSettings = CLS_ServiceSettings.ProjectsMonitored[iExtraccion.ProjectId];
                        var smartBAL = projectSettings.SmartEngine;
                        var EstatusBAL = projectSettings.Estatus_BAL;
                        var controlsolicitudBAL = projectSettings.ControlSolicitud_BAL;
                        iExtraccion.Procesando = true;
                        Funciones.Log($"Solicitud_{iExtraccion.IdSolicitud} | {iExtraccion.InvoiceType} | {iExtraccion.EstatusAuditaNET} | {iExtraccion.FechaInicial} - {iExtraccion.FechaFinal}", "CheckingExtracctions");

                        var SolicitudSATBALActual = projectSettings.Solicitud_BAL;
                        Task.Factory.StartNew(() =>
                        {
                            smartBAL.Processing(iExtraccion);
                        })
                        .ContinueWith((tsk) =>
                        {
                            if (SolicitudSATBALActual != null)
                            {
                                var conwkSatInfo = SolicitudSATBALActual.GetEntityObjectId(iExtraccion.IdSolicitud);
                                if (conwkSatInfo != null)
                                {
                                    conwkSatInfo.EstatusAuditaNET = SolicitudSAT.Status.ErrorInterno;
                                    conwkSatInfo.CodEstatus = "1013";
                                    conwkSatInfo.Mensaje = EstatusBAL.DiccionarioCodigos[conwkSatInfo.CodEstatus];
                                    SolicitudSATBALActual.Save(conwkSatInfo);

                                    CLS_controlsolicitudInfo controlsolicitud = controlsolicitudBAL.BuildControlSolicitud(conwkSatInfo, SolicitudSAT.Status.Extrayendo, SolicitudSAT.Status.ExtraccionFallida, Acciones.Extraer, conwkSatInfo.Mensaje, true);
                                    controlsolicitudBAL.Save(controlsolicitud);
                                }
                            }
                        }, TaskContinuationOptions.OnlyOnFaulted);
                        System.Threading.Thread.Sleep(TiempoEspera);
                    }
                }
            }
            catch (Exception eX)
            {
                Funciones.Log("CheckingExtracctions: " + eX.Message, EventLogEntryType.Error);
            }
            finally
            {
                _bCheckingExtractions = false;
            }
        }

        /// <summary>
        /// Mirrors CheckingDownloads for idle Importando entries. A faulted task stores
        /// ErrorInterno with code 1014 and a control record from Importando to ImportacionFallida
        /// under Acciones.Importar.
        /// </summary>
        private void CheckingImportations(CLS_Config99 _Config99)
        {
            try
            {
                if (_ImportacionesPendientes.Count() <= 0)
                {
                    System.Threading.Thread.Sleep(TiempoEspera);
                    return;
                }
                GLOBAL.CONFIG = _Config99;

                foreach (CLS_SolicitudInfo iImportacion in _ImportacionesPendientes.GetAll())
                {
                    if (!iImportacion.Procesando && iImportacion.EstatusAuditaNET == SolicitudSAT.Status.Importando)
                    {
                        var projectSettings = CLS_ServiceSettings.ProjectsMonitored[iImportacion.ProjectId];
                        var smartBAL = projectSettings.SmartEngine;
                        var EstatusBAL = projectSettings.Estatus_BAL;
                        var controlsolicitudBAL = projectSettings.ControlSolicitud_BAL;
                        var SolicitudSATBALActual = projectSettings.Solicitud_BAL;
                        iImportacion.Procesando = true;
                        Funciones.Log($"Solicitud_{iImportacion.IdSolicitud} | {iImportacion.InvoiceType} | {iImportacion.EstatusAuditaNET} | {iImportacion.FechaInicial} - {iImportacion.FechaFinal}", "CheckingImportations");
                        Task.Factory.StartNew(() =>
                        {
                            smartBAL.Processing(iImportacion);
                        })
                        .ContinueWith((tsk) =>
                        {
                            var conwkSatInfo = SolicitudSATBALActual.GetEntityObjectId(iImportacion.IdSolicitud);
                            if (conwkSatInfo != null)
                            {
                                conwkSatInfo.EstatusAuditaNET = SolicitudSAT.Status.ErrorInterno;
                                conwkSatInfo.CodEstatus = "1014";
                                conwkSatInfo.Mensaje = EstatusBAL.DiccionarioCodigos[conwkSatInfo.CodEstatus];
                                SolicitudSATBALActual.Save(conwkSatInfo);

                                CLS_controlsolicitudInfo controlsolicitud = controlsolicitudBAL.BuildControlSolicitud(conwkSatInfo, SolicitudSAT.Status.Importando, SolicitudSAT.Status.ImportacionFallida, Acciones.Importar, conwkSatInfo.Mensaje, true);
                                controlsolicitudBAL.Save(controlsolicitud);
                            }

                        }, TaskContinuationOptions.OnlyOnFaulted);
                        System.Threading.Thread.Sleep(TiempoEspera);
                    }
                }
            }
            catch (Exception eX)
            {
                Funciones.Log("CheckingImportations: " + eX.Message, EventLogEntryType.Error);
            }
            finally
            {
                _bCheckingImportations = false;
            }
        }
        /// <summary>
        /// Sends CuadresGlobales through CLS_CuadresGlobales_AUD_BAL only when CLS_Execution_BAL
        /// reports the task keyed SEND_CUADRES_GLOBALES as due; a null result counts as not due.
        /// </summary>
        private void CheckingSendingCuadresGlobales()
        {
            try
            {
                DateTime execDate = DateTime.Now;

                CLS_Execution_BAL execBAL = new CLS_Execution_BAL();

                CLS_ScheduledTask_Info schedTask = new CLS_ScheduledTask_Info();
                schedTask.Periodicity = ServerZeroCore.Global.Enumeradores.ePeriodicidad.Horas;
                schedTask.MonitorTime = 8 * 60; //times 8hrs
                schedTask.Key = "SEND_CUADRES_GLOBALES";

                CLS_Execution_Info execInfo = execBAL.IsTimeToExecuteTask(schedTask);
                if (execInfo != null && execInfo.IsTimeToExecute)
                {
                    // LastExecution takes the time captured before the check and is saved before
                    // sending. A failure in SendCuadresGlobales is therefore only logged and still
                    // counts as this run.
                    execInfo.LastExecution = execDate;

                    execBAL.SaveFile(execInfo);

                    CLS_CuadresGlobales_AUD_BAL cuadresBAL = new CLS_CuadresGlobales_AUD_BAL();
                    cuadresBAL.SendCuadresGlobales();

                }
            }
            catch (Exception eX)
            {
                Funciones.Log("CheckingSendingCuadresGlobales: " + eX.Message, EventLogEntryType.Error);
            }
            finally
            {
                _bCheckingSendingCuadresGlobales = false;
            }
        }

        /// <summary>
        /// Sends statistics for this satellite's SerialKey at most once per clock hour, and error
        /// statistics at a random interval. LastVerifyDate is read once from the last product
        /// verification and is then kept in memory.
        /// </summary>
        private void CheckStatistics()
        {
            try
            {
                CLS_SatelliteBAL satelliteBAL = null;

                CLS_Estadisticas_BAL estadisticasBAL = new CLS_Estadisticas_BAL();

                if (!LastVerificationLoaded)
                {
                    // The loaded flag is set before the lookup. If the satellite or its SerialKey
                    // is missing, the verification date is never read on later calls and
                    // LastVerifyDate keeps its current value.
                    LastVerificationLoaded = true;
                    satelliteBAL = new CLS_SatelliteBAL { ConnectionString = CLS_ServiceSettings.CentralConnectionString };
                    CLS_SatelliteInfo satelliteInfo = satelliteBAL.GetSatellite(GLOBAL.SateliteProductName);
                    // This return also skips the hourly send and the error-statistics block below.
                    if (satelliteInfo == null || string.IsNullOrWhiteSpace(satelliteInfo.SerialKey))
                        return;
                    LastVerifyDate = estadisticasBAL.GetLastProductVerification(satelliteInfo.SerialKey);
                }


                DateTime currentDate = DateTime.Now;
                // Dates are compared first, then hours. Example: a last send at 10:45 and now
                // 11:05 sends, now 10:59 does not, and any later day always sends.
                if (currentDate.Date > LastVerifyDate.Date || (currentDate.Date == LastVerifyDate.Date && currentDate.Hour > LastVerifyDate.Hour))
                {
                    // The satelliteBAL built by the first-call block is reused when it exists.
                    if (satelliteBAL == null)
                        satelliteBAL = new CLS_SatelliteBAL { ConnectionString = CLS_ServiceSettings.CentralConnectionString };

                    CLS_SatelliteInfo satelliteInfo = satelliteBAL.GetSatellite(GLOBAL.SateliteProductName);
                    if (satelliteInfo == null || string.IsNullOrWhiteSpace(satelliteInfo.SerialKey))
                        return;

                    // LastVerifyDate is advanced before SendStatistics, so a send that fails is
                    // not retried until the next clock hour.
                    LastVerifyDate = currentDate;
                    estadisticasBAL.SendStatistics(currentDate, satelliteInfo.SerialKey);
                }

                TimeSpan span = currentDate - LastStatSendErrors;

                if (span.TotalMinutes >= StatSendErrorsInterval)
                {
                    // LastStatSendErrors and the new interval are set before StatSendErrors runs,
                    // so a failed call waits the full new interval. Random.Next excludes its upper
                    // bound, so the interval is 10 to 19 minutes.
                    LastStatSendErrors = currentDate;
                    Random rnd = new Random(currentDate.Millisecond);
                    StatSendErrorsInterval = rnd.Next(10, 20);
                    estadisticasBAL.StatSendErrors();
                }

            }
            catch (Exception eX)
            {
                Funciones.Log("CheckStatistics: " + eX.Message, EventLogEntryType.Error);
            }
            finally
            {
                _bCheckingStatistics = false;
            }
        }
        #endregion
    }
}
