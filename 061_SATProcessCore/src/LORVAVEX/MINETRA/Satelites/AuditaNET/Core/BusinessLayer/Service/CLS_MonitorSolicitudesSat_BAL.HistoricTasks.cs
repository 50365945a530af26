/*
 * Runs the service's periodic background jobs: a scheduled historical review across the configured
 * projects, a pass that resumes unfinished historical analyses, two fixed daily notification
 * checks, and the download center's scheduled document downloads. Each scheduled job builds a
 * CLS_ScheduledTask_Info and asks ExecutionBal.IsTimeToExecuteTask whether it is due. When it is,
 * the job stamps LastExecution, sets Executing and saves that state with SaveFile before starting
 * the work, usually on a Task.Factory.StartNew task that is not awaited. The historical methods
 * share the last CLS_HistoricalExecutionLog_Info entry: ExecuteHistoricTask creates a new entry
 * and links each new analysis to its ID, while VerifyPendingHistoricalProcesses reads the last
 * entry and restarts its open analyses through the shared AnalysisList. Three of the methods clear
 * their _b flag in a finally block, and all four log errors with Funciones.Log instead of
 * rethrowing them.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using SATProcessCore.BusinessLayer;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.Historics;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects;
using SATProcessCore.EntityObjects.Configuration;
using SATProcessCore.EntityObjects.Configuration.Historics;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Global;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.ComponentModel.Design;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Reflection.Emit;
using System.Resources;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Threading.Tasks;
using static ServerZeroCore.Global.Enumeradores;
using ePeriodicidad = ServerZeroCore.Global.Enumeradores.ePeriodicidad;
using CLS_Bitacora_Info = SATProcessCore.EntityObjects.CLS_Bitacora_Info;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    public partial class CLS_MonitorSolicitudesSat_BAL
    {
        #region Private Methods

        /// <summary>
        /// Starts a new historical review when the configured schedule says it is due and the
        /// previous review is finished. It starts one analysis per project marked Process and links
        /// every analysis to a new execution log entry.
        /// </summary>
        private void ExecuteHistoricTask()
        {
            try
            {
                // Nothing runs without an active, non-default configuration that lists at least
                // one historic project.
                if (HistoricsConfiguration == null || HistoricsConfiguration.IsDefaultConfiguration ||
                    !(HistoricsConfiguration.Active) || HistoricsConfiguration.HistoricProjects == null ||
                    !(HistoricsConfiguration.HistoricProjects.Any()))
                    return;

                // Copies the configured schedule into the shape the execution checker expects.
                // TaskKey joins ProcessType and the global ProjectCode with an underscore, and no
                // monthly rule is applied.
                CLS_ScheduledTask_Info ScheduledTaskInfo = new CLS_ScheduledTask_Info();
                ScheduledTaskInfo.Key = HistoricsConfiguration.Key;
                ScheduledTaskInfo.TaskKey = string.Format("{0}_{1}", HistoricsConfiguration.ProcessType, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                ScheduledTaskInfo.Retries = HistoricsConfiguration.Retries;
                ScheduledTaskInfo.RetryTime = HistoricsConfiguration.RetryTime;
                ScheduledTaskInfo.Time = HistoricsConfiguration.ExecutionTime;
                ScheduledTaskInfo.Periodicity = HistoricsConfiguration.Periodicity;
                ScheduledTaskInfo.Frequency = HistoricsConfiguration.Frequency;
                ScheduledTaskInfo.DaysOfWeek = HistoricsConfiguration.DaysOfWeek;
                ScheduledTaskInfo.DaysOfMonth = HistoricsConfiguration.DaysOfMonth;
                ScheduledTaskInfo.MonthRule = eReglasMensuales.SIN_REGLA;

                // A null result or IsTimeToExecute false both mean the review is not due yet.
                CLS_Execution_Info ExecutionInfo = ExecutionBal.IsTimeToExecuteTask(ScheduledTaskInfo);
                if (ExecutionInfo == null || !(ExecutionInfo.IsTimeToExecute))
                    return;

                // The run is stamped and saved before the email/completion checks below, so even a
                // run that stops at the SendEmail gate is recorded as the last execution.
                ExecutionInfo.LastExecution = DateTime.Now;
                ExecutionInfo.Executing = true;
                ExecutionBal.SaveFile(ExecutionInfo);

                CLS_HistoricalExecutionLog_BAL LogBal = new CLS_HistoricalExecutionLog_BAL();
                // The latest log entry decides whether a new review may start; with no entry at
                // all, the first review always proceeds.
                CLS_HistoricalExecutionLog_Info LogInfo = LogBal.GetLastEntityObject();
                bool SendEmail = false;
                if (LogInfo != null)
                {
                    // This uses the parameterless permissions factory, whereas
                    // VerifyPendingHistoricalProcesses passes
                    // CLS_ServiceSettings.SourcePermissions.
                    IPermissions Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                    List<CLS_Analysis_Info> Analysis = new List<CLS_Analysis_Info>();

                    // Gathers the analyses that belong to the last execution from every processed
                    // project that the permissions source still resolves.
                    foreach (CLS_HistoricProject_Info historicProject in HistoricsConfiguration.HistoricProjects.FindAll(x => x.Process))
                    {
                        Project _Project = Permissions.GetProjectById(historicProject.ID);
                        if (_Project != null)
                        {
                            CLS_Analysis_BAL BAL = new CLS_Analysis_BAL(_Project.EbookConnectionString);
                            CLS_Analysis_Info _Analysis = BAL.GetAnalysisByExecutionID(LogInfo.ID, true);

                            // Null-object results are left out, so a project with no analysis for
                            // that execution does not count toward the check below.
                            if (!_Analysis.IsNullObject)
                            {
                                Analysis.Add(_Analysis);
                            }
                        }
                    }

                    // A new review starts only if the last one succeeded, its email was sent, and
                    // every collected analysis is solved. An empty list satisfies the last
                    // condition, because 0 == 0.
                    SendEmail = LogInfo.Status && LogInfo.SendedEmail && (Analysis.Count == Analysis.Count(x => x.Solved));
                }
                else
                {
                    SendEmail = true;
                }

                if (!SendEmail)
                    return;

                // The header log entry gets a fresh ExecutionKey, which every per-project detail
                // entry below reuses so that they group under this run.
                CLS_Bitacora_Info BitacoraInfo = new CLS_Bitacora_Info();
                BitacoraInfo.GroupName = "Encabezado";
                BitacoraInfo.ExecutionDate = DateTime.Now;
                BitacoraInfo.ScheduledTaskKey = ScheduledTaskInfo.Key;
                BitacoraInfo.ExecutionKey = Funciones.GenerateId();
                BitacoraInfo.Description = "Repaso Historico";
                CLS_Bitacora_BAL.Save(BitacoraInfo);


                // SpecifyKind only relabels the current local time as Utc; it does not convert the
                // value.
                LogInfo = new CLS_HistoricalExecutionLog_Info
                {
                    ExecutionDate = DateTime.SpecifyKind(DateTime.Now, DateTimeKind.Utc),
                    WhoExecuted = LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales
                };
                // The saved ID becomes the ExecutionID of every analysis created in the loop
                // below. This is how both methods later find the analyses through
                // GetAnalysisByExecutionID.
                LogInfo.ID = LogBal.Save(LogInfo);

                foreach (CLS_HistoricProject_Info historicProject in HistoricsConfiguration.HistoricProjects.FindAll(x => x.Process))
                {
                    // Each processed project gets its own process BAL, and the factory builds the
                    // standard analysis from it.
                    CLS_HistoricProcesses_BAL bal = new CLS_HistoricProcesses_BAL(historicProject);

                    CLS_HistoricAnalysisFactory_BAL factory = new CLS_HistoricAnalysisFactory_BAL(bal);

                    CLS_BaseAnalysis baseAnalysis = factory.GetAnalysisInstance(AnalysisType.Standard);

                    CLS_CompaniaInfo Compania = new CLS_CompaniaBAL()
                    {
                        ConnectionString = bal.CurrentProject.EbookConnectionString
                    }.GetCompaniaInfo();

                    // The legal name (RazonSocial) is preferred and the trade name
                    // (NombreComercial) is used when it is blank. If no company info comes back,
                    // both operands are null and ProjectName stays null.
                    string ProjectName = string.IsNullOrWhiteSpace(Compania?.RazonSocial) ? Compania?.NombreComercial : Compania?.RazonSocial;

                    CLS_Analysis_Info analysisInfo = new CLS_Analysis_Info
                    {
                        ProjectName = ProjectName,
                        ProjectID = bal.ProjectID,
                        AnalysisMode = AnalysisType.Automatic,
                        ExecutedAnalysis = AnalysisType.Standard,
                        ExecutionID = LogInfo.ID
                    };
                    // The analysis is saved with its generated ID before it starts, so an
                    // interrupted run can be found and resumed by
                    // VerifyPendingHistoricalProcesses.
                    analysisInfo.ID = bal.AnalysisBAL.Save(analysisInfo);


                    // The initializer reads BitacoraInfo.ExecutionKey before the new object is
                    // assigned. It therefore copies the header's key, which every earlier detail
                    // entry also carries.
                    BitacoraInfo = new CLS_Bitacora_Info
                    {
                        GroupName = "Detalle",
                        ExecutionDate = DateTime.Now,
                        ScheduledTaskKey = ScheduledTaskInfo.Key,
                        ExecutionKey = BitacoraInfo.ExecutionKey,
                        IdProject = historicProject.ID,
                        ProyectName = ProjectName,
                        Description = "Repaso Historico en " + ProjectName
                    };
                    CLS_Bitacora_BAL.Save(BitacoraInfo);

                    // The analysis runs on a task that is neither awaited nor stored, so projects
                    // run concurrently. Exceptions thrown inside it do not reach the catch below.
                    Task.Factory.StartNew(() =>
                    {
                        baseAnalysis.StartAnalysis(analysisInfo);
                    });
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("ExecuteHistoricTask: " + ex.Message, "VerifyTasks");
            }
        }

        /// <summary>
        /// Resumes the unfinished analyses of the last historical execution when that execution's
        /// Status is false. It waits for all resumed analyses and then clears the
        /// _bCheckHistoricals flag.
        /// </summary>
        private void VerifyPendingHistoricalProcesses()
        {
            try
            {
                // Es para darle un pequeño respiro al programa
                Thread.Sleep(TimeSpan.FromSeconds(1));
                // Same configuration gate as ExecuteHistoricTask, checked here with Count <= 0.
                if (HistoricsConfiguration == null || HistoricsConfiguration.IsDefaultConfiguration ||
                    !(HistoricsConfiguration.Active) || HistoricsConfiguration.HistoricProjects == null ||
                    HistoricsConfiguration.HistoricProjects.Count <= 0)
                    return;

                CLS_HistoricalExecutionLog_BAL LogBal = new CLS_HistoricalExecutionLog_BAL();
                CLS_HistoricalExecutionLog_Info LogInfo = LogBal.GetLastEntityObject();
                if (LogInfo == null)
                    return;

                // A completed last execution has nothing to resume. A missing log entry is skipped
                // as well.
                if (LogInfo.Status)
                    return;
                IPermissions Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(CLS_ServiceSettings.SourcePermissions);

                CLS_Analysis_Info _Analysis;
                CLS_Analysis_BAL BAL;
                Project _Project;
                foreach (CLS_HistoricProject_Info historicProject in HistoricsConfiguration.HistoricProjects.FindAll(x => x.Process))
                {
                    _Project = Permissions.GetProjectById(historicProject.ID);
                    if (_Project != null)
                    {
                        BAL = new CLS_Analysis_BAL(_Project.EbookConnectionString);
                        _Analysis = BAL.GetAnalysisByExecutionID(LogInfo.ID, true);
                        // An analysis is queued only if it exists, is neither fully stopped nor
                        // solved, and its project is not already in the shared AnalysisList. This
                        // keeps each project to at most one entry per pass.
                        if (!_Analysis.IsNullObject && !_Analysis.AllStopped && !_Analysis.Solved && AnalysisList.Find(x => x.ProjectID == historicProject.ID) == null)
                        {
                            AnalysisList.Add(_Analysis);
                        }
                    }
                }

                if (AnalysisList == null || !AnalysisList.Any())
                    return;

                CLS_HistoricAnalysisFactory_BAL Factory;
                var Tasks = new List<Task>();
                foreach (CLS_Analysis_Info analysis in AnalysisList)
                {
                    {
                        //Obtengo la Factoria y el tipo analisis historico
                        Factory = new CLS_HistoricAnalysisFactory_BAL(new CLS_HistoricProcesses_BAL(HistoricsConfiguration.HistoricProjects.FindAll(x => x.Process).Find(x => x.ID == analysis.ProjectID)));
                        CLS_BaseAnalysis BaseAnalysis = Factory.GetAnalysisInstance(AnalysisType.Standard);
                        // FindIncidents is set on resumed analyses; ExecuteHistoricTask starts its
                        // analyses without setting it.
                        BaseAnalysis.FindIncidents = true;
                        // Each resume runs on its own task, and the one-second sleep after each
                        // start staggers them. For example, three analyses start over roughly
                        // three seconds.
                        Tasks.Add(Task.Factory.StartNew(() =>
                        {
                            BaseAnalysis.StartAnalysis(analysis);
                        }));
                    }
                    Thread.Sleep(1000);
                }

                try
                {
                    // WaitAll blocks until every resumed analysis ends. Failures inside the tasks
                    // arrive here as an aggregate and are logged instead of escaping.
                    Task.WaitAll(Tasks.ToArray());
                }
                catch (Exception ex)
                {
                    Funciones.Log("Task.WaitAll: " + ex.Message, "VerifyPendingHistoricalProcesses");
                }
                finally
                {
                    // AnalysisList is cleared even when waiting fails, so the next pass rebuilds
                    // it from the log instead of skipping projects as duplicates.
                    if (AnalysisList.Count > 0)
                    {
                        AnalysisList.Clear();
                    }
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("VerifyPendingHistoricalProcesses: " + ex.Message, "VerifyPendingHistoricalProcesses");
            }
            finally
            {
                // The five-second pause comes before the flag is reset, so the next check cannot
                // start sooner than that after this one ends.
                Thread.Sleep(TimeSpan.FromSeconds(5));
                _bCheckHistoricals = false;
            }
        }

        /// <summary>
        /// Checks two fixed daily notification tasks and starts the notification check for each one
        /// that is due.
        /// </summary>
        private void CheckingTaskNotification()
        {
            try
            {
                List<CLS_ScheduledTask_Info> ScheduledTasksInfo = new List<CLS_ScheduledTask_Info>();
                // Only the hour is meaningful here: 08:00 daily for NOTIFICACION_CANCELADOS and
                // 23:00 daily for NOTIFICACION_DOWNLOAD_CENTER_ERROR, each set on a fixed calendar
                // date.
                CLS_ScheduledTask_Info ScheduledTaskInfo = new CLS_ScheduledTask_Info { Key = "NOTIFICACION_CANCELADOS", Time = new DateTime(2000, 1, 1, 8, 0, 0), Periodicity = ePeriodicidad.DIARIA };
                ScheduledTasksInfo.Add(ScheduledTaskInfo);

                ScheduledTaskInfo = new CLS_ScheduledTask_Info { Key = "NOTIFICACION_DOWNLOAD_CENTER_ERROR", Time = new DateTime(2000, 1, 1, 23, 0, 0), Periodicity = ePeriodicidad.DIARIA };
                ScheduledTasksInfo.Add(ScheduledTaskInfo);

                CLS_Execution_Info ExecutionInfo;

                foreach (CLS_ScheduledTask_Info iScheduledTaskInfo in ScheduledTasksInfo)
                {
                    ExecutionInfo = ExecutionBal.IsTimeToExecuteTask(iScheduledTaskInfo);

                    // Each due task is marked as executing and saved before its work starts.
                    if (ExecutionInfo != null && (ExecutionInfo.IsTimeToExecute))
                    {
                        ExecutionInfo.LastExecution = DateTime.Now;
                        ExecutionInfo.Executing = true;

                        ExecutionBal.SaveFile(ExecutionInfo);

                        // The key is passed to CheckingSendingNotification, which receives the
                        // task's key. The foreach variable is fresh per iteration, so each task
                        // gets its own key.
                        Task.Factory.StartNew(() =>
                        {
                            CLS_Notification_BAL NotificationBAL = new CLS_Notification_BAL();
                            NotificationBAL.CheckingSendingNotification(iScheduledTaskInfo.Key);
                        });
                    }
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("CheckingTaskNotification: " + ex.Message, "Notificaciones");
            }
            finally
            {
                Thread.Sleep(1);
                // Reset in finally so the flag is cleared after an exception as well.
                _bCheckingTaskNotification = false;
            }
        }

        /// <summary>
        /// Runs the download center's scheduled documents. The two default document keys follow
        /// their ExecutionDate directly, and all others go through the same due check as the other
        /// scheduled jobs.
        /// </summary>
        private void ExecuteDownloadCenterTask()
        {
            CLS_StandardSchedulingDocument StandardSchedulingDocumentBal;

            try
            {
                StandardSchedulingDocumentBal = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""), new CLS_SchedulingCompanies_BAL(""), "");
                List<CLS_SchedulingDocument_Info> SchedulingDocuments = StandardSchedulingDocumentBal.GetSchedulingDocuments();

                if (SchedulingDocuments == null || !SchedulingDocuments.Any())
                    return;

                CLS_ExceptionsDictionary_BAL ExceptionsBAL = new CLS_ExceptionsDictionary_BAL();
                IPermissions Permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                CLS_ScheduledTask_BAL ScheduleTaskBal = new CLS_ScheduledTask_BAL("");

                // Sorting by a bool puts false first, so recurring documents are handled before
                // one-time (UNICA) ones.
                var unicasProgramadas = SchedulingDocuments.OrderBy(x => x.ExecutionType == eExecutionType.UNICA)?.ToList();
                foreach (CLS_SchedulingDocument_Info iSchedulingDocument in unicasProgramadas)
                {
                    // The per-document try/catch logs one document's failure and continues with
                    // the rest.
                    try
                    {
                        // CD_CFDI and CD_METADATOS bypass the scheduler. They download
                        // synchronously on this thread once the current time reaches
                        // ExecutionDate, with no Executing flag saved.
                        if (iSchedulingDocument.DocumentKey.Equals("CD_CFDI", StringComparison.CurrentCultureIgnoreCase) || iSchedulingDocument.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase))
                        {
                            if (Funciones.GetDateTimeNow() >= iSchedulingDocument.ExecutionDate)
                                DownloadDefaultSPDocuments(iSchedulingDocument, StandardSchedulingDocumentBal);
                        }
                        else
                        {
                            CLS_ScheduledTask_Info ScheduledTaskInfo = null;
                            // A one-time document gets a schedule with both Time and Date set to
                            // now and the UNICA periodicity. IsTimeToExecuteTask still makes the
                            // final decision.
                            if (iSchedulingDocument.ExecutionType == eExecutionType.UNICA)
                            {
                                DateTime DateTimeNow = Funciones.GetDateTimeNow();
                                ScheduledTaskInfo = new CLS_ScheduledTask_Info
                                {
                                    Key = iSchedulingDocument.SchedulingKey,
                                    Time = DateTimeNow,
                                    Date = DateTimeNow,
                                    Retries = 3,
                                    RetryTime = 10,
                                    Periodicity = 
                                    ePeriodicidad.UNICA
                                };
                            }
                            else
                            {
                                // A recurring document needs a local schedule stored under its Id;
                                // without one it is skipped.
                                CLS_ScheduledTask_Info LocalSchedulingInfo = ScheduleTaskBal.GetEntityObject(iSchedulingDocument.Id.ToString());

                                if (LocalSchedulingInfo == null)
                                    continue;

                                // Time, date, periodicity and TaskKey come from the local
                                // schedule. Retries (3) and RetryTime (10) are fixed here for
                                // every recurring document.
                                ScheduledTaskInfo = new CLS_ScheduledTask_Info
                                {
                                    Key = iSchedulingDocument.SchedulingKey,
                                    TaskKey = LocalSchedulingInfo.TaskKey,
                                    Time = LocalSchedulingInfo.Time,
                                    Date = LocalSchedulingInfo.Date,
                                    Retries = 3,
                                    RetryTime = 10,
                                    Periodicity = LocalSchedulingInfo.Periodicity,
                                };

                                // The monthly rule and day lists are copied only when they are
                                // set: a rule not below SIN_REGLA and non-empty arrays. Otherwise
                                // the new object's defaults stay.
                                if (LocalSchedulingInfo.MonthRule >= eReglasMensuales.SIN_REGLA)
                                    ScheduledTaskInfo.MonthRule = LocalSchedulingInfo.MonthRule;
                                if (LocalSchedulingInfo.DaysOfMonth.Length > 0)
                                    ScheduledTaskInfo.DaysOfMonth = LocalSchedulingInfo.DaysOfMonth;
                                if (LocalSchedulingInfo.DaysOfWeek.Length > 0)
                                    ScheduledTaskInfo.DaysOfWeek = LocalSchedulingInfo.DaysOfWeek;
                            }

                            CLS_Execution_Info ExecutionInfo = ExecutionBal.IsTimeToExecuteTask(ScheduledTaskInfo);

                            if (ExecutionInfo == null || !(ExecutionInfo.IsTimeToExecute))
                                continue;

                            // This stamp uses Funciones.GetDateTimeNow, which is also used for the
                            // due checks in this method, whereas the historic and notification
                            // jobs stamp with DateTime.Now.
                            ExecutionInfo.LastExecution = Funciones.GetDateTimeNow();
                            ExecutionInfo.Executing = true;

                            ExecutionBal.SaveFile(ExecutionInfo);

                            // The download runs on an unawaited task, so its exceptions are not
                            // caught by the per-document catch.
                            Task.Factory.StartNew(() =>
                                {
                                    DownloadDocuments(iSchedulingDocument, StandardSchedulingDocumentBal);
                                });
                        }

                    }
                    catch (Exception ex)
                    {
                        Funciones.Log("ExecuteDownloadCenterTask: " + ex.Message, "ExecuteDownloadCenter");
                    }
                }
            }
            catch (Exception ex)
            {
                Funciones.Log("ExecuteDownloadCenterTask: " + ex.Message, "ExecuteDownloadCenter");
            }
            finally
            {
                Thread.Sleep(1);
                // Reset in finally so the download center check can run again even after an
                // exception.
                _bCheckDownloadCenter = false;
            }
        }
        #endregion
    }
}
