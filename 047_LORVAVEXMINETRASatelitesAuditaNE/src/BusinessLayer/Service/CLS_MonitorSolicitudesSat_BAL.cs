/*
 * Runs a background monitor that polls stored SAT requests and moves each one through a pending
 * queue and then download, extraction and import queues, starting work for it through a
 * per-project engine. Start loads the configuration and launches Monitoring on a long-running
 * task. Monitoring sleeps about a millisecond between passes, and on each pass it starts a new
 * task for each of six checks whose busy flag is clear; each check clears its own flag in finally.
 * CheckingRequests refreshes requests from the data layer and routes them by status into the stage
 * queues through AddDescarga, AddExtraccion and AddImportacion, while the three stage checks start
 * queued work within client-count limits. The checks share the queue objects, the engine lists and
 * the global PROCNASA configuration, and Stop ends the loop through the shared token source.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using SW = SpreadsheetGear;
using System.Threading;
using System.Threading.Tasks;


using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.EVRERA.BusinessLayer;
using CFDLib.SAT.Enums;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.EVRERA.TcpSocket;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.EVRERA.Exceptions;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// All queue and busy-flag state lives on the instance; Monitoring does nothing unless
    /// MonitoringTokenSource has been set first, because it returns at once when the source is
    /// null.
    /// </summary>
    class CLS_MonitorSolicitudesSat_BAL
    {
        public void Start()
        {
            try
            {
                // Single-company mode needs a login and the Projects.sys file up front;
                // multi-company mode skips both and resolves projects per user inside
                // CheckingRequests.
                if (!Global.Funciones.EsMultiEmpresa())
                {
                    var exe = new Classes.CLS_Execute();
                    // Login returns an empty or whitespace string on success and an error message
                    // otherwise, which is appended to the thrown message.
                    var login = exe.Login(new[] { CLS_RequestManager.UserLogin, CLS_RequestManager.UserPassword, "." }, AppDomain.CurrentDomain.BaseDirectory);
                    if (!String.IsNullOrWhiteSpace(login))
                        throw new Exception("Error al tratar de cargar la configuración del proyecto. Corrija y renicie el servicio: " + login);

                    if (!System.IO.File.Exists(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.sys")))
                        throw new Exception("No se encontró el archivo [Projects.sys]. Corrija y reinicie el servicio.");
                }

                // LoadConfig fills _ConfigMonitor, which supplies the concurrency limits read by
                // the Add methods and the stage checks, so it has to run before the task starts.
                LoadConfig(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigMonitorFileName));

                // Calling Start again cancels the previous loop's token before a new source
                // replaces it, so the old Monitoring loop ends on its next check.
                if (MonitoringTokenSource != null) { MonitoringTokenSource.Cancel(); MonitoringTokenSource.Dispose(); }
                MonitoringTokenSource = new CancellationTokenSource();
                // LongRunning asks the default scheduler for a dedicated thread, since Monitoring
                // only returns once cancelled.
                Task.Factory.StartNew(() => this.Monitoring(_ConfigMonitor), MonitoringTokenSource.Token, TaskCreationOptions.LongRunning, TaskScheduler.Default);
            }
            catch (Exception ex)
            {
                // A startup failure is logged and Stop tears down any token source that already
                // exists, leaving the monitor idle until Start is called again.
                Global.Funciones.Log("Start: " + ex.Message, System.Diagnostics.EventLogEntryType.Information, 0);
                Stop();
            }
        }

        /// <summary>
        /// Stop does nothing when no source exists. Cancelling ends the Monitoring while-loop on
        /// its next check, but check tasks that are already running do not read the token and
        /// finish their current pass.
        /// </summary>
        public void Stop()
        {
            if (MonitoringTokenSource != null)
            {
                MonitoringTokenSource.Cancel();
                MonitoringTokenSource.Dispose();
                MonitoringTokenSource = null;
                Global.Funciones.Log("Monitorear tareas detenido", System.Diagnostics.EventLogEntryType.Information, 0);
            }
        }

        public void Monitoring(MonitorSAT ConfigMonitor)
        {
            // The source is read once into a local, so a later Stop that nulls the field cannot
            // cause a null dereference inside the loop.
            var source = MonitoringTokenSource;
            if (source == null) return;
            CancellationToken token = source.Token;
            while (!token.IsCancellationRequested)
            {
                try
                {
                   
                    // Each flag is set here before its task starts and cleared in that check's
                    // finally, so this loop runs at most one instance of each check, and a new one
                    // begins on the first pass after the previous one ends.
                    if (!_bCheckingServer)
                    {
                        _bCheckingServer = true;
                        Task.Factory.StartNew(() => CheckingServer(), token);
                    }

                    if (!_bCheckingRequests)
                    {
                        _bCheckingRequests = true;
                        // The global configuration read at this moment is passed in, and the check
                        // writes it back to the global before using the data layer.
                        Task.Factory.StartNew(() => CheckingRequests(_ConfigMonitor, PROCNASA.GLOBAL.CONFIG), token);
                    }

                    if (!_bCheckingDownloads)
                    {
                        _bCheckingDownloads = true;
                        Task.Factory.StartNew(() => CheckingDownloads(_ConfigMonitor, PROCNASA.GLOBAL.CONFIG), token);
                    }

                    if (!_bCheckingExtractions)
                    {
                        _bCheckingExtractions = true;
                        Task.Factory.StartNew(() => CheckingExtracctions(_ConfigMonitor, PROCNASA.GLOBAL.CONFIG), token);
                    }

                    if (!_bCheckingImportations)
                    {
                        _bCheckingImportations = true;
                        Task.Factory.StartNew(() => CheckingImportations(_ConfigMonitor, PROCNASA.GLOBAL.CONFIG), token);
                    }

                    if (!_bCheckingTray)
                    {
                        _bCheckingTray = true;
                        Task.Factory.StartNew(() => CheckingTray(), token);
                    }

                }
                catch (Exception ex)
                {
                    Global.Funciones.Log(String.Format("Monitoring: {0}", ex.Message), System.Diagnostics.EventLogEntryType.Error, 0);
                }
                finally
                {
                    // The one-millisecond sleep keeps the loop from spinning a core while it waits
                    // for flags to clear.
                    Thread.Sleep(1);
                }
            }
        }

        #region Verificación de funciones

        public void CheckingServer()
        {
            try
            {
                // The socket server restarts only when the configured port differs from the one it
                // is using, so an unchanged port costs nothing.
                var Port = Properties.Settings.Default.AuditaNetServicePort;
                if (Global.GeneralProperties.SocketServer.Port != Port)
                {
                    Global.GeneralProperties.SocketServer.Port = Port;
                    Global.GeneralProperties.SocketServer.Restart();
                }

            }
            catch (Exception ex)
            {
                Global.Funciones.Log("CheckingServer: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
            finally
            {
                _bCheckingServer = false;
            }           
        }

        public void CheckingRequests(MonitorSAT monitor, PROCNASA.BusinessLayer.CLS_Config99 _Config99)
        {
            try
            {
                PROCNASA.GLOBAL.CONFIG = _Config99;

                // Both lists are rebuilt each pass; TempSolicitudes is refilled from the pending
                // queue further down.
                if (TempSolicitudes.Count > 0) TempSolicitudes.Clear();
                if (SolicitudesSat.Count > 0) SolicitudesSat.Clear();

                if (Global.Funciones.EsMultiEmpresa())
                {
                    // Only the projects permitted for the logged-in user's initials are scanned.
                    var ids = CLS_Solicitud_DAL.GetProjectsIdPermitByUserInitials(CLS_RequestManager.UserLogin);
                    foreach (int ProjectId in ids)
                    {
                        var connection = CLS_Solicitud_DAL.getProject(ProjectId);
                        var cadPrincipal = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
                        // The global connection string points at the project's database for the
                        // calls below and is restored in finally, even when one of them throws.
                        PROCNASA.GLOBAL.CONFIG.SystemConnectionString = connection;
                        try
                        {
                        // The shared request object is created once, with the first project's
                        // connection string; later projects pass their own connection explicitly
                        // to GetSolicitudesByProject.
                        if (solicitud_BAL_Defualt == null)
                        {
                            solicitud_BAL_Defualt = new Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL();

                            solicitud_BAL_Defualt.ConnectionString = connection;
                        }
                        var solicitudes = solicitud_BAL_Defualt.GetSolicitudesByProject(ProjectId, connection);

                        if (solicitudes != null)
                            SolicitudesSat.AddRange(solicitudes);


                        // One engine and one SolicitudSAT_BAL are kept per project id. They are
                        // created the first time the project is seen, reused on later passes, and
                        // never removed here.
                        var smart = _SmartsBAL.Find(x => { return x.ProjectId == ProjectId; });
                        if (smart == null)
                            _SmartsBAL.Add(new CLS_smartEngineBAL(connection) { ProjectId = ProjectId });

                        var sol = _SolicitudesBAL.Find(x => { return x.ProjectId == ProjectId; });
                        if (sol == null)
                            _SolicitudesBAL.Add(new SolicitudSAT_BAL(connection) { ProjectId = ProjectId });

                        }
                        finally
                        {
                        PROCNASA.GLOBAL.CONFIG.SystemConnectionString = cadPrincipal;
                        }

                    }

                }
                else
                {
                    // In single-company mode the project id is ProjectCode converted to int;
                    // Convert.ToInt32 throws on a non-numeric code, and the catch below logs it.
                    var smart = _SmartsBAL.Find(x => { return x.ProjectId == Convert.ToInt32(PROCNASA.GLOBAL.CONFIG.ProjectCode); });
                    if (smart == null)
                        _SmartsBAL.Add(new CLS_smartEngineBAL(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) { ProjectId = Convert.ToInt32(PROCNASA.GLOBAL.CONFIG.ProjectCode) });

                    if (solicitud_BAL_Defualt == null)
                        solicitud_BAL_Defualt = new Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL();
                    // Here the list is replaced by the returned one rather than appended to.
                    SolicitudesSat = solicitud_BAL_Defualt.GetSolicitudes();

                    // The SolicitudSAT_BAL, which the Add methods use to reread a request's stored
                    // status, is created only once at least one request exists.
                    if (SolicitudesSat.Count > 0)
                    {
                        var sol = _SolicitudesBAL.Find(x => { return x.ProjectId == Convert.ToInt32(PROCNASA.GLOBAL.CONFIG.ProjectCode); });
                        if (sol == null)
                            _SolicitudesBAL.Add(new SolicitudSAT_BAL(PROCNASA.GLOBAL.CONFIG.SystemConnectionString) { ProjectId = Convert.ToInt32(PROCNASA.GLOBAL.CONFIG.ProjectCode) });
                    }
                }


                // A new request that is already Finalizado is never queued, and an existing
                // pending one that reaches Finalizado is dropped. For other statuses, a new
                // request is added and an existing one has its status copied onto the pending
                // instance.
                foreach (CLS_SolicitudInfo solicitudSat in SolicitudesSat)
                {
                    CLS_SolicitudInfo iRequest = _SolicitudesPendientes.FindByIdAndIdProject(solicitudSat.Id, solicitudSat.ProjectId);
                    if (iRequest == null)
                    {
                        if (solicitudSat.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Finalizado)
                            _SolicitudesPendientes.Add(solicitudSat);

                        // CheckingListas then removes the request from pending if a stage queue
                        // already holds it, so a request is not worked in two places.
                        CheckingListas(solicitudSat);
                    }
                    else
                    {
                        if (solicitudSat.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Finalizado)
                        {
                            // Only the status fields are copied, so the pending instance keeps its
                            // own Procesando flag across passes.
                            iRequest.EstatusAuditaNET = solicitudSat.EstatusAuditaNET;
                            iRequest.DescEstatusAuditaNET = solicitudSat.DescEstatusAuditaNET;
                        }
                        else _SolicitudesPendientes.Remove(iRequest.Id, iRequest.ProjectId);

                        CheckingListas(iRequest);
                    }


                }


                // When all four queues are empty, the pass sleeps TiempoEspera (5000 ms) before
                // returning, and finally then clears the flag, so idle polling happens about every
                // five seconds.
                if (ListasVacias())
                {
                    Thread.Sleep(TiempoEspera);
                    return;
                }

                // Pending items are copied into TempSolicitudes so the loop below walks a separate
                // list while the Add methods and the Finalizado case remove from
                // _SolicitudesPendientes.
                foreach (CLS_SolicitudInfo iRequest in _SolicitudesPendientes.GetAll())
                {
                    var dd = TempSolicitudes.Find(x => x.Id == iRequest.Id && x.ProjectId == iRequest.ProjectId);
                    if (dd == null)
                        TempSolicitudes.Add(iRequest);
                }

                if (_SolicitudesPendientes != null)
                    if (_SolicitudesPendientes.Count() > 0)
                    {
                        foreach (var iSol in TempSolicitudes)
                        {
                            // The lookup here pairs Id with ProjectId, like every other lookup.
                            CLS_SolicitudInfo solicitudSat = _SolicitudesPendientes.FindByIdAndIdProject(iSol.Id, iSol.ProjectId);
                            if (solicitudSat != null)
                            {

                                // A continue inside the switch moves on to the next request, so
                                // only statuses not listed here reach the engine call below.
                                switch (solicitudSat.EstatusAuditaNET)
                                {
                                    case CLS_SolicitudInfo.Estatus.EnColaDescarga:
                                        this.AddDescarga(solicitudSat);
                                        continue;
                                    case CLS_SolicitudInfo.Estatus.Extrayendo:
                                        this.AddExtraccion(solicitudSat);
                                        continue;
                                    case CLS_SolicitudInfo.Estatus.Importando:
                                        this.AddImportacion(solicitudSat);
                                        continue;
                                    case CLS_SolicitudInfo.Estatus.Finalizado:
                                        _SolicitudesPendientes.Remove(iSol.Id, iSol.ProjectId);
                                        continue;

                                }

                                // Procesando keeps a request from being started twice; it is set
                                // before the call and is not cleared anywhere in this class.
                                if (!solicitudSat.Procesando) {



                                    var smart = _SmartsBAL.Find(x => { return x.ProjectId == solicitudSat.ProjectId; });

                                    if (smart != null)
                                    {
                                        solicitudSat.Procesando = true;
                                        // ExecuteSmart is called on this thread here, whereas the
                                        // stage checks wrap it in a new task.
                                        _PerformAction.ExecuteSmart(smart, solicitudSat);
                                    }
                                }
                            }
                        }
                    }
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("CheckingRequests: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
            finally
            {
                // The short sleep before the flag clears delays the next request pass by at least
                // a millisecond.
                Thread.Sleep(1);
                _bCheckingRequests = false;
            }

        }

        /// <summary>
        /// Admits a request to the download queue only when the connected DESCARGA clients number
        /// at or below DescargasSimultaneas. With a limit of 2, two connected clients still admit
        /// it, while three leave it in pending for a later pass. A request that is already queued
        /// is instead checked against its stored status and dropped from the queue once that status
        /// is no longer EnColaDescarga.
        /// </summary>
        public void AddDescarga(CLS_SolicitudInfo solicitud)
        {

            var clients = ConnectedClientBal.FindClientsByProcess("DESCARGA");
            if (clients != null && clients.Count <= _ConfigMonitor.Configuracion.DescargasSimultaneas)
            {
                if (_DescargasPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId) == null)
                {
                    _DescargasPendientes.Add(solicitud);
                    _SolicitudesPendientes.Remove(solicitud);
                }
                else
                {
                    SolicitudSAT_BAL solicitudSATBAL = _SolicitudesBAL.Find(x => { return x.ProjectId == solicitud.ProjectId;});
                    
                    if (solicitudSATBAL != null)
                    {
                        // The status is reread from storage by IdSolicitud, so the decision uses
                        // the stored state rather than the in-memory copy.
                        CLS_SolicitudInfo solicitudSATInfo = solicitudSATBAL.GetEntityObjectId(solicitud.IdSolicitud);
                        if (solicitudSATInfo != null)
                            if (solicitudSATInfo.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.EnColaDescarga)
                                _DescargasPendientes.Remove(solicitud);
                    }
                }

            }
        }

        /// <summary>
        /// Follows the same admission rule for EXTRACCION clients, capped by the
        /// DescargasSimultaneas setting; a queued request leaves the queue once its stored status
        /// is no longer Extrayendo.
        /// </summary>
        public void AddExtraccion(CLS_SolicitudInfo solicitud)
        {
            var clients = ConnectedClientBal.FindClientsByProcess("EXTRACCION");
            if (clients != null && clients.Count <= _ConfigMonitor.Configuracion.DescargasSimultaneas)
            {
                if (_ExtraccionesPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId) == null)
                {
                    _ExtraccionesPendientes.Add(solicitud);
                    _SolicitudesPendientes.Remove(solicitud);
                }
                else
                {
                    SolicitudSAT_BAL solicitudSATBAL = _SolicitudesBAL.Find(x => { return x.ProjectId == solicitud.ProjectId; });
                    if (solicitudSATBAL != null)
                    {
                        CLS_SolicitudInfo solicitudSATInfo = solicitudSATBAL.GetEntityObjectId(solicitud.IdSolicitud);
                        if (solicitudSATInfo != null)
                            if (solicitudSATInfo.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Extrayendo)
                                _ExtraccionesPendientes.Remove(solicitud);
                    }
                }
            }
        }

       /// <summary>
       /// Follows the same rule for IMPORTACION clients, capped by ImportacionesSimultaneas; a
       /// queued request leaves the queue once its stored status is no longer Importando.
       /// </summary>
       public void AddImportacion(CLS_SolicitudInfo solicitud)
        {
            var clients = ConnectedClientBal.FindClientsByProcess("IMPORTACION");

            if (clients != null && clients.Count <= _ConfigMonitor.Configuracion.ImportacionesSimultaneas)
            {
                if (_ImportacionesPendientes.FindByIdAndIdProject(solicitud.Id, solicitud.ProjectId) == null)
                {
                    _ImportacionesPendientes.Add(solicitud);
                    _SolicitudesPendientes.Remove(solicitud);
                }
                else
                {
                    SolicitudSAT_BAL solicitudSATBAL = _SolicitudesBAL.Find(x => { return x.ProjectId == solicitud.ProjectId; });
                    if (solicitudSATBAL != null)
                    {
                        CLS_SolicitudInfo solicitudSATInfo = solicitudSATBAL.GetEntityObjectId(solicitud.IdSolicitud);
                        if (solicitudSATInfo != null)
                            if (solicitudSATInfo.EstatusAuditaNET != CLS_SolicitudInfo.Estatus.Importando)
                                _ImportacionesPendientes.Remove(solicitud);
                    }
                }
            }
        }


        public void CheckingDownloads(MonitorSAT monitor, PROCNASA.BusinessLayer.CLS_Config99 _Config99)
        {
            try
            {
                // An empty queue sleeps TiempoEspera and returns, so this check polls about every
                // five seconds when idle.
                if (_DescargasPendientes.Count() > 0)
                {
                    PROCNASA.GLOBAL.CONFIG = _Config99;

                    var clients = ConnectedClientBal.FindClientsByProcess("DESCARGA");
                    // iniciadas counts the downloads started in this pass. Traced with a limit of
                    // 3 and one connected client: the tests 1+0, 1+1 and 1+2 pass and start three
                    // downloads, then 1+3 fails, so the remaining items wait for a later pass.
                    int iniciadas = 0;

                    foreach (CLS_SolicitudInfo iDescarga in _DescargasPendientes.GetAll())
                    {
                        // The client count is read once before the loop, and each download started
                        // in this pass is added to it, so the pass stays within the limit.
                        if (clients != null && clients.Count + iniciadas <= monitor.Configuracion.DescargasSimultaneas && !iDescarga.Procesando)
                        {
                            // Requests whose project has no engine yet are skipped without being
                            // marked, so they are retried once CheckingRequests has created one.
                            var smart = _SmartsBAL.Find(x => { return x.ProjectId == iDescarga.ProjectId; });
                            if (smart != null)
                            {
                                // Procesando is set before the task starts, so the next pass,
                                // which may begin while that task is still running, skips the
                                // item.
                                iDescarga.Procesando = true;
                                iniciadas++;
                                // The download runs on its own task, so this check returns quickly
                                // while downloads continue. The item stays in the queue until
                                // AddDescarga sees its status change.
                                Task.Factory.StartNew(() => _PerformAction.ExecuteSmart(smart, iDescarga));
                            }
                        }
                    }
                }
                else
                    Thread.Sleep(TiempoEspera);
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("CheckingDownloads:" + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
            finally
            {
                _bCheckingDownloads = false;
            }
        }

        public void CheckingExtracctions(MonitorSAT monitor, PROCNASA.BusinessLayer.CLS_Config99 _Config99)
        {
            try
            {
                if (_ExtraccionesPendientes.Count() > 0)
                {
                    PROCNASA.GLOBAL.CONFIG = _Config99;

                    var clients = ConnectedClientBal.FindClientsByProcess("EXTRACCION");

                    foreach (CLS_SolicitudInfo iExtraccion in _ExtraccionesPendientes.GetAll())
                    {
                        // The count read before the loop stays fixed during the pass. With a limit
                        // of 2 and no clients connected, five queued items whose projects have
                        // engines all pass the test and start in the same pass.
                        if (clients != null && clients.Count <= monitor.Configuracion.DescargasSimultaneas && !iExtraccion.Procesando)
                        {
                            var smart = _SmartsBAL.Find(x => { return x.ProjectId == iExtraccion.ProjectId; });
                            if (smart != null)
                            {
                                iExtraccion.Procesando = true;
                                Task.Factory.StartNew(() => _PerformAction.ExecuteSmart(smart, iExtraccion));
                            }
                        }
                    }
                }
                else
                    Thread.Sleep(TiempoEspera);
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("CheckingExtracctions: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
            finally
            {
                _bCheckingExtractions = false;
            }
        }

        public void CheckingImportations(MonitorSAT monitor, PROCNASA.BusinessLayer.CLS_Config99 _Config99)
        {
            try
            {
                if (_ImportacionesPendientes.Count() > 0)
                {
                    PROCNASA.GLOBAL.CONFIG = _Config99;

                    var clients = ConnectedClientBal.FindClientsByProcess("IMPORTACION");

                    foreach (CLS_SolicitudInfo iImportacion in _ImportacionesPendientes.GetAll())
                    {
                        // Imports use ImportacionesSimultaneas and, as with extractions, the
                        // client count read before the loop is not raised as imports start in this
                        // pass.
                        if (clients != null && clients.Count <= monitor.Configuracion.ImportacionesSimultaneas && !iImportacion.Procesando)
                        {
                            var smart = _SmartsBAL.Find(x => x.ProjectId == iImportacion.ProjectId);
                            if (smart != null)
                            {
                                iImportacion.Procesando = true;
                                Task.Factory.StartNew(() => _PerformAction.ExecuteSmart(smart, iImportacion));
                            }
                        }
                    }
                }
                else
                    Thread.Sleep(TiempoEspera);
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("CheckingImportations: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
            finally
            {
                _bCheckingImportations = false;
            }
        }

        public void CheckingTray()
        {
            try
            {
                // Runs one tray check per pass; an exception is logged and the flag still clears,
                // so the next pass tries again.
                CLS_Tray_BAL.VerifyTray();
            }
            catch (Exception ex)
            {
                Global.Funciones.Log("CheckingTray: " + ex.Message, System.Diagnostics.EventLogEntryType.Error, 0);
            }
            finally
            {
                _bCheckingTray = false;
            }
        }

        #endregion

        #region Métodos privados

        /// <summary>
        /// A missing file is first created from a default MonitorSAT and then read back like an
        /// existing one, so both paths go through LoadFromFile.
        /// </summary>
        private void LoadConfig(string PathFileConfig)
        {
            if (!System.IO.File.Exists(PathFileConfig))
            {
                // Carga la configuración por defecto
                _ConfigMonitor = new MonitorSAT();

                _ConfigMonitor.SaveToFile(PathFileConfig);
            }

            _ConfigMonitor = MonitorSAT.LoadFromFile(PathFileConfig);
        }

       /// <summary>
       /// A relative name such as monitor.cfg resolves against the application base directory; a
       /// rooted path is returned as given.
       /// </summary>
       private string SearchFilePath(string FileName)
        {
            if (String.IsNullOrWhiteSpace(System.IO.Path.GetPathRoot(FileName)))
                return System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, FileName);

            return FileName;
        }

        /// <summary>
        /// Removes the request from pending when any stage queue holds it under the same Id and
        /// ProjectId; matches in more than one queue issue more than one removal.
        /// </summary>
        private void CheckingListas(CLS_SolicitudInfo FindSolicitud)
        {
            if (_DescargasPendientes.FindByIdAndIdProject(FindSolicitud.Id, FindSolicitud.ProjectId) != null)
                _SolicitudesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
            if (_ExtraccionesPendientes.FindByIdAndIdProject(FindSolicitud.Id, FindSolicitud.ProjectId) != null)
                _SolicitudesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
            if (_ImportacionesPendientes.FindByIdAndIdProject(FindSolicitud.Id, FindSolicitud.ProjectId) != null)
                _SolicitudesPendientes.Remove(FindSolicitud.Id, FindSolicitud.ProjectId);
        }

        /// <summary>
        /// True only when pending and all three stage queues are empty, which lets CheckingRequests
        /// sleep instead of scanning.
        /// </summary>
        private bool ListasVacias()
        {
            return (_SolicitudesPendientes.Count() <= 0 && _DescargasPendientes.Count() <= 0 && _ExtraccionesPendientes.Count() <= 0 && _ImportacionesPendientes.Count() <= 0);
        }
        #endregion

        #region Propiedades privadas
        /// <summary>
        /// These are the busy flags, one per check: Monitoring sets a flag before starting that
        /// check, and the check clears it in finally.
        /// </summary>
        private bool _bCheckingServer;
        private bool _bCheckingRequests;
        private bool _bCheckingDownloads;
        private bool _bCheckingExtractions;
        private bool _bCheckingImportations;
        private bool _bCheckingTray;
        /// <summary>
        /// Replaced by Start and nulled by Stop; Monitoring reads it once at entry.
        /// </summary>
        private CancellationTokenSource MonitoringTokenSource;
        /// <summary>
        /// Pending holds requests not yet handed to a stage; the three stage queues hold requests
        /// admitted by the Add methods until their stored status moves on.
        /// </summary>
        private CLS_SolicitudesPendientes_BAL _SolicitudesPendientes = new CLS_SolicitudesPendientes_BAL();
        private CLS_DescargasPendientes_BAL _DescargasPendientes = new CLS_DescargasPendientes_BAL();
        private CLS_ExtraccionesPendientes_BAL _ExtraccionesPendientes = new CLS_ExtraccionesPendientes_BAL();
        private CLS_ImportacionesPendientes_BAL _ImportacionesPendientes = new CLS_ImportacionesPendientes_BAL();
        /// <summary>
        /// Read from settings when the instance is built; Start combines it with the base
        /// directory.
        /// </summary>
        private string ConfigMonitorFileName = Properties.Settings.Default.ConfigMonitorSatFileName;
        private CLS_PerformAction _PerformAction = new CLS_PerformAction();
        /// <summary>
        /// Shared instance used to count connected clients per process name for the concurrency
        /// limits.
        /// </summary>
        public CLS_ConnectedClient_BAL ConnectedClientBal = CLS_ConnectedClient_BAL.GetInstance();
        /// <summary>
        /// Per-pass snapshot of pending requests, cleared at the start of each CheckingRequests
        /// pass.
        /// </summary>
        private List<CLS_SolicitudInfo> TempSolicitudes = new List<CLS_SolicitudInfo>();
       private Core.BusinessLayer.SATWSProcess.CLS_Solicitud_BAL solicitud_BAL_Defualt;

        /// <summary>
        /// Holds one engine per project id, added by CheckingRequests and looked up by
        /// CheckingRequests and each stage check.
        /// </summary>
        private List<CLS_smartEngineBAL> _SmartsBAL= new List<CLS_smartEngineBAL>();

        private List<SolicitudSAT_BAL> _SolicitudesBAL = new List<SolicitudSAT_BAL>();
        private CLS_GeneralConfig_BAL GralConfigBal;
        private MonitorSAT _ConfigMonitor;
        /// <summary>
        /// Milliseconds an idle check sleeps before returning.
        /// </summary>
        private int TiempoEspera = 5000;
        /// <summary>
        /// Requests read from the data layer in the latest CheckingRequests pass.
        /// </summary>
        private List<CLS_SolicitudInfo> SolicitudesSat = new List<CLS_SolicitudInfo>();

        #endregion
    }
}
