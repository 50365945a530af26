/*
 * Runs a background monitor that repeatedly refreshes the set of monitored projects from the
 * service user's permissions and launches a series of independent background jobs. Start sets the
 * thread culture and global product data, verifies the initializer, syncs projects, subscribes to
 * the Verify events, starts Verify and then runs the Monitoring loop as a long-running task tied
 * to a cancellation token. Stop undoes those steps and nulls the token source, which ends the loop
 * on its next pass. Each launcher method pairs with a private busy flag: it returns while the flag
 * is set, otherwise sets it and starts its job as a task, so a job is not relaunched while its
 * flag is still set. The jobs share CLS_ServiceSettings.ProjectsMonitored, the loaded
 * ConfigurationInfo and the current token source.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Threading;
using System.Threading.Tasks;
using LORVAVEX.EVRERA;
using System.Diagnostics;
using System.Xml.Serialization;
using SATProcessCore.Global;
using Funciones = SATProcessCore.Global.Funciones;
using SATProcessCore.BusinessLayer.Configuration.Historics;
using SATProcessCore.EntityObjects.Configuration.Historics;
using SATProcessCore.BusinessLayer.SystemResources;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.BusinessLayer.Configuration.Service;
using SATProcessCore.BusinessLayer.Service;
using System.ServiceProcess;
using LORVAVEX;
using Newtonsoft.Json.Linq;
using Newtonsoft.Json;
using System.Globalization;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        #region Varaibles

        /// <summary>
        /// Each busy flag below is read and set only by its launcher method on the monitoring
        /// loop's thread, and is cleared by the job that the launcher starts.
        /// </summary>
        private bool _bCheckAllTasks = false;//flag para verificar si la tarea esta ocupada
        private bool _CheckProjects = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingServer = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingRequests = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingDownloads = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingExtractions = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingImportations = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingMetadatos = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingTray = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingConteoXML = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingPorcentajeDescarga = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingSendingCuadresGlobales = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingStatistics = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingTask = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingTaskNotification = false;//flag para verificar si la tarea esta ocupada
        private bool _bCheckingCierresMensuales = false;//flag para determinar si la tarea esta ocupada
        private bool _bCheckingCancelados = false;//flag para determinar si la tarea esta ocupada
        /// <summary>
        /// The launchers read this flag after starting their task; while it is false they leave the
        /// matching Stop flags untouched.
        /// </summary>
        private bool _StopProcess = false;
        private bool _bCheckIntegrity = false;
        private bool _bCheckHistoricals = false;
        private bool _bCheckDownloadCenter = false;
        private bool _bCheckRequestsByScheduledDocument = false;
        private bool _bCheckMetadataRequests = false;

        /// <summary>
        /// Each Stop flag is set together with its busy flag when _StopProcess is true, which also
        /// keeps the busy flag set so that the launcher stops starting that job.
        /// </summary>
        private bool _bCheckingServerStop = false;
        private bool _bCheckingRequestsStop = false;
        private bool _bCheckingDownloadsStop = false;
        private bool _bCheckingExtractionsStop = false;
        private bool _bCheckingImportationsStop = false;
        private bool _bCheckingMetadatosStop = false;
        private bool _bCheckingTrayStop = false;
        private bool _bCheckingConteoXMLStop = false;
        private bool _bCheckingPorcentajeDescargaStop = false;
        private bool _bCheckingSendingCuadresGlobalesStop = false;
        private bool _bCheckingStatisticsStop = false;
        private bool _bCheckingTaskStop = false;
        private bool _bCheckingTaskNotificationStop = false;
        private bool _bCheckingCierresMensualesStop = false;
        private bool _bCheckingCanceladosStop = false;
        private bool _bCheckIntegrityStop = false;
        private bool _bCheckHistoricalsStop = false;
        private bool _bCheckDownloadCenterStop = false;
        private bool _bCheckRequestsByScheduledDocumentStop = false;
        private bool _bCheckMetadataRequestsStop = false;


        /// <summary>
        /// Token source shared by the Monitoring loop and every job task; Start replaces it and
        /// Stop cancels, disposes and nulls it.
        /// </summary>
        CancellationTokenSource MonitoringTokenSource;

        /// <summary>
        /// Loaded from file again on each monitoring pass, so configuration edits take effect on
        /// the next pass without a restart.
        /// </summary>
        CLS_Configuration_BAL ConfigurationBAL;
        CLS_Configuration_Info ConfigurationInfo;

        /// <summary>
        /// Created on first use by the monthly-closing job and reused on later passes, so its state
        /// persists between runs.
        /// </summary>
        SATProcessCore.BusinessLayer.SATProcess.CLS_CierreMensual CierresMensuales;


        bool LastVerificationLoaded;
        DateTime LastVerifyDate;
        DateTime LastStatSendErrors;

        /// <summary>
        /// Created in Start; nothing shown here reads it, and HistoricalTask is the only launcher
        /// tied to historical processes.
        /// </summary>
        CLS_HistoricsConfiguration_BAL HistoricsConfigurationBAL;
        CLS_HistoricsConfiguration_Info HistoricsConfiguration;

        private bool ActiveSatWS;
        bool ActiveSatWebsite;

        bool EverythingIsOK;

        public string pathinstaltionService { get; set; }

        /// <summary>
        /// Must be assigned before Start, because Start calls Initializer.Verify directly and each
        /// monitoring pass also depends on it.
        /// </summary>
        public CLS_Initializer_BAL Initializer { get; set; }

        #endregion

        #region Node control methods

        /// <summary>
        /// Order matters: globals and culture come first, then the token source, then the project
        /// sync, which needs the token source only indirectly but sets Verify.ConnectionStrings
        /// before Verify.Start. The loop is started last, so it sees a fully built
        /// ConfigurationBAL. Any exception logs to the event log and calls Stop, so a failed start
        /// does not leave a live token or event subscriptions behind.
        /// </summary>
        public void Start()
        {
            try
            {

                SATProcessCore.Global.Funciones.Log("Start2... ", "inicio de servicio");
                // Only the calling thread gets es-MX; the monitoring task and job tasks run on
                // other threads and keep their own culture.
                System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("es-MX");
                LORVAVEX.EVRERA.GLOBAL.SateliteProductName = "SatProcess";
                LORVAVEX.EVRERA.GLOBAL.SateliteProductVersion = SATProcessCore.Global.Funciones.GetVersion();
                // The result is ignored here; the loop checks Initializer.Verify again on each
                // pass and skips all work while it returns false.
                Initializer.Verify();
                SATProcessCore.Global.Funciones.ResetExecutionStatus();

                // A token source left over from an earlier Start is cancelled, which ends its loop,
                // and disposed before the new one is made. Stop nulls it, so this only matters when
                // Start runs twice without a Stop in between.
                if (MonitoringTokenSource != null)
                {
                    MonitoringTokenSource.Cancel();
                    MonitoringTokenSource.Dispose();
                }

                MonitoringTokenSource = new System.Threading.CancellationTokenSource();

                // Runs synchronously and includes a 10 second sleep, so Start takes at least 10
                // seconds to return.
                VerifyProjects();

                // Handlers are added on every call and removed by Stop, so a restart after Stop
                // subscribes them once; two Starts without a Stop still subscribe them twice.
                Verify.OnResourcesVerificationSuccess += Verify_OnResourcesVerificationSuccess;
                Verify.OnResourcesVerificationError += Verify_OnResourcesVerificationError;
                Verify.OnResourcesVerificationStatus += Verify_OnResourcesVerificationStatus;
                // Verify.ConnectionStrings has already been filled by VerifyProjects, so it starts
                // with the current project connections.
                Verify.Start();

                ConfigurationBAL = new CLS_Configuration_BAL();

                HistoricsConfigurationBAL = new CLS_HistoricsConfiguration_BAL();

                // LongRunning gives the endless loop its own thread instead of holding a pool
                // thread; the token only stops the loop before it starts, while later cancellation
                // is seen through the token check inside Monitoring.
                Task.Factory.StartNew(() => Monitoring(), MonitoringTokenSource.Token, TaskCreationOptions.LongRunning, System.Threading.Tasks.TaskScheduler.Default);
            }
            catch (Exception Ex)
            {
                CLS_GeneralFunctions_BAL.EventLogWriteEntry("Start: "+ Ex.Message, EventLogEntryType.Error);
                // Stop only acts when a token source exists, so a failure before the token source
                // is created leaves Verify untouched.
                Stop();
            }
        }

        /// <summary>
        /// Keyed on MonitoringTokenSource being non-null, so calling Stop twice, or before any
        /// Start, does nothing the second time. Job tasks already running are not awaited; they see
        /// cancellation only if they check the token.
        /// </summary>
        public void Stop()
        {
            if (MonitoringTokenSource != null)
            {
                Verify.Stop();
                Verify.OnResourcesVerificationSuccess -= Verify_OnResourcesVerificationSuccess;
                Verify.OnResourcesVerificationError -= Verify_OnResourcesVerificationError;
                Verify.OnResourcesVerificationStatus -= Verify_OnResourcesVerificationStatus;
                // Cancel comes before Dispose so the loop, which holds its own copy of the token,
                // sees the request on its next check.
                MonitoringTokenSource.Cancel();
                MonitoringTokenSource.Dispose();
                MonitoringTokenSource = null;
                CLS_GeneralFunctions_BAL.EventLogWriteEntry(@"Monitor de solicitudes detenido", EventLogEntryType.Information);
            }
        }

        /// <summary>
        /// Each pass runs only when _bCheckAllTasks is true and Initializer.Verify succeeds; it
        /// reloads configuration, resyncs projects and then calls every launcher in a fixed order.
        /// The launchers return at once, so a pass lasts about the 10 second project sync plus the
        /// 5 second sleep, and jobs keep running across passes.
        /// </summary>
        public void Monitoring()
        {
            SATProcessCore.Global.Funciones.Log("Monitoring... ", "inicio de servicio");
            // The loop keeps the token of the source it was started with, so Stop, or a new
            // Start, ends it on its next pass.
            var source = MonitoringTokenSource;
            if (source == null) return;
            System.Threading.CancellationToken token = source.Token;
            while (!token.IsCancellationRequested)
            {
                try
                {
                    // While this flag is false the loop only sleeps, so no job is launched even
                    // though the service is started.
                    if (_bCheckAllTasks)
                    {

                        if (Initializer.Verify())
                        {
                            // Kept in a field because the monthly-closing and cancellation
                            // launchers read its Tasks list later in the same pass.
                            ConfigurationInfo = ConfigurationBAL.LoadFromFile();

                            // Resyncing projects before the launchers means each job sees projects
                            // that were added or removed since the previous pass.
                            VerifyProjects();

                            // The launchers below are not ordered by dependency: each only starts
                            // a task, so the jobs run concurrently and any one may finish before
                            // or after the others.
                            ServerThread();
                            IntegrityTask();

                            //decargas de filtros personalizados
                            DownloadMetadataUserRequestsTask();

                            DownloadMetadataThread();
                            ScheduledUserRequestTask();

                            CountComprobantesThread();
                            AvanceDescargaThread();

                            RequestsThread();
                            DownloadsThread();
                            ExtracctionsThread();
                            ImportationsThread();
                            SendCuadresGlobalesThread();
                            SendStatisticsThread();
                            TaskThread();
                            // Both of these launchers return early when the configuration has no
                            // tasks, so they depend on the LoadFromFile call above having
                            // succeeded.
                            CierresMensualesAutomáticos();
                            VerificacionCancelados();
                            TaskNotification();

                            //Centro de descargas
                            DownloadCenterTask();
                        }

                    }
                }
                catch (Exception ex)
                {
                    // A failure in any step ends the rest of that pass, but the loop keeps going;
                    // the next pass starts over after the sleep.
                    SATProcessCore.Global.Funciones.Log($"Monitoring: {ex.Message}", "inicio de servicio");
                }
                finally
                {
                    // Being in finally, the 5 second pause also follows a failed pass, so repeated
                    // errors are logged no more than once per 5 seconds.
                    Thread.Sleep(5000);
                }
            }
        }

        /// <summary>
        /// Makes ProjectsMonitored match the projects the service user is allowed to see: it adds
        /// new ones, removes ones no longer permitted, brings each project's expiration hours in
        /// line with the current limit and hands all connection strings to Verify. A second call
        /// made while one is running returns at once.
        /// </summary>
        void VerifyProjects()
        {
            try
            {
                // Guard against overlap, since both Start and the monitoring loop call this
                // method.
                if (_CheckProjects)
                {
                    return;
                }

                _CheckProjects = true;

                // Permissions come from the configured source for the service user; the empty
                // second argument is passed as given.
                var Permissions = SATProcessCore.BusinessLayer.Permissions.CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(CLS_ServiceSettings.SourcePermissions);
                var permissions = Permissions.GetByUserInitials(CLS_ServiceSettings.ServiceUserInitials, "");

                foreach (var project in permissions.Projects)
                {
                    // Existing entries are kept as they are, so a project's settings object, and
                    // its SmartEngine state, survive across passes.
                    if (!CLS_ServiceSettings.ProjectsMonitored.ContainsKey(project.Id))
                    {
                        var projectSettings = new SATProcessCore.BusinessLayer.Service.ProjectSettings(project.Id, CLS_ServiceSettings.PathExecute, project.EbookConnectionString, CLS_ServiceSettings.CentralConnectionString);

                        CLS_ServiceSettings.ProjectsMonitored.Add(project.Id, projectSettings);
                    }
                }

                //remove old projects
                var projectsToRemove = new List<int>();

                // Keys to remove are collected first, because removing from the dictionary while
                // enumerating its keys would throw.
                foreach (var prj in CLS_ServiceSettings.ProjectsMonitored.Keys)
                {
                    var findPrj = permissions.Projects.Find(x => x.Id == prj);

                    if (findPrj == null)
                    {
                        projectsToRemove.Add(prj);
                    }
                }

                projectsToRemove.ForEach(x =>
                {
                    CLS_ServiceSettings.ProjectsMonitored.Remove(x);
                });


                var connections = new List<string>();

                // The limit is the download parameters' LimiteSolicitud, or ExpirationHours when
                // the parameters, or that value, are null. For example, with no download
                // parameters and ExpirationHours of 72, every engine whose HorasVencimiento is not
                // 72 is set to 72.
                foreach (var prj in CLS_ServiceSettings.ProjectsMonitored.Values)
                {
                    if (prj.SmartEngine.HorasVencimiento != (CLS_ServiceSettings.DownloadParameters?.LimiteSolicitud ?? CLS_ServiceSettings.ConfigurationInfo.ExpirationHours))
                    {
                        prj.SmartEngine.HorasVencimiento = (CLS_ServiceSettings.DownloadParameters?.LimiteSolicitud ?? CLS_ServiceSettings.ConfigurationInfo.ExpirationHours);
                    }

                    connections.Add(prj.EbookConnectionString);
                }

                // Replaced as a whole list each pass, so Verify only checks the databases of
                // projects that are monitored now.
                Verify.ConnectionStrings = connections;

                // This pause runs inside the guarded section, so overlapping callers return early
                // during it too.
                Thread.Sleep(10 * 1000);
            }
            catch (Exception)
            {
                // The exception reaches the caller: Start answers it by stopping, while the loop
                // logs it and skips that pass.
                throw;
            }
            finally
            {
                // Cleared even on failure, so one failed sync does not block all later syncs.
                _CheckProjects = false;
            }
        }

        /// <summary>
        /// Same pattern as every launcher below: skip while busy, mark busy, start the job on the
        /// current token. CheckingServer clears this flag in its finally block, which lets the next
        /// pass relaunch it.
        /// </summary>
        void ServerThread()
        {
            #region Server Stop?
            if (_bCheckingServer)
            {
                return;
            }

            _bCheckingServer = true;

            Task.Factory.StartNew(() => CheckingServer(), MonitoringTokenSource.Token);

            // When _StopProcess is true the busy flag stays set as well, so the launcher keeps
            // returning early even after the job clears it.
            if (_StopProcess)
            {
                _bCheckingServer = true;
                _bCheckingServerStop = true;

            }
            #endregion
        }

        /// <summary>
        /// Starts the metadata download job; nothing in this method clears its flag, so the job is
        /// not relaunched until that flag is cleared.
        /// </summary>
        void DownloadMetadataThread()
        {
            #region Check Request

            if (_bCheckingMetadatos)
            {
                return;
            }

            _bCheckingMetadatos = true;

            Task.Factory.StartNew(() => CheckingDescargaMetadatos(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingMetadatos = true;
                _bCheckingMetadatosStop = true;
            }

            #endregion
        }

        /// <summary>
        /// Starts the receipt counting job, with the same busy-flag rule as the other launchers.
        /// </summary>
        void CountComprobantesThread()
        {
            #region Check Request

            if (_bCheckingConteoXML)
            {
                return;
            }

            _bCheckingConteoXML = true;

            Task.Factory.StartNew(() => CheckingConteoComprobantes(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingConteoXML = true;
                _bCheckingConteoXMLStop = true;
            }
            #endregion
        }

        /// <summary>
        /// Starts the job that tracks download progress; its flag is cleared only outside this
        /// method.
        /// </summary>
        void AvanceDescargaThread()
        {
            #region Check Request

            if (_bCheckingPorcentajeDescarga)
            {
                return;
            }

            _bCheckingPorcentajeDescarga = true;

            Task.Factory.StartNew(() => CheckingAvanceDescarga(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingPorcentajeDescarga = true;
                _bCheckingPorcentajeDescargaStop = true;
            }
            #endregion
        }


        /// <summary>
        /// The request, download, extraction and import jobs receive the global CONFIG as it is at
        /// launch time.
        /// </summary>
        void RequestsThread()
        {
            #region Check Request

            if (_bCheckingRequests)
            {
                return;
            }

            _bCheckingRequests = true;

            Task.Factory.StartNew(() => CheckingRequests(LORVAVEX.EVRERA.GLOBAL.CONFIG), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingRequests = true;
                _bCheckingRequestsStop = true;
            }
            #endregion
        }

        /// <summary>
        /// Starts the download job with the global configuration; relaunch waits for its flag to be
        /// cleared.
        /// </summary>
        void DownloadsThread()
        {
            #region Check Downloads

            if (_bCheckingDownloads)
            {
                return;
            }

            _bCheckingDownloads = true;

            Task.Factory.StartNew(() => CheckingDownloads(LORVAVEX.EVRERA.GLOBAL.CONFIG), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingDownloads = true;
                _bCheckingDownloadsStop = true;

            }
            #endregion
        }

        /// <summary>
        /// Starts the extraction job; same skip-while-busy rule as above.
        /// </summary>
        void ExtracctionsThread()
        {
            #region Check Extracctions

            if (_bCheckingExtractions)
            {
                return;
            }

            _bCheckingExtractions = true;

            Task.Factory.StartNew(() => CheckingExtracctions(LORVAVEX.EVRERA.GLOBAL.CONFIG), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingExtractions = true;
                _bCheckingExtractionsStop = true;
            }
            #endregion
        }

        /// <summary>
        /// Starts the import job; same skip-while-busy rule as above.
        /// </summary>
        void ImportationsThread()
        {
            #region Check Importations

            if (_bCheckingImportations)
            {
                return;
            }

            _bCheckingImportations = true;

            Task.Factory.StartNew(() => CheckingImportations(LORVAVEX.EVRERA.GLOBAL.CONFIG), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingImportations = true;
                _bCheckingImportationsStop = true;

            }
            #endregion
        }

        /// <summary>
        /// Starts the job that sends global reconciliations; same skip-while-busy rule as above.
        /// </summary>
        void SendCuadresGlobalesThread()
        {
            #region Check Sent

            if (_bCheckingSendingCuadresGlobales)
            {
                return;
            }

            _bCheckingSendingCuadresGlobales = true;

            Task.Factory.StartNew(() => CheckingSendingCuadresGlobales(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingSendingCuadresGlobales = true;
                _bCheckingSendingCuadresGlobalesStop = true;

            }
            #endregion
        }

        /// <summary>
        /// Starts the statistics job; same skip-while-busy rule as above.
        /// </summary>
        void SendStatisticsThread()
        {
            #region Check Sent statistics

            if (_bCheckingStatistics)
            {
                return;
            }

            _bCheckingStatistics = true;

            Task.Factory.StartNew(() => CheckStatistics(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingStatistics = true;
                _bCheckingStatisticsStop = true;

            }
            #endregion
        }

        /// <summary>
        /// Same launcher pattern for the tray job; the monitoring loop does not call this method.
        /// </summary>
        void TrayThread()
        {
            #region Check Requests By Tray

            if (_bCheckingTray)
            {
                return;
            }

            _bCheckingTray = true;

            Task.Factory.StartNew(() => CheckingTray(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingTray = true;
                _bCheckingTrayStop = true;

            }
            #endregion
        }

        /// <summary>
        /// Starts the scheduled task job; same skip-while-busy rule as above.
        /// </summary>
        void TaskThread()
        {
            #region Check Requests By Task

            if (_bCheckingTask)
            {
                return;
            }

            _bCheckingTask = true;

            Task.Factory.StartNew(() => CheckingTask(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingTask = true;
                _bCheckingTaskStop = true;
            }

            #endregion
        }

        /// <summary>
        /// Starts the task notification job; same skip-while-busy rule as above.
        /// </summary>
        void TaskNotification()
        {
            #region Check Notification
            if (_bCheckingTaskNotification)
            {
                return;
            }

            _bCheckingTaskNotification = true;

            Task.Factory.StartNew(() => CheckingTaskNotification(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingTaskNotification = true;
                _bCheckingTaskNotificationStop = true;
            }
            #endregion
        }

        /// <summary>
        /// Unlike most launchers, this one carries its job inline and clears its own flag in
        /// finally, so it can be relaunched on the next pass, and it does nothing when no
        /// configured tasks were loaded.
        /// </summary>
        void CierresMensualesAutomáticos()
        {
            #region Check Cierres Mensuales Automáticos

            if (_bCheckingCierresMensuales || ConfigurationInfo == null || ConfigurationInfo.Tasks == null || ConfigurationInfo.Tasks.Count <= 0)
            {
                return;
            }

            _bCheckingCierresMensuales = true;

            Task.Factory.StartNew(() =>
                                  {
                                      try
                                      {
                                          // The closing runs only when a task with this fixed key
                                          // is configured; without it the job ends at once and the
                                          // flag is cleared.
                                          var task = ConfigurationInfo.Tasks.Find(x => x.Key == "d900bd82-811d-49dc-8684-5a23b4abcaae");
                                          if (task == null)
                                          {
                                              return;
                                          }

                                          if (CierresMensuales == null)
                                          {
                                              CierresMensuales = new SATProcessCore.BusinessLayer.SATProcess.CLS_CierreMensual(CLS_ServiceSettings.CentralConnectionString);
                                          }

                                          // The verification day is the first configured day of
                                          // the month, or 5 when none is set. For example, days
                                          // {12, 20} give 12 and an empty array gives 5.
                                          CierresMensuales.DiaVerificacion = task.DaysOfMonth.Length == 0 ? 5 : task.DaysOfMonth[0];
                                          CierresMensuales.VerificarCierresMensuales();
                                      }
                                      catch (Exception ex)
                                      {
                                          // Failures are logged and swallowed, so one bad run does
                                          // not stop later passes from trying again.
                                          Funciones.Log("CierresMensualesAutomáticos: " + ex.Message, EventLogEntryType.Error);
                                      }
                                      finally
                                      {
                                          _bCheckingCierresMensuales = false;
                                      }
                                  }, MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingCierresMensuales = true;
                _bCheckingCierresMensualesStop = true;
            }

            #endregion
        }

        /// <summary>
        /// Same inline pattern as the monthly closings, keyed on another fixed task key; it passes
        /// the shared token source and the task's execution time to the verifier.
        /// </summary>
        void VerificacionCancelados()
        {
            #region Check Cancelados
            if (_bCheckingCancelados || ConfigurationInfo == null || ConfigurationInfo.Tasks == null || ConfigurationInfo.Tasks.Count <= 0)
            {
                return;
            }

            _bCheckingCancelados = true;

            Task.Factory.StartNew(() =>
                                  {
                                      try
                                      {
                                          var task = ConfigurationInfo.Tasks.Find(x => x.Key == "c9ec27dc-3a6c-40af-a06f-813041d5fd6c");
                                          if (task == null)
                                          {
                                              return;
                                          }

                                          // A new verifier is built on each run, so it keeps no
                                          // state between passes.
                                          var vc = new SATProcessCore.BusinessLayer.SATProcess.CLS_VerificarCancelados_BAL("");

                                          // The field is read when the task runs, not when it was
                                          // queued, so a Start or Stop in between changes which
                                          // source the verifier gets.
                                          vc.VerificarMetadatosCancelados(MonitoringTokenSource, task.ExecutionTime);
                                      }
                                      finally
                                      {
                                          // No catch here: an exception faults the task
                                          // unobserved, but the flag is still cleared, so the next
                                          // pass retries.
                                          _bCheckingCancelados = false;
                                      }
                                  }, MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckingCancelados = true;
                _bCheckingCanceladosStop = true;
            }

            #endregion
        }

        /// <summary>
        /// Starts the integrity check of user requests; same skip-while-busy rule as above.
        /// </summary>
        void IntegrityTask()
        {
            #region Check Integrity

            if (_bCheckIntegrity)
            {
                return;
            }

            _bCheckIntegrity = true;

            Task.Factory.StartNew(() => CheckIntegrityOfUserRequests(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckIntegrity = true;
                _bCheckIntegrityStop = true;
            }

            #endregion
        }

        /// <summary>
        /// Same launcher pattern for pending historical processes; the monitoring loop does not
        /// call this method.
        /// </summary>
        void HistoricalTask()
        {
            #region Check Historical processes

            if (_bCheckHistoricals)
            {
                return;
            }

            _bCheckHistoricals = true;

            Task.Factory.StartNew(() => VerifyPendingHistoricalProcesses(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckHistoricals = true;
                _bCheckHistoricalsStop = true;
            }
            #endregion
        }


        /// <summary>
        /// Starts the download center job, last in each pass; same skip-while-busy rule as above.
        /// </summary>
        void DownloadCenterTask()
        {
            #region Check Downloa center

            if (_bCheckDownloadCenter)
            {
                return;
            }

            _bCheckDownloadCenter = true;

            Task.Factory.StartNew(() => ExecuteDownloadCenterTask(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckDownloadCenter = true;
                _bCheckDownloadCenterStop = true;
            }
            #endregion
        }

        /// <summary>
        /// Starts the job for scheduled user requests; same skip-while-busy rule as above.
        /// </summary>
        void ScheduledUserRequestTask()
        {
            #region General Protocol

            if (_bCheckRequestsByScheduledDocument)
            {
                return;
            }

            _bCheckRequestsByScheduledDocument = true;

            Task.Factory.StartNew(() => VerifyScheduledUserRequests(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckRequestsByScheduledDocument = true;
                _bCheckRequestsByScheduledDocumentStop = true;
            }

            #endregion
        }

        /// <summary>
        /// Starts the job for user metadata download requests; same skip-while-busy rule as above.
        /// </summary>
        void DownloadMetadataUserRequestsTask()
        {
            #region Download metadata protocols

            if (_bCheckMetadataRequests)
            {
                return;
            }

            _bCheckMetadataRequests = true;

            Task.Factory.StartNew(() => CheckMetadataDownloads(), MonitoringTokenSource.Token);

            if (_StopProcess)
            {
                _bCheckMetadataRequests = true;
                _bCheckMetadataRequestsStop = true;
            }
            #endregion
        }

        #endregion

        #region Tasks
        

        /// <summary>
        /// Reloads the configuration file and copies only ExpirationHours into the shared settings,
        /// so a changed expiration reaches the next project sync, which pushes it into each
        /// project's engine.
        /// </summary>
        void CheckingServer()
        {
            try
            {
                var currentPort = CLS_ServiceSettings.ConfigurationInfo.Port;

                // A fresh instance is used, separate from the loop's ConfigurationBAL, so this job
                // does not touch the field the loop reloads.
                CLS_Configuration_BAL conf = new CLS_Configuration_BAL();
                CLS_Configuration_Info data = conf.LoadFromFile();

                CLS_ServiceSettings.ConfigurationInfo.ExpirationHours = data.ExpirationHours;
            }
            catch (Exception ex)
            {
                SATProcessCore.Global.Funciones.Log("CheckingServer: " + ex.Message, EventLogEntryType.Error);
            }
            finally
            {
                // The one second pause comes before the flag is cleared, so the job is relaunched
                // at most once per pass, and never sooner than a second after it ends.
                System.Threading.Thread.Sleep(1000);

                _bCheckingServer = false;
            }
        }
        #endregion
    }
}
