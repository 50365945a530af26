/*
 * Runs a background monitor that moves download requests through a queue state file with four
 * lists: waiting for download, downloading, waiting for import and importing. A slow timer reloads
 * the requests of every configured project, verifies each one through
 * CLS_SATWSProcess.VerifyRequestWSSAT and appends those that reach Terminada to the download wait
 * list. A fast timer reloads the state file and keeps, moves or drops each entry by the status
 * stored in its project's database. It also starts separate AuditaNET.exe processes within the
 * configured limits and writes the lists back. Both passes run under one lock because they share
 * the state file, the SATWSMonitor field and the project selection held in PROCNASA.GLOBAL.CONFIG.
 * StartMonitor must run first: it logs in, loads configuration and data, wires the timers and
 * starts them.
 */
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.MonitorSAT;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using static LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// Holds the monitor state for one service instance; the timer handlers below run on pool
    /// threads and all work on these fields.
    /// </summary>
    public class CLS_MonitorSolicitudesCFDI_BAL
    {
        /// <summary>
        /// Fires the verification pass. It starts at 100 ms so the first pass runs right after
        /// start, and VerifyTimer_Tick then resets it to the configured period in milliseconds.
        /// </summary>
        System.Timers.Timer VerifyTimer = new System.Timers.Timer();
        /// <summary>
        /// Drives the queue pass every 5 seconds; the pass stops this timer on entry and starts it
        /// again when it finishes.
        /// </summary>
        System.Timers.Timer ContinuosTimer = new System.Timers.Timer();
        /// <summary>
        /// Ticks every second while a verification wait is pending; its handler only reads
        /// SecondsToWait and ToProcessDate.
        /// </summary>
        System.Timers.Timer WaitTimer = new System.Timers.Timer();
        /// <summary>
        /// Taken by both the queue pass and the verification pass, so the state file, SATWSMonitor
        /// and the project selected in PROCNASA.GLOBAL.CONFIG are changed by one pass at a time.
        /// </summary>
        private readonly object QueueLock = new object();

        /// <summary>
        /// Starts as the resource value and is made absolute by FixPath in StartMonitor; every
        /// later load and save of the queue state uses it.
        /// </summary>
        string MonitorConfigPath = Properties.Resources.MonitorConfigFileName;
        /// <summary>
        /// In-memory copy of the queue state file. Several methods replace it with a fresh load, so
        /// a value read from it is only as current as the last load.
        /// </summary>
        MonitorSAT SATWSMonitor;

        /// <summary>
        /// Verification period in seconds: Frecuencia in minutes times 60, with a floor of one
        /// minute; e.g. Frecuencia 5 gives 300.
        /// </summary>
        int SecondsToWait;
        Boolean Processing;
        /// <summary>
        /// Moment the next verification pass is due, set when VerifyTimer is restarted.
        /// </summary>
        DateTime ToProcessDate;
        /// <summary>
        /// Requests loaded by LoadData from every configured project, each stamped with its project
        /// id; VerifyRequests walks it by index and SetEstatusToRow writes into it.
        /// </summary>
        List<CLS_SolicitudInfo> SolicitudesListInfo;

        System.Timers.Timer TimerTest = new System.Timers.Timer();
        
        #region Initialization

        /// <summary>
        /// Order matters here. Login and the Projects.sys check come before anything reads
        /// projects, and LoadConfig must set SATWSMonitor before LoadData walks its project list.
        /// The handlers are wired before StartBarButtonItem_ItemClick starts the timers. Any
        /// failure is only logged, which leaves every timer stopped.
        /// </summary>
        public void StartMonitor()
        {
            try
            {
                Log("Monitor de solicitudes iniciado.");
                // The third argument "." is passed as given; a non-empty return from Login is an
                // error message.
                String[] Args = new string[] { CLS_Service_BAL.UserLogin, CLS_Service_BAL.UserPassword, "." };
                string result = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Classes.CLS_Execute().Login(Args, AppDomain.CurrentDomain.BaseDirectory);
                if (!string.IsNullOrWhiteSpace(result))
                {
                    throw new Exception($"Error al tratar de cargar la configuración de proyecto. Corrija y reinicie el servicio: {result}");
                }
                // Projects.sys is the only source GetProjectFromSys reads, so without it no
                // project could be selected.
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.sys")))
                {
                    throw new Exception("No se encontró el archivo [Projects.sys]. Corrija y reinicie el servicio.");
                }
                MonitorConfigPath = FixPath(MonitorConfigPath);
                LoadConfig();
                LoadData();
                WaitTimer.Elapsed += WaitTimer_Tick;
                WaitTimer.Interval = 1000;

                ContinuosTimer.Elapsed += ContinuosTimer_Tick;
                ContinuosTimer.Interval = 5000;

                VerifyTimer.Elapsed += VerifyTimer_Tick;
                // Starts VerifyTimer and ContinuosTimer; WaitTimer is started later by
                // ExecuteVerifyRequests.
                StartBarButtonItem_ItemClick();
            }
            catch (Exception ex)
            {
                Log($"StartMonitor: {ex.Message}");
            }
        }

        /// <summary>
        /// Stops all three timers without detaching their handlers; a pass already running on a
        /// pool thread is not interrupted by Stop.
        /// </summary>
        public void StopMonitor()
        {
            try
            {
                Log("Monitor de solicitudes detenido.");
                StopBarButtonItem_ItemClick();
            }
            catch (Exception ex)
            {
                Log($"StopMonitor: {ex.Message}");
            }
        }

        #endregion Initialization

        #region Functions

        /// <summary>
        /// Puts VerifyTimer back at 100 ms, so the first verification follows almost at once
        /// instead of after a full period.
        /// </summary>
        private void StartBarButtonItem_ItemClick()
        {
            Processing = true;
            VerifyTimer.Interval = 100;
            VerifyTimer.Start();
            ContinuosTimer.Start();
        }

        private void StopBarButtonItem_ItemClick()
        {
            WaitTimer.Stop();
            Processing = false;
            VerifyTimer.Stop();
            ContinuosTimer.Stop();
        }

        /// <summary>
        /// Recomputes SecondsToWait from the last loaded configuration on each tick, so a changed
        /// Frecuencia takes effect from the next period. For example, Frecuencia 0 is raised to 1
        /// and gives a 60000 ms interval.
        /// </summary>
        private void VerifyTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                SecondsToWait = Math.Max(1, SATWSMonitor.Configuracion.Frecuencia) * 60;
                // The interval is rewritten whenever it differs from the configured period, which
                // also covers the 100 ms start value.
                if ((VerifyTimer.Interval == 100 && SecondsToWait > 0) || VerifyTimer.Interval != (SecondsToWait * 1000))
                {
                    VerifyTimer.Interval = SecondsToWait * 1000;
                }
                ExecuteVerifyRequests();
            }
            catch (Exception ex)
            {
                Log($"VerifyTimer_Tick: {ex.Message}");
            }
        }

        /// <summary>
        /// Compares the due time with now and builds a countdown text of hours, minutes and seconds
        /// from the difference.
        /// </summary>
        private void WaitTimer_Tick(object sender, EventArgs e)
        {
            if (SecondsToWait > 0)
            {
                TimeSpan diff = ToProcessDate - DateTime.Now;
                String counter = $"La verificación iniciará en {String.Format("{0:00}", diff.Hours)} hrs {String.Format("{0:00}", diff.Minutes)} min {String.Format("{0:00}", diff.Seconds)} s";
            }
        }

        /// <summary>
        /// Stops its own timer, reloads the state file, rebuilds the four lists in a fixed order,
        /// saves them and restarts the timer. Running downloads are handled before the download
        /// wait list, so the concurrency check counts downloads still in progress. Finished
        /// downloads are moved to the import wait list before that list is processed, so they can
        /// start importing in the same pass.
        /// </summary>
        private void ContinuosTimer_Tick(object sender, EventArgs e)
        {
            lock (QueueLock)
            {
            try
            {
                // Stopping first keeps ticks from piling up on QueueLock while a slow pass runs.
                ContinuosTimer.Stop();
                // Reloaded so entries written to the file since the last pass, such as those from
                // SendRequestToWait, are included.
                SATWSMonitor = MonitorSAT.LoadFromFile(this.MonitorConfigPath);
                // Rebuilt list of running downloads: entries still running are kept here, newly
                // launched ones are appended below, and it replaces Descargando at the end.
                List<MonitorSATDescargando> NewDescargando = new List<MonitorSATDescargando>();
                foreach (MonitorSATDescargando item in SATWSMonitor.Descargando)
                {
                    try
                    {
                        // Each entry's request is read from its own project's database, so the
                        // connection string is built per item from Projects.sys.
                        CoreFoundation.Chk_Net.BusinessLayer.CLS_Project BLProject = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                        CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo = GetProjectFromSys(item.IdProyecto);
                        string ConnectionString = BLProject.GetConnectionStringsObject(ProjectInfo).SystemConnectionString;
                        VerifySelectProject(item.IdProyecto);
                        var tempREquestSAT = new CLS_Solicitud_BAL().GetEntityObject(item.NumDocSolicitud, ConnectionString);
                        // Descargando or Terminada keeps the entry as running. Descargada moves it
                        // to the import wait list with the next priority number. Any other status
                        // drops it from every list.
                        if (tempREquestSAT.EstatusAuditaNET == SolicitudSAT.Status.Descargando || tempREquestSAT.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                        {
                            NewDescargando.Add(item);
                        }
                        else if (tempREquestSAT.EstatusAuditaNET == SolicitudSAT.Status.Descargada)
                        {
                            if (SATWSMonitor.EnEsperaImportacion == null)
                            {
                                SATWSMonitor.EnEsperaImportacion = new List<MonitorSATEnEsperaDeImportacion>();
                            }
                            SATWSMonitor.EnEsperaImportacion.Add(new MonitorSATEnEsperaDeImportacion
                            {
                                NumDocSolicitud = tempREquestSAT.Id,
                                IdSolicitudSAT = tempREquestSAT.IdSolicitud,
                                IdProyecto = item.IdProyecto,
                                Prioridad = SATWSMonitor.EnEsperaImportacion.Count + 1
                            });
                        }
                    }
                    catch (Exception _ex)
                    {
                        // A failing entry is logged and not copied into NewDescargando, so it
                        // leaves the running list.
                        Log($"Error al encolar descarga (Proyecto: {item.IdProyecto}, NumDocSolicitud: {item.IdSolicitudSAT}). {_ex.Message}");
                    }
                }
                List<MonitorSATEnEsperaDeDescarga> NewEnEsperaDeDescarga = new List<MonitorSATEnEsperaDeDescarga>();
                // Lower Prioridad goes first; entries left waiting are renumbered 1, 2, ... in
                // this order.
                SATWSMonitor.EnEsperaDescarga.Sort((x, y) => x.Prioridad.CompareTo(y.Prioridad));
                foreach (MonitorSATEnEsperaDeDescarga item in SATWSMonitor.EnEsperaDescarga)
                {
                    try
                    {
                        // DescargasSimultaneas 0 means no limit, and every waiting request is
                        // launched.
                        if (SATWSMonitor.Configuracion.DescargasSimultaneas == 0)
                        {
                            LaunchDownload(new CLS_SolicitudInfo { Id = item.NumDocSolicitud, ProjectId = item.IdProyecto });
                            NewDescargando.Add(new MonitorSATDescargando
                            {
                                NumDocSolicitud = item.NumDocSolicitud,
                                IdSolicitudSAT = item.IdSolicitudSAT,
                                IdProyecto = item.IdProyecto
                            });
                        }
                        else if (SATWSMonitor.Configuracion.DescargasSimultaneas > NewDescargando.Count)
                        {
                            // The limit counts downloads still running plus those just launched.
                            // For example, limit 2 with one running and three waiting launches the
                            // first waiting one and keeps the other two with priorities 1 and 2.
                            LaunchDownload(new CLS_SolicitudInfo { Id = item.NumDocSolicitud, ProjectId = item.IdProyecto });
                            NewDescargando.Add(new MonitorSATDescargando
                            {
                                NumDocSolicitud = item.NumDocSolicitud,
                                IdSolicitudSAT = item.IdSolicitudSAT,
                                IdProyecto = item.IdProyecto
                            });
                        }
                        else
                        {
                            // Numbering from 1 keeps the priorities dense and in sorted order.
                            item.Prioridad = NewEnEsperaDeDescarga.Count + 1;
                            NewEnEsperaDeDescarga.Add(item);
                        }
                    }
                    catch (Exception _ex)
                    {
                        // If LaunchDownload throws, the entry reaches neither list and leaves the
                        // queue.
                        Log($"Error al ejecutar descarga (Proyecto: {item.IdProyecto}, NumDocSolicitud: {item.IdSolicitudSAT}). {_ex.Message}");
                    }
                }
                // Import entries stay while the request is Descargada, Extrayendo or Importando;
                // any other status drops them.
                List<MonitorSATImportando> NewImportando = new List<MonitorSATImportando>();
                foreach (MonitorSATImportando item in SATWSMonitor.Importando)
                {
                    try
                    {
                        CoreFoundation.Chk_Net.BusinessLayer.CLS_Project BLProject = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                        CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo = GetProjectFromSys(item.IdProyecto);
                        string ConnectionString = BLProject.GetConnectionStringsObject(ProjectInfo).SystemConnectionString;
                        VerifySelectProject(item.IdProyecto);
                        CLS_SolicitudInfo tempREquestSAT = new CLS_Solicitud_BAL().GetEntityObject(item.NumDocSolicitud, ConnectionString);
                        if (tempREquestSAT.EstatusAuditaNET == SolicitudSAT.Status.Extrayendo || tempREquestSAT.EstatusAuditaNET == SolicitudSAT.Status.Importando || tempREquestSAT.EstatusAuditaNET == SolicitudSAT.Status.Descargada)
                        {
                            NewImportando.Add(item);
                        }
                    }
                    catch (Exception _ex)
                    {
                        // A failing entry is logged and not kept.
                        Log($"Error al encolar importación (Proyecto: {item.IdProyecto}, NumDocSolicitud: {item.IdSolicitudSAT}). {_ex.Message}");
                    }
                }
                List<MonitorSATEnEsperaDeImportacion> NewEnEsperaDeImportacion = new List<MonitorSATEnEsperaDeImportacion>();
                // Sorted by Prioridad like the download queue; the list also holds the entries
                // moved here by the first loop of this pass.
                SATWSMonitor.EnEsperaImportacion.Sort((x, y) => x.Prioridad.CompareTo(y.Prioridad));
                foreach (MonitorSATEnEsperaDeImportacion iEsperando in SATWSMonitor.EnEsperaImportacion)
                {
                    try
                    {
                        // Two limits apply: ImportacionesSimultaneas caps all running imports and
                        // ImportacionesPorEmpresa caps those of one project. A value of 0 means no
                        // cap for either.
                        if (SATWSMonitor.Configuracion.ImportacionesSimultaneas == 0)
                        {
                            if (SATWSMonitor.Configuracion.ImportacionesPorEmpresa == 0)
                            {
                                LaunchImport(new CLS_SolicitudInfo { Id = iEsperando.NumDocSolicitud, ProjectId = iEsperando.IdProyecto });
                                NewImportando.Add(new MonitorSATImportando
                                {
                                    NumDocSolicitud = iEsperando.NumDocSolicitud,
                                    IdSolicitudSAT = iEsperando.IdSolicitudSAT,
                                    IdProyecto = iEsperando.IdProyecto
                                });
                            }
                            else if (SATWSMonitor.Configuracion.ImportacionesPorEmpresa > NewImportando.FindAll(x => x.IdProyecto == iEsperando.IdProyecto).Count)
                            {
                                // The per-project count runs over NewImportando. For example, a
                                // cap of 1 with a project 5 import running re-queues a waiting
                                // project 5 entry but still launches a waiting project 7 entry.
                                LaunchImport(new CLS_SolicitudInfo { Id = iEsperando.NumDocSolicitud, ProjectId = iEsperando.IdProyecto });
                                NewImportando.Add(new MonitorSATImportando
                                {
                                    NumDocSolicitud = iEsperando.NumDocSolicitud,
                                    IdSolicitudSAT = iEsperando.IdSolicitudSAT,
                                    IdProyecto = iEsperando.IdProyecto
                                });
                            }
                            else
                            {
                                iEsperando.Prioridad = NewEnEsperaDeImportacion.Count + 1;
                                NewEnEsperaDeImportacion.Add(iEsperando);
                            }
                        }
                        else if (SATWSMonitor.Configuracion.ImportacionesSimultaneas > NewImportando.Count)
                        {
                            // Below the total cap, the per-project check works the same way as in
                            // the uncapped branch above.
                            if (SATWSMonitor.Configuracion.ImportacionesPorEmpresa == 0)
                            {
                                LaunchImport(new CLS_SolicitudInfo { Id = iEsperando.NumDocSolicitud, ProjectId = iEsperando.IdProyecto });
                                NewImportando.Add(new MonitorSATImportando
                                {
                                    NumDocSolicitud = iEsperando.NumDocSolicitud,
                                    IdSolicitudSAT = iEsperando.IdSolicitudSAT,
                                    IdProyecto = iEsperando.IdProyecto
                                });
                            }
                            else if (SATWSMonitor.Configuracion.ImportacionesPorEmpresa > NewImportando.FindAll(x => x.IdProyecto == iEsperando.IdProyecto).Count)
                            {
                                LaunchImport(new CLS_SolicitudInfo { Id = iEsperando.NumDocSolicitud, ProjectId = iEsperando.IdProyecto });
                                NewImportando.Add(new MonitorSATImportando
                                {
                                    NumDocSolicitud = iEsperando.NumDocSolicitud,
                                    IdSolicitudSAT = iEsperando.IdSolicitudSAT,
                                    IdProyecto = iEsperando.IdProyecto
                                });
                            }
                            else
                            {
                                iEsperando.Prioridad = NewEnEsperaDeImportacion.Count + 1;
                                NewEnEsperaDeImportacion.Add(iEsperando);
                            }
                        }
                        else
                        {
                            // Total cap reached; for example, ImportacionesSimultaneas 3 with
                            // three imports running re-queues every remaining entry.
                            iEsperando.Prioridad = NewEnEsperaDeImportacion.Count + 1;
                            NewEnEsperaDeImportacion.Add(iEsperando);
                        }
                    }
                    catch (Exception _ex)
                    {
                        // If LaunchImport throws, the entry is dropped from both lists.
                        Log($"Error al encolar importación (Proyecto: {iEsperando.IdProyecto}, NumDocSolicitud: {iEsperando.IdSolicitudSAT}). {_ex.Message}");
                    }
                }
                // The rebuilt lists replace the old ones only after all four loops. The file is
                // then saved and read back so SATWSMonitor matches what was written.
                SATWSMonitor.EnEsperaDescarga = NewEnEsperaDeDescarga;
                SATWSMonitor.Descargando = NewDescargando;
                SATWSMonitor.EnEsperaImportacion = NewEnEsperaDeImportacion;
                SATWSMonitor.Importando = NewImportando;
                SATWSMonitor.SaveToFile(this.MonitorConfigPath);
                SATWSMonitor = MonitorSAT.LoadFromFile(this.MonitorConfigPath);
                ContinuosTimer.Start();
            }
            catch (Exception ex)
            {
                Log($"ContinuosTimer_Tick: {ex.Message}");
            }
            }
        }

        /// <summary>
        /// Creates a default state file when none exists, so LoadFromFile always has a file to
        /// read. It also sets the first SecondsToWait and prunes old log files.
        /// </summary>
        private void LoadConfig()
        {
            if (!File.Exists(MonitorConfigPath))
            {
                SATWSMonitor = new MonitorSAT();
                SATWSMonitor.SaveToFile(MonitorConfigPath);
            }
            SATWSMonitor = MonitorSAT.LoadFromFile(MonitorConfigPath);
            SecondsToWait = Math.Max(1, SATWSMonitor.Configuracion.Frecuencia) * 60;
            ClearOldFileLogs();
        }

        /// <summary>
        /// Gathers the requests in the listed status codes, project by project. VerifySelectProject
        /// runs first for each project so PROCNASA.GLOBAL.CONFIG holds that project's connection
        /// strings during the query. A project that fails is logged and skipped, and the rest still
        /// load.
        /// </summary>
        private void LoadData()
        {
            int[] StatusId = new int[] { 0, 2, 1, 3 };
            List<CLS_SolicitudInfo> LISTSolicitudesSATWS = new List<CLS_SolicitudInfo>();
            foreach (MonitorSATProyecto Project in SATWSMonitor.Proyectos)
            {
                try
                {
                    VerifySelectProject(Project.IdProyecto);
                    CLS_Solicitud_BAL BLSolicitudWS = new CLS_Solicitud_BAL();
                    List<CLS_SolicitudInfo> LISTSolicitudes = BLSolicitudWS.GetEntityObjectByEstatus(StatusId);
                    foreach (CLS_SolicitudInfo item in LISTSolicitudes)
                    {
                        // Each item carries the project it came from, which VerifyRequests and
                        // SendRequestToWait use to select that project again.
                        item.ProjectId = Project.IdProyecto;
                        LISTSolicitudesSATWS.Add(item);
                    }
                }
                catch (Exception _ex)
                {
                    Log($"Error al tratar de cargar las solicitudes del proyecto [{Project.IdProyecto}] [{Project.RFCEmpresa}]: {_ex.Message}");
                }
            }
            if (SATWSMonitor.Proyectos.Count <= 0)
            {
                Log("No hay proyectos configurados.");
            }
            // Replaced as a whole, so a verification pass never mixes old and new rows.
            this.SolicitudesListInfo = LISTSolicitudesSATWS;
        }

        /// <summary>
        /// Points the shared PROCNASA.GLOBAL.CONFIG at one project. It looks the id up in
        /// Projects.sys, copies the project's connection strings into the CONN_STRING fields and
        /// checks that the system database can be reached. It throws for an id of 0 or below, an
        /// unknown id or a failed connection. The selection lasts until the next call.
        /// </summary>
        private void VerifySelectProject(int ProjectId)
        {
            if (ProjectId <= 0)
            {
                throw new Exception("No se recibió el Id del proyecto");
            }
            CoreFoundation.Chk_Net.BusinessLayer.CLS_Project BLProject = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
            CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo = GetProjectFromSys(Convert.ToInt32(ProjectId));
            if (ProjectInfo == null)
            {
                throw new Exception($"No fue posible encontrar al proyecto especificado: {ProjectId}");
            }
            PROCNASA.GLOBAL.CONFIG = BLProject.GetConnectionStringsObject(ProjectInfo);
            // The CONN_STRING fields mirror the connection strings just loaded, so code reading
            // either set of fields sees this project.
            PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = PROCNASA.GLOBAL.CONFIG.EstuderConnectionString;
            PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = PROCNASA.GLOBAL.CONFIG.PassConnectionString;
            PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;
            if (!PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                throw new Exception($"No fue posible contectarse al proyecto especificado: {ProjectId}");
            }
        }

        /// <summary>
        /// Runs under QueueLock so the queue pass cannot change the state file or the project
        /// selection mid-verification. All timers stop first, so none fires during the reload. The
        /// queue timer restarts right after. VerifyTimer restarts with ToProcessDate set one period
        /// ahead, e.g. 300 s from now for Frecuencia 5.
        /// </summary>
        private void ExecuteVerifyRequests()
        {
            lock (QueueLock)
            {
            WaitTimer.Stop();
            VerifyTimer.Stop();
            ContinuosTimer.Stop();
            LoadData();
            VerifyRequests();
            ContinuosTimer.Start();
            if (SecondsToWait > 0)
            {
                VerifyTimer.Start();
                ToProcessDate = DateTime.Now.AddSeconds(SecondsToWait);
                WaitTimer.Start();
            }
            else
            {
                Processing = false;
            }
            }
        }

        /// <summary>
        /// For each loaded request it checks that the request exists on the server, selects its
        /// project, asks VerifyRequestWSSAT for the current state and saves the result. Every path,
        /// including success, ends in an exception whose message the catch writes into the row, so
        /// a failure on one request never stops the loop.
        /// </summary>
        private void VerifyRequests()
        {
            // Local reference to the shared list; SetEstatusToRow indexes the same list with the
            // same i.
            List<CLS_SolicitudInfo> Solicitudes = this.SolicitudesListInfo;
            Log($"Verificando solicitudes ({Solicitudes?.Count ?? 0})...");
            if (Solicitudes == null)
            {
                return;
            }
            for (int i = 0; i < Solicitudes.Count; i++)
            {
                try
                {
                    // A request not found on the server is not verified, and the thrown text
                    // becomes its row status.
                    if (!ExistRequestOnServer(Solicitudes[i]))
                    {
                        throw new Exception("La solicitud aún no está guardada en el servidor, no se podrá verificar. Contacte soporte técnico para más información");
                    }
                    CLS_SolicitudInfo iSolicitud = Solicitudes[i];
                    VerifySelectProject(iSolicitud.ProjectId);
                    CLS_VerificacionInfo oVerificacionInfo;
                    // A request already Terminada is not verified again; if it is neither waiting
                    // for nor running a download, it is set back to Aceptada so a later pass
                    // verifies it and queues it again.
                    if (iSolicitud.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                    {
                        // Read from the file rather than from SATWSMonitor, so entries saved by
                        // SendRequestToWait earlier in this same loop are counted.
                        MonitorSAT monitorSAT = MonitorSAT.LoadFromFile(MonitorConfigPath);
                        if (monitorSAT.EnEsperaDescarga == null)
                        {
                            monitorSAT.EnEsperaDescarga = new List<MonitorSATEnEsperaDeDescarga>();
                        }
                        if (!monitorSAT.EnEsperaDescarga.Exists(x => x.IdSolicitudSAT == iSolicitud.IdSolicitud)
                            && !(monitorSAT.Descargando?.Exists(x => x.IdSolicitudSAT == iSolicitud.IdSolicitud) ?? false))
                        {
                            iSolicitud.EstatusAuditaNET = SolicitudSAT.Status.Aceptada;
                            iSolicitud.DescEstatusAuditaNET = Enum.GetName(typeof(SolicitudSAT.Status), iSolicitud.EstatusAuditaNET);
                            CLS_Solicitud_BAL objRequestBAL_ = new CLS_Solicitud_BAL();
                            objRequestBAL_.Save(iSolicitud);
                        }
                        continue;
                    }
                    SetEstatusToRow(i, "Verificando...");
                    // Passed by ref, so the service can change iSolicitud's status; the checks
                    // below use the status it returns with.
                    oVerificacionInfo = CLS_SATWSProcess.VerifyRequestWSSAT(ref iSolicitud);
                    if (oVerificacionInfo == null)
                    {
                        throw new Exception("No se pudo obtener respuesta");
                    }
                    // On Terminada the verification is stored, the server is told the request
                    // finished and the request joins the download wait list.
                    if (iSolicitud.EstatusAuditaNET == SolicitudSAT.Status.Terminada)
                    {
                        CLS_Verificacion_BAL BLVerification = new CLS_Verificacion_BAL();
                        BLVerification.Save(oVerificacionInfo);
                        new CLS_RequestService().UpdateStatusRequestOnServer(iSolicitud, "Terminada");
                        // Whether requests in these status codes exist only chooses between the
                        // two switches. In both, Preguntar and Automatica each queue the request,
                        // and any other setting queues nothing.
                        int[] StatusId = { 7, 9, 8, 16 };
                        CLS_Solicitud_BAL SolicitudSATWS = new CLS_Solicitud_BAL();
                        List<CLS_SolicitudInfo> List = SolicitudSATWS.GetEntityObjectByEstatus(StatusId);
                        CLS_GeneralConfig_BAL BL = new CLS_GeneralConfig_BAL();
                        CLS_GeneralConfig_Info ConfigDescargaAutomatica = BL.GetGeneralConfigInfo();
                        if (List != null && List.Count > 0)
                        {
                            switch (ConfigDescargaAutomatica.descargaAutomatica)
                            {
                                case CLS_GeneralConfig_Info.TipoDescarga.Preguntar:
                                    String more_request_title = $"Solicitud aprobada por el SAT, sin embargo ya hay un proceso de descarga e importación ejecutándose.{Environment.NewLine}"
                                        + $"¿Desea colocar esta solicitud seleccionada en la cola de espera?.{Environment.NewLine}";
                                    String more_request_message = $"Presione Si para iniciar el proceso después finalizar la descarga actual (En orden de espera).{Environment.NewLine}";
                                    SendRequestToWait(iSolicitud);
                                    break;
                                case CLS_GeneralConfig_Info.TipoDescarga.Automatica:
                                    SendRequestToWait(iSolicitud);
                                    break;
                            }
                        }
                        else
                        {
                            switch (ConfigDescargaAutomatica.descargaAutomatica)
                            {
                                case CLS_GeneralConfig_Info.TipoDescarga.Preguntar:
                                    SendRequestToWait(iSolicitud);
                                    break;
                                case CLS_GeneralConfig_Info.TipoDescarga.Automatica:
                                    SendRequestToWait(iSolicitud);
                                    break;
                            }
                        }
                    }
                    else if (iSolicitud.EstatusAuditaNET == SolicitudSAT.Status.Aceptada)
                    {
                        // Aceptada requests older than HorasDeVida hours become NoRespondida, and
                        // a value of 0 or less turns the check off. For example, 72 hours with a
                        // request made 80 hours ago marks it NoRespondida.
                        int HourLife = SATWSMonitor.Configuracion.HorasDeVida;
                        if (HourLife > 0)
                        {
                            if ((DateTime.Now - iSolicitud.FechaSolicitud).TotalHours > HourLife)
                            {
                                iSolicitud.EstatusAuditaNET = SolicitudSAT.Status.NoRespondida;
                            }
                        }
                    }
                    iSolicitud.DescEstatusAuditaNET = Enum.GetName(typeof(SolicitudSAT.Status), iSolicitud.EstatusAuditaNET);
                    // Counts only verifications actually sent; requests skipped or rejected above
                    // are not counted.
                    iSolicitud.NumVerificaciones++;
                    CLS_Solicitud_BAL objRequestBAL = new CLS_Solicitud_BAL();
                    objRequestBAL.Save(iSolicitud);
                    // Throwing here routes the status name through the catch below, which writes
                    // it into the row the same way it writes errors.
                    throw new Exception(iSolicitud.DescEstatusAuditaNET);
                }
                catch (Exception _ex)
                {
                    SetEstatusToRow(i, _ex.Message);
                }
            }
        }

        /// <summary>
        /// Appends the request to the download wait list in the state file with the next priority
        /// number; e.g. two entries waiting gives priority 3. It reloads before adding and saves
        /// right after, so the queue pass picks it up on its next reload. Any failure is swallowed,
        /// so the caller cannot tell whether the request was queued.
        /// </summary>
        private void SendRequestToWait(CLS_SolicitudInfo _Solicitud)
        {
            try
            {
                SATWSMonitor = MonitorSAT.LoadFromFile(MonitorConfigPath);
                if (SATWSMonitor.EnEsperaDescarga == null)
                {
                    SATWSMonitor.EnEsperaDescarga = new List<MonitorSATEnEsperaDeDescarga>();
                }
                SATWSMonitor.EnEsperaDescarga.Add(new MonitorSATEnEsperaDeDescarga
                {
                    NumDocSolicitud = _Solicitud.Id,
                    IdSolicitudSAT = _Solicitud.IdSolicitud,
                    IdProyecto = _Solicitud.ProjectId,
                    Prioridad = SATWSMonitor.EnEsperaDescarga.Count + 1
                });
                SATWSMonitor.SaveToFile(MonitorConfigPath);
            }
            catch
            {
            }
        }

        /// <summary>
        /// The index must be valid for SolicitudesListInfo. It changes only the in-memory
        /// description, and nothing is saved.
        /// </summary>
        private void SetEstatusToRow(int idx, String Mssg)
        {
            SolicitudesListInfo[idx].DescEstatusAuditaNET = Mssg;
        }

        #region Ejecutables

        /// <summary>
        /// Starts AuditaNET.exe from the base directory in a hidden window. The arguments are the
        /// login, the password, the mode code, the request id, a project-id tag and [EXEC]. It does
        /// not wait for the process, and disposing the Process object releases only its handle
        /// while the child keeps running. The working directory is the current directory, which can
        /// differ from the base directory.
        /// </summary>
        private void LaunchDownload(CLS_SolicitudInfo _solicitudInfo)
        {
            Log($"Descarga ejecutada: {{Proyecto: {_solicitudInfo.ProjectId}, NumDocSolicitud: {_solicitudInfo.Id}}}");
            using (System.Diagnostics.Process proc = new System.Diagnostics.Process())
            {
            proc.StartInfo.FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNET.exe");
            string Args = $"{PROCNASA.GLOBAL.gUsuario.Login} {PROCNASA.GLOBAL.gUsuario.Password} {"ANDA"} {_solicitudInfo.Id} [ProjectId={_solicitudInfo.ProjectId}] [EXEC]";
            proc.StartInfo.Arguments = Args;
            proc.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            proc.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
            proc.Start();
            }
        }

        /// <summary>
        /// Same launch as LaunchDownload with a different mode code; it is public, so it can be
        /// called outside the timer passes and their lock.
        /// </summary>
        public void LaunchImport(CLS_SolicitudInfo _solicitudInfo)
        {
            Log($"Importación ejecutada: {{Proyecto: {_solicitudInfo.ProjectId}, NumDocSolicitud: {_solicitudInfo.Id}}}");
            using (System.Diagnostics.Process proc = new System.Diagnostics.Process())
            {
            proc.StartInfo.FileName = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNET.exe");
            string Args = $"{PROCNASA.GLOBAL.gUsuario.Login} {PROCNASA.GLOBAL.gUsuario.Password} {"ANDB"} {_solicitudInfo.Id} [ProjectId={_solicitudInfo.ProjectId}] [EXEC]";
            proc.StartInfo.Arguments = Args;
            proc.StartInfo.WorkingDirectory = Environment.CurrentDirectory;
            proc.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
            proc.Start();
            }
        }
		#endregion Ejecutables

		#region Herramientas

		/// <summary>
		/// Deletes top-level .txt files in AuditaNetTMP whose names start with LOG and that were
		/// created on or before midnight seven days back, so daily monitor logs older than a week
		/// are removed. A file that cannot be deleted, or a folder that cannot be read, is ignored.
		/// </summary>
		private void ClearOldFileLogs()
		{
			try
			{
                var dir = new DirectoryInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNetTMP"));
                if (dir.Exists)
                {
                    foreach (FileInfo fileOld in dir
                        .GetFiles("*.txt", SearchOption.TopDirectoryOnly)
                        .Where(x => x.CreationTime <= DateTime.Now.Date.AddDays(-7))
                        .ToArray()
                    )
                    {
                        try
                        {
                            if (fileOld.Exists && fileOld.Name.StartsWith("LOG"))
                            {
                                fileOld.Delete();
                            }
                        }
                        catch
                        {
                            //Ignore
                        }
                    }
                }
            }
			catch
			{
                //Ignore
			}
		}

		/// <summary>
		/// Appends one line, timestamped to the millisecond, to a per-day file in AuditaNetTMP and
		/// creates the folder first if needed. A write failure goes to the console instead and
		/// never reaches the caller.
		/// </summary>
		private void Log(string msg)
		{
			try
			{
				string sTempPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNetTMP");
				if (!Directory.Exists(sTempPath))
                {
					Directory.CreateDirectory(sTempPath);
				}
				string sFile = Path.Combine(sTempPath, $"LOG_MONITOR_{DateTime.Now:yyyyMMdd}.txt");
				string str = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss fff} - {msg}{Environment.NewLine}";
				File.AppendAllText(sFile, str);
			}
			catch (Exception ex)
			{
				Console.WriteLine("LOG: " + ex.Message);
			}
		}

		/// <summary>
		/// Writes only if the day's debug file already exists, so debug logging is switched on by
		/// creating that file; this method never creates the file or the folder.
		/// </summary>
		private void LogDebug(string msg)
		{
			try
			{
                string sFile = Path.Combine(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNetTMP"), $"LOG_MONITOR_DEBUG_{DateTime.Now:yyyyMMdd}.txt");
				if (File.Exists(sFile))
				{
					string str = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss fff} - {msg}{Environment.NewLine}";
					File.AppendAllText(sFile, str);
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine("LOG: " + ex.Message);
			}
		}

		/// <summary>
		/// A path with no root is taken relative to the base directory; e.g. "monitor.xml" becomes
		/// BaseDirectory plus "monitor.xml". Rooted paths pass through unchanged.
		/// </summary>
		private String FixPath(String path)
		{
			if (String.IsNullOrWhiteSpace(Path.GetPathRoot(path)))
			{
				return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, path);
			}
			return path;
		}

		/// <summary>
		/// Reads and decrypts Projects.sys on every call. Returns null when the file is missing,
		/// has no rows, or lists no project with the id.
		/// </summary>
		public CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo GetProjectFromSys(int ProjectId)
		{
			List<CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo> Projects = DeserializeProjects();
			if (Projects != null && Projects.Count > 0)
			{
				return Projects.Find(x => x.Id == ProjectId);
			}
			else { return null; }
		}

		/// <summary>
		/// Reads Projects.sys and loads it as XML into a DataSet, building one project per row of
		/// the first table with every column decrypted. Returns null when the file is missing or
		/// has no rows. Any failure is written to the console and rethrown with a
		/// "DeserializeProjects:" prefix.
		/// </summary>
		public List<CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo> DeserializeProjects()
		{
			try
			{
				string filepath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.sys");
				if (File.Exists(filepath))
				{
					string data = File.ReadAllText(filepath);
					// Both Base64-encoded and plain text files are accepted; only the encoded form
					// is decoded first.
					if (PROCNASA.Funciones.IsBase64String(data))
					{
						data = PROCNASA.Funciones.Decodifica_(data);
					}
					using (DataSet OpenProject = new DataSet("ProjectConfiguration"))
					{
						OpenProject.ReadXml(new StringReader(data));
						// Only the first table is read; with no rows the method falls through to
						// return null.
						if (OpenProject != null && OpenProject.Tables.Count > 0 && OpenProject.Tables[0].Rows.Count > 0)
						{
							List<CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo> ProjectList = new List<CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo>();
							foreach (DataRow Row in OpenProject.Tables[0].Rows)
							{
								var Project = new CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
								// A null ProjectId leaves Id unset, while the remaining columns
								// are read without a null check.
								if (Row["ProjectId"] != DBNull.Value)
								{
									Project.Id = Convert.ToInt32(PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["ProjectId"].ToString()));
								}
								Project.ProjectKey = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["ProjectKey"].ToString().Trim());
								Project.ConfigurationName = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["ProjectName"].ToString().Trim());
								Project.EbookDatabase = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EbookDatabase"].ToString().Trim());
								Project.EbookPassword = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EbookPassword"].ToString().Trim());
								Project.EbookServer = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EbookServer"].ToString().Trim());
								Project.EbookUser = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EbookUser"].ToString().Trim());
								Project.EstuderDatabase = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EstuderDatabase"].ToString().Trim());
								Project.EstuderPassword = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EstuderPassword"].ToString().Trim());
								Project.EstuderServer = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EstuderServer"].ToString().Trim());
								Project.EstuderUser = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["EstuderUser"].ToString().Trim());
								Project.PasswordDatabase = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["PasswordDatabase"].ToString().Trim());
								Project.PasswordPassword = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["PasswordPassword"].ToString().Trim());
								Project.PasswordServer = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["PasswordServer"].ToString().Trim());
								Project.PasswordUser = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["PasswordUser"].ToString().Trim());
								Project.LicenseObjectId = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["LicenseObjectId"].ToString().Trim());
								Project.LicenseSerial = PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(Row["LicenseSerial"].ToString().Trim());
								ProjectList.Add(Project);
							}
							return ProjectList;
						}
					}
				}
				return null;
			}
			catch (Exception _ex)
			{
				string Msg = $"DeserializeProjects: {_ex.Message}";
                Console.WriteLine(Msg);
				throw new Exception(Msg);
			}
		}

        /// <summary>
        /// Sends a "Solicitud" call with the request's IdSolicitud and reads the Value and Comments
        /// attributes under Response/Answer/Result. A non-empty Comments is thrown as the error
        /// text. Otherwise the request exists when Value converts to a number above 0, and a
        /// non-numeric Value throws.
        /// </summary>
        private bool ExistRequestOnServer(CLS_SolicitudInfo SATWSSolicitudInfo)
        {
            try
            {
                Dictionary<string, string> parametersDic = new Dictionary<string, string>();
                parametersDic.Add("IdRequestSAT", SATWSSolicitudInfo.IdSolicitud);
                CLS_RequestService objRequestService = new CLS_RequestService();
                XDocument WebServiceRequest = objRequestService.CreateXML_Call("Solicitud", parametersDic);
                XDocument WebSAtResponse = objRequestService.GetRequestSAT(WebServiceRequest);
                String Val = objRequestService.GetValueAttrib(WebSAtResponse, new String[] { "Response", "Answer", "Result", "Value" });
                String Msg = objRequestService.GetValueAttrib(WebSAtResponse, new String[] { "Response", "Answer", "Result", "Message" });
                String Msg1 = objRequestService.GetValueAttrib(WebSAtResponse, new String[] { "Response", "Answer", "Result", "Comments" });
                if (!String.IsNullOrEmpty(Msg1))
                {
                    throw new Exception(Msg1);
                }
                else
                {
                    return Convert.ToInt32(Val) > 0;
                }
            }
            catch (Exception _ex)
            {
                throw _ex;
            }
        }
        #endregion Herramientas

        #endregion Functions
    }
}
