/*
 * Runs the back-end steps of an installation wizard: it installs or reconfigures a service, saves
 * project permissions, schedules recurring document downloads per project, saves the automatic
 * task settings, and checks each project's credentials and module licenses. Long steps turn off
 * Back, Next and Cancel on their wizard page through SetButtonsStatus, report progress by firing
 * _CallBack events whose StepCustom is SHOW_LOADING, HIDE_LOADING or ERROR, and turn the buttons
 * back on in a finally block. SetButtonsStatus and GoToCompletionPage marshal onto the page's
 * thread when needed, so they can be called from a worker thread. SaveDocumentTypes compares the
 * edited document types against ListCopyDocumentTypes, a cloned snapshot it rebuilds after every
 * pass, so it can skip schedules that have not changed. RunCHKPerConfiguredProject switches the
 * global system connection string to each project in turn and restores it when it finishes.
 */
namespace SATProcessWinForm.Forms.Asistente
{
    using DevExpress.XtraEditors.DXErrorProvider;
    using DevExpress.XtraGrid.Columns;
    using DevExpress.XtraGrid.Views.Grid.ViewInfo;
    using DevExpress.XtraWizard;
    using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer;
    using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
    using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
    using LORVAVEX.MINETRA.WinForms;
    using LORVAVEX.EVRERA.BackgroundTask;
    using SATProcessCore.BusinessLayer;
    using SATProcessCore.BusinessLayer.Configuration.Service;
    using SATProcessCore.BusinessLayer.DownloadCenter;
    using SATProcessCore.BusinessLayer.Permissions;
    using SATProcessCore.DataLayer.Permissions;
    using SATProcessCore.EntityObjects;
    using SATProcessCore.EntityObjects.Configuration.Service;
    using SATProcessCore.EntityObjects.DownloadCenter;
    using SATProcessCore.EntityObjects.Enums;
    using SATProcessCore.EntityObjects.Permissions;
    using ServerZeroCore.EntityObjects;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Text;
    using CLS_GeneralConfig_Info = SATProcessCore.EntityObjects.CLS_GeneralConfig_Info;

    public partial class xSPC500012 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Runs the structure check for each project the current user may access, as listed in
        /// Permisos.cfg under the installation path. Each project gets its own CHKAuditaNET built
        /// from that project's connection strings, plus a progress form bound to its ProgressTable.
        /// The first failure stops the loop and is rethrown with the project's name and id, keeping
        /// the original exception as the inner one.
        /// </summary>
        private void RunCHKPerConfiguredProject()
        {
            // These are declared outside the try so the catch can name the failing project. If the
            // failure happens before any project is read, the message shows id 0 and an empty
            // name.
            int ProjectId = 0;
            string ProjectName = string.Empty;
            // The loop overwrites the global connection string, so the value from before the loop
            // is kept here for the finally block to restore.
            string currentsystemconnectionstring = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            try
            {
                IPermissions instance = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
                string userpermissions = Path.Combine(ConfigurationInfo.InstallationPath, "Permisos.cfg");
                foreach (Project project in instance.GetByUserInitials(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, userpermissions).Projects)
                {
                    ProjectId = project.Id;
                    ProjectName = project.Name;
                    CHKAuditaNET Instance = new CHKAuditaNET()
                    {
                        EBookConnectionString = project.EbookConnectionString,
                        PasswordConnectionString = project.PasswordConnectionString,
                        EstuderConnectionString = project.EstuderConnectionString,
                        ProjectID = project.Id
                    };

                    // While this project is checked, any code that reads the global setting gets
                    // this project's eBook database.
                    LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = project.EbookConnectionString;
                    // The using block disposes the progress form even when the check throws. Close
                    // is reached only when the check succeeds.
                    using (xFrmProgress xfrmProgress = new xFrmProgress(Instance.ProgressTable))
                    {
                        xfrmProgress.Text = string.Format("Verificando proyecto: [{0} - {1}]", project.Id, project.Name);
                        xfrmProgress.Show();
                        Instance.ExecuteAssemblyBookStructure();
                        xfrmProgress.Close();
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("RunCHKPerConfiguredProject:\r\n\r\nError en Projecto {0} con ID {1}\r\n\r\n{2}", ProjectName, ProjectId.ToString(), ex.Message), ex);
            }
            finally
            {
                // This runs on both success and failure, so later code does not keep working
                // against the last project's database.
                LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString = currentsystemconnectionstring;
            }
        }

        /// <summary>
        /// Compares two schedule settings field by field. The same reference, including two nulls,
        /// gives true, and exactly one null gives false. The day lists are compared in order with
        /// SequenceEqual, so the same days in a different order count as a difference. Any
        /// exception gives false, for example the ArgumentNullException that SequenceEqual throws
        /// when one day list is null. In that case the schedule is treated as changed.
        /// </summary>
        public bool IsDocumentTypeEquals(
          CLS_DefaultDocumentTypeSchedules_Info x,
          CLS_DefaultDocumentTypeSchedules_Info y)
        {
            try
            {
                if (x == y)
                    return true;

                if (x == null || y == null)
                    return false;

                return x.Status == y.Status &&
                       x.DefaultExecutionTime == y.DefaultExecutionTime &&
                       x.DefaultDaysOfMonth.SequenceEqual(y.DefaultDaysOfMonth) &&
                       x.DefaultDaysOfWeek.SequenceEqual(y.DefaultDaysOfWeek) &&
                       x.DefaultData == y.DefaultData &&
                       x.DefaultPeriodicity == y.DefaultPeriodicity &&
                       x.DefaultMonthRule == y.DefaultMonthRule &&
                       x.DefaultInterval == y.DefaultInterval &&
                       x.DefaultRule == y.DefaultRule &&
                       x.DefaultUnitOfTime == y.DefaultUnitOfTime &&
                       x.DefaultDayOrDate == y.DefaultDayOrDate;
            }
            catch
            {
                return false;
            }
        }

        /// <summary>
        /// Sets all three buttons together, so the user cannot go back, go forward or cancel while
        /// a page is saving. Off the UI thread, Invoke runs the change synchronously on the page's
        /// thread before returning.
        /// </summary>
        private void SetButtonsStatus(bool enabled, WizardPage page)
        {
            if (page.InvokeRequired)
            {
                page.Invoke((Action)(() =>
                {
                    page.AllowBack = enabled;
                    page.AllowNext = enabled;
                    page.AllowCancel = enabled;
                }));
            }
            else
            {
                page.AllowBack = enabled;
                page.AllowNext = enabled;
                page.AllowCancel = enabled;
            }
        }

        /// <summary>
        /// Moves the wizard to its completion page. The move is marshalled onto the UI thread when
        /// the method is called from another thread.
        /// </summary>
        private void GoToCompletionPage()
        {
            if (WizardPageCompletion.InvokeRequired)
                WizardPageCompletion.Invoke((Action)(() => InstallationWizardControl.SelectedPage = WizardPageCompletion));
            else
                InstallationWizardControl.SelectedPage = WizardPageCompletion;
        }

        /// <summary>
        /// While InstallCompleted is false, this runs ProcessService. Once InstallCompleted is true
        /// and the caller passes true, it instead refreshes the installed configuration files,
        /// downloads the default catalogs, runs the per-project check and fetches the PHP CFDI
        /// files. If InstallCompleted is true and the caller passes false, it does no work. It
        /// returns true unless something throws; on an exception it stores the message in
        /// ErrorMessage and returns false.
        /// </summary>
        private bool InstallOrConfigureService(bool Result = false)
        {
            try
            {
                SetButtonsStatus(false, WizardPageBasicConfiguration);

                if (!InstallCompleted)
                {
                    ProcessService();
                    Result = InstallCompleted;
                }
                else
                {
                    // The monitor configuration and permissions file are taken from the running
                    // program's folder and copied into the installation folder.
                    string sourceMonitorConfig = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SATProcessCore.Properties.Resources.ConfigMonitorSatFileName);
                    string targetMonitorConfig = Path.Combine(ConfigurationInfo.InstallationPath, SATProcessCore.Properties.Resources.ConfigMonitorSatFileName);
                    string sourcePermissions = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Permisos.cfg");
                    string targetPermissions = Path.Combine(ConfigurationInfo.InstallationPath, "Permisos.cfg");
                    if (Result)
                    {
                        // The paths are compared case-insensitively through ToUpper. When the
                        // program already runs from the installation folder, source and target are
                        // the same file and the copy is skipped.
                        if (!sourceMonitorConfig.ToUpper().Equals(targetMonitorConfig.ToUpper()))
                            File.Copy(sourceMonitorConfig, targetMonitorConfig, true);
                        if (!sourcePermissions.ToUpper().Equals(targetPermissions.ToUpper()))
                            File.Copy(sourcePermissions, targetPermissions, true);

                        // This order matters. RunCHKPerConfiguredProject reads Permisos.cfg from
                        // the installation path, so the permissions file must be copied before it
                        // runs.
                        DownloadDefaultCatalogs();

                        RunCHKPerConfiguredProject();

                        DownloadAndExtractPHPCFDIFiles();
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                // Only the message text is kept, for the caller to show to the user.
                ErrorMessage = ex.Message;
                return false;
            }
            finally
            {
                SetButtonsStatus(true, WizardPageBasicConfiguration);
            }
        }

        /// <summary>
        /// Stores ConfigurationInfo.SourceData in the application settings. It then saves the
        /// grid's project list under the configured user initials, and pushes project information
        /// to the web service twice: once with false for the kept projects, and once with true for
        /// ProjectsToDelete. Any failure is reported as an ERROR event and the method returns
        /// false.
        /// </summary>
        private bool SaveProjects()
        {
            try
            {
                SetButtonsStatus(false, WizardPageProjects);

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Guardando configuración de proyectos..."
                });

                // Settings.Save writes the setting to disk. Without that call the value would last
                // only for this run.
                SATProcessCore.Properties.Settings.Default.SourcePermissionsData = ConfigurationInfo.SourceData;
                SATProcessCore.Properties.Settings.Default.Save();

                projectPermission.UserInitials = ConfigurationInfo.MinetraUserInitials;
                // The grid's DataSource must be a List<Project>. Any other type makes the cast
                // throw, and that is reported as an ERROR event.
                projectPermission.Projects = (List<Project>)ProjectsGridControl.DataSource;
                PermissionInstance.Save(projectPermission);
                UpdateProjectInformationOnWS(projectPermission.Projects, false);
                UpdateProjectInformationOnWS(ProjectsToDelete, true);

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
                return true;
            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SaveProjects: " + ex.Message });
                return false;
            }
            finally
            {
                SetButtonsStatus(true, WizardPageProjects);
                // HIDE_LOADING fires here a second time, so the loading overlay also closes when
                // the try block failed before its own HIDE_LOADING.
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
            }
        }

        /// <summary>
        /// For each document type, walks its default schedules and writes a recurring schedule for
        /// every matching scheduling document that has companies. If one schedule fails, the error
        /// is reported and the loop moves on to the next schedule. The method returns false if any
        /// schedule failed, and true otherwise, including when nothing needed saving.
        /// </summary>
        private bool SaveDocumentTypes()
        {
            try
            {
                SetButtonsStatus(false, WizardPageDocumentsType);

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Guardando configuración de los documentos programados..."
                });

                // When VerifyChangesInProjects returns true, every schedule is written again. When
                // it returns false, only schedules that differ from the snapshot, or that lack a
                // SchedulingKey, are written.
                bool Result = VerifyChangesInProjects();
                // Taken once, so every schedule updated in this pass gets the same reference date.
                DateTime Today = DateTime.Now;
                bool Saved = true;
                CLS_StandardSchedulingDocument Instance = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(""), new CLS_SchedulingCompanies_BAL(""), "");

                foreach (CLS_DocumentType_Info iDocument in ListDocumentTypes)
                {
                    try
                    {
                        foreach (CLS_DefaultDocumentTypeSchedules_Info iDefaultValue in iDocument.DefaultValues)
                        {
                            try
                            {
                                // Without scheduling document info there is no document to attach
                                // schedules to. The break leaves only the inner loop; the outer
                                // loop still visits every document type.
                                if (ListSchedulingDocumentInfo == null || ListSchedulingDocumentInfo.Count() <= 0)
                                    break;

                                if (!Result)
                                {
                                    // In the selective mode, a document type that is missing from
                                    // the snapshot, or has no saved defaults there, is skipped
                                    // entirely.
                                    var Copy = ListCopyDocumentTypes.Find(x => x.DocumentKey == iDocument.DocumentKey);

                                    if (Copy != null && Copy.DefaultValues != null && Copy.DefaultValues.Any())
                                    {
                                        _CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                        {
                                            StepCustom = "SHOW_LOADING",
                                            MssgGral = "Espere un momento",
                                            MssgDet = "Verificando documento de " + iDefaultValue.Name + "..."
                                        });

                                        // Init is null when the snapshot has no schedule with this
                                        // name. IsDocumentTypeEquals then returns false, so a
                                        // newly added schedule is saved.
                                        var Init = Copy.DefaultValues.Find(x => x.Name == iDefaultValue.Name);

                                        // A schedule is skipped only if it is both unchanged and
                                        // already has a key. An unchanged schedule without a
                                        // SchedulingKey is still saved, which gives it a key.
                                        if (IsDocumentTypeEquals(iDefaultValue, Init) && !string.IsNullOrWhiteSpace(iDefaultValue.SchedulingKey))
                                            continue;
                                    }
                                    else
                                        continue;
                                }

                                // Only a scheduling document with at least one company gets a
                                // schedule. Any other is passed over without an error.
                                CLS_SchedulingDocument_Info Document = ListSchedulingDocumentInfo.Find(x => x.DocumentKey == iDocument.DocumentKey);

                                if (Document != null && Document.Companies != null && Document.Companies.Count > 0)
                                {
                                    _CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                    {
                                        StepCustom = "SHOW_LOADING",
                                        MssgGral = "Espere un momento",
                                        MssgDet = "Guardando configuración del documento " + iDefaultValue.Name + "..."
                                    });

                                    // ProcessAs is derived from the schedule only for the
                                    // CD_METADATOS document. All other documents keep their
                                    // existing value.
                                    if (iDefaultValue.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase))
                                        Document.ProcessAs = Instance.GetEnumProcessAs(iDefaultValue);

                                    // Periodicity, month rule and days come from the defaults.
                                    // Frequency, occurrences, monitor time, retries (3) and retry
                                    // time (10) are fixed for every schedule.
                                    CLS_ScheduledTask_Info ScheduledTaskInfo = new CLS_ScheduledTask_Info()
                                    {
                                        Date = DateTime.Now,
                                        Time = iDefaultValue.DefaultExecutionTime,
                                        Frequency = 1,
                                        Ocurrences = 0,
                                        MonitorTime = 1,
                                        Retries = 3,
                                        RetryTime = 10,
                                        Periodicity = iDefaultValue.DefaultPeriodicity,
                                        MonthRule = iDefaultValue.DefaultMonthRule,
                                        DaysOfWeek = iDefaultValue.DefaultDaysOfWeek,
                                        DaysOfMonth = iDefaultValue.DefaultDaysOfMonth
                                    };

                                    // Joins today's date with the configured time of day, keeping
                                    // seconds and dropping milliseconds. For example, a time of
                                    // 06:30:15 gives today at 06:30:15.
                                    Document.ExecutionDate = new DateTime(ScheduledTaskInfo.Date.Year, ScheduledTaskInfo.Date.Month, ScheduledTaskInfo.Date.Day, ScheduledTaskInfo.Time.Hour, ScheduledTaskInfo.Time.Minute, ScheduledTaskInfo.Time.Second);

                                    CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValuesScheduledDocuments = new CLS_RecalculatedValuesScheduledDocuments_Info()
                                    {
                                        DefaultData = iDefaultValue.DefaultData,
                                        DefaultDayOrDate = iDefaultValue.DefaultDayOrDate,
                                        DefaultDaysOfMonth = iDefaultValue.DefaultDaysOfMonth,
                                        DefaultDaysOfWeek = iDefaultValue.DefaultDaysOfWeek,
                                        DefaultExecutionTime = iDefaultValue.DefaultExecutionTime,
                                        DefaultInterval = iDefaultValue.DefaultInterval,
                                        DefaultMonthRule = iDefaultValue.DefaultMonthRule,
                                        DefaultPeriodicity = iDefaultValue.DefaultPeriodicity,
                                        DefaultRule = iDefaultValue.DefaultRule,
                                        DefaultUnitOfTime = iDefaultValue.DefaultUnitOfTime
                                    };

                                    // A new schedule builds its key from the document key, the
                                    // current time formatted dMMyyyyHHmmss, and the first four
                                    // characters of a new GUID, joined by underscores. The day has
                                    // no leading zero. The key is then saved back into the
                                    // defaults, so the next pass takes the else branch for this
                                    // schedule.
                                    if (string.IsNullOrWhiteSpace(iDefaultValue.SchedulingKey))
                                    {
                                        Guid guid = Guid.NewGuid();
                                        iDefaultValue.SchedulingKey = Document.DocumentKey + "_" + DateTime.Now.ToString("dMMyyyyHHmmss") + "_" + guid.ToString().Substring(0, 4);
                                        Document.SchedulingKey = iDefaultValue.SchedulingKey;
                                        RecalculatedValuesScheduledDocuments.SchedulingKey = Document.SchedulingKey;

                                        Instance.SaveSchedulingDocumentRecurrente(Document, ScheduledTaskInfo, RecalculatedValuesScheduledDocuments);
                                        StandardDocumentType.DefaultDocumentTypeSchedules.Save(iDefaultValue);
                                    }
                                    else
                                    {
                                        // An existing schedule keeps its key and is recreated
                                        // through NewSchedulingDocumentRecurrente with the shared
                                        // Today date.
                                        Document.SchedulingKey = iDefaultValue.SchedulingKey;
                                        RecalculatedValuesScheduledDocuments.SchedulingKey = Document.SchedulingKey;
                                        Instance.NewSchedulingDocumentRecurrente(Document, ScheduledTaskInfo, Today, RecalculatedValuesScheduledDocuments);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Only this schedule is abandoned. The loop continues, but the
                                // method will report false.
                                Saved = false;
                                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SaveDocumentTypes: " + ex.Message });
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        Saved = false;
                        _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SaveDocumentTypes: " + ex.Message });
                    }
                }

                return Saved;
            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SaveDocumentTypes: " + ex.Message });
                return false;
            }
            finally
            {
                // The snapshot is rebuilt here even after errors, by cloning each current document
                // type, and it becomes the baseline for the next comparison.
                ListCopyDocumentTypes = ListDocumentTypes.Select(x => x.Clone() as CLS_DocumentType_Info).ToList();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
                SetButtonsStatus(true, WizardPageDocumentsType);
            }
        }

        /// <summary>
        /// Rebuilds the automatic task list from the checked options, sets SendStatistics and
        /// writes everything to the configuration file through ConfigurationBAL. It returns true
        /// only when SaveToFile completes; any exception is reported as an ERROR event and gives
        /// false.
        /// </summary>
        private bool SaveConfiguration()
        {
            bool Result = false;
            try
            {
                SetButtonsStatus(false, WizardPageDocumentsType);

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Guardando configuración de las tareas automáticas..."
                });

                // The list starts empty, so a task whose box is unchecked is absent from the saved
                // configuration rather than disabled.
                ConfigurationInfo.Tasks = new List<CLS_Task_Info>();
                CLS_Task_Info TaskInfo = null;

                if (RepasoDiarioCheckEdit.Checked)
                {
                    // Only the editor's hour, minute and second are carried over; the date part is
                    // a fixed constant shared by all tasks. Each task is saved with 3 retries and
                    // a retry time of 60.
                    TaskInfo = new CLS_Task_Info("Repaso diario", new DateTime(2000, 1, 1, RepasoDiarioDateEdit.Time.Hour, RepasoDiarioDateEdit.Time.Minute, RepasoDiarioDateEdit.Time.Second), eProcessType.Repaso_diario);
                    // A fixed key, so this task keeps the same identity in the file across saves.
                    TaskInfo.Key = "7753e986-a80f-4cfb-bbac-32e81e1356d4";
                    TaskInfo.Retries = 3;
                    TaskInfo.RetryTime = 60;
                    ConfigurationInfo.Tasks.Add(TaskInfo);
                }

                if (CuadreDiarioCheckEdit.Checked)
                {
                    TaskInfo = new CLS_Task_Info("Cuadre diario", new DateTime(2000, 1, 1, CuadreDiarioDateEdit.Time.Hour, CuadreDiarioDateEdit.Time.Minute, CuadreDiarioDateEdit.Time.Second), eProcessType.Cuadre_diario);
                    TaskInfo.Key = "6e81c2a4-b7af-4e5d-b055-de8f9f4ac8ff";
                    TaskInfo.Retries = 3;
                    TaskInfo.RetryTime = 60;
                    ConfigurationInfo.Tasks.Add(TaskInfo);
                }

                if (CanceledCheckEdit.Checked)
                {
                    TaskInfo = new CLS_Task_Info("Verificacion Cancelados", new DateTime(2000, 1, 1, CanceledDateEdit.Time.Hour, CanceledDateEdit.Time.Minute, CanceledDateEdit.Time.Second), eProcessType.Verificacion_Cancelados);
                    TaskInfo.Key = "c9ec27dc-3a6c-40af-a06f-813041d5fd6c";
                    TaskInfo.Retries = 3;
                    TaskInfo.RetryTime = 60;
                    ConfigurationInfo.Tasks.Add(TaskInfo);
                }

                if (CuadresCheckEdit.Checked)
                {
                    TaskInfo = new CLS_Task_Info("Cuadres Globales", new DateTime(2000, 1, 1, CuadresDateEdit.Time.Hour, CuadresDateEdit.Time.Minute, CuadresDateEdit.Time.Second), eProcessType.Cuadres_Globales);
                    TaskInfo.Key = "178cb3b0-9b6c-41d0-bd45-da5d8a59c301";
                    TaskInfo.Retries = 3;
                    TaskInfo.RetryTime = 60;
                    ConfigurationInfo.Tasks.Add(TaskInfo);
                }

                if (MonthlyClosingsCheckEdit.Checked)
                {
                    // Monthly closings use a zero time of day and run on the single day of the
                    // month read from the spin editor. Convert.ToInt32 throws on a value it cannot
                    // convert, and that is reported as an ERROR event.
                    TaskInfo = new CLS_Task_Info("Cierres Mensuales", new DateTime(2000, 1, 1, 0, 0, 0), eProcessType.Cierres_Mensuales);
                    TaskInfo.Key = "d900bd82-811d-49dc-8684-5a23b4abcaae";
                    TaskInfo.Retries = 3;
                    TaskInfo.RetryTime = 60;
                    TaskInfo.DaysOfMonth = new int[1] { Convert.ToInt32(DayVerificationOfMonthlyClosingsSpinEdit.EditValue) };
                    ConfigurationInfo.Tasks.Add(TaskInfo);
                }

                if (DescargaWSCheckEdit.Checked)
                {
                    TaskInfo = new CLS_Task_Info("Parametros descarga WS", new DateTime(2000, 1, 1, DescargaWSDateEdit.Time.Hour, DescargaWSDateEdit.Time.Minute, DescargaWSDateEdit.Time.Second), eProcessType.Parametros_descarga_WS);
                    TaskInfo.Key = "8255b18d-66da-40cf-94f2-2e8e6f87539b";
                    TaskInfo.Retries = 3;
                    TaskInfo.RetryTime = 60;
                    ConfigurationInfo.Tasks.Add(TaskInfo);
                }

                // SendStatistics is set to true on every save, whatever its earlier value was.
                _ProjectConfiguration.SendStatistics = true;
                ConfigurationBAL.SaveToFile(ConfigurationInfo, _ProjectConfiguration);
                Result = true;
            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "SaveDocumentTypes: " + ex.Message });
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
                SetButtonsStatus(true, WizardPageDocumentsType);
            }

            return Result;
        }

        /// <summary>
        /// Copies the grid's project list into projectPermission, then checks that each project has
        /// a valid FIEL, a stored SAT password and all three folders set. The first project that
        /// fails any of these, or that throws, ends the check with false. An empty project list
        /// returns true.
        /// </summary>
        private bool VerifyResourcesProject()
        {
            try
            {
                SetButtonsStatus(false, WizardPageProjects);

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Verificando los recursos de las empresas..."
                });

                // This also updates projectPermission with the grid's current list, which
                // SaveProjects later writes.
                projectPermission.Projects = (List<Project>)ProjectsGridControl.DataSource;

                foreach (Project ProjectInfo in projectPermission.Projects)
                {
                    try
                    {
                        _CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOW_LOADING",
                            MssgGral = "Espere un momento",
                            MssgDet = "Verificando recursos de la empresa " + ProjectInfo.Name + "..."
                        });

                        // VerifyResources catches its own errors and sets the flags to false, so
                        // its failures show up through the flag test below rather than the catch.
                        VerifyResources(ProjectInfo);

                        if (!ProjectInfo.fiel || !ProjectInfo.ciec || !ProjectInfo.path)
                            return false;
                    }
                    catch
                    {
                        return false;
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = "VerifyResourcesProject: " + ex.Message });
                return false;
            }
            finally
            {
                SetButtonsStatus(true, WizardPageProjects);
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });
            }
        }

        /// <summary>
        /// Returns an empty string as soon as one required module is installed with a valid
        /// license; otherwise it returns a message that explains why the download cannot run. For
        /// example, with required modules A and B, where A is not installed and B's license has
        /// expired, the message reports B's expiry and then asks for any of "A, B". An empty or
        /// null module list gives the "no resources" line. A project with no satellites throws, and
        /// the catch rethrows a new exception with only the message.
        /// </summary>
        private string VerifyProject(Project ProjectInfo, List<CLS_RequiredModules_Info> ListRequiredModules)
        {
            try
            {
                StringBuilder MessageBuilder = new StringBuilder();
                string ModulesName = string.Empty;

                if (ListRequiredModules != null && ListRequiredModules.Count > 0)
                {
                    var SatelliteList = new CLS_SatelliteBAL().GetSatellites(ProjectInfo.EbookConnectionString);

                    if (SatelliteList == null || SatelliteList.Count <= 0)
                        throw new Exception("");

                    foreach (CLS_RequiredModules_Info iModule in ListRequiredModules)
                    {
                        // Installed satellites are matched to required modules by ProgramCode,
                        // ignoring case.
                        var Satellite = SatelliteList.Find(x => x.ProgramCode.Equals(iModule.ModuleName, StringComparison.OrdinalIgnoreCase));

                        if (Satellite != null)
                        {
                            if (!VerifyProductLicense(Satellite))
                            {
                                MessageBuilder.AppendLine("La licencia del módulo " + Satellite.ProgramCode + " ha expirado." + Environment.NewLine);
                                // ModulesName builds a comma-separated list of every module that
                                // is missing or expired, in the order of ListRequiredModules.
                                ModulesName += string.IsNullOrWhiteSpace(ModulesName) ? iModule.ModuleName : ", " + iModule.ModuleName;
                            }
                            else
                                return string.Empty;
                        }
                        else
                            ModulesName += string.IsNullOrWhiteSpace(ModulesName) ? iModule.ModuleName : ", " + iModule.ModuleName;
                    }
                }
                else
                    MessageBuilder.AppendLine("No se encontraron los recursos necesarios para la descarga.");

                if (!string.IsNullOrWhiteSpace(ModulesName))
                    MessageBuilder.AppendLine("Para poder realizar esta descarga se requiere alguno de los siguientes módulos vigentes: " + ModulesName);

                return MessageBuilder.ToString();
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// A satellite without a program code is invalid. Without a serial key, the license is
        /// valid only while today is before ExpirationDate, so an expiry date equal to today
        /// already counts as expired. With a serial key, the license service is asked. The result
        /// is false only when its reply contains DESACTIVA in any case; an empty reply counts as
        /// valid.
        /// </summary>
        public bool VerifyProductLicense(CLS_SatelliteInfo satellite_info)
        {
            if (string.IsNullOrWhiteSpace(satellite_info.ProgramCode))
                return false;

            if (string.IsNullOrWhiteSpace(satellite_info.SerialKey))
            {
                if (DateTime.Now.Date >= satellite_info.ExpirationDate)
                    return false;
                else
                    return true;
            }
            else
            {
                CLS_LicenseServiceProxy serviceProxy = new CLS_LicenseServiceProxy();

                serviceProxy.LicenseServiceActive();

                string licenseExpiration = serviceProxy.VerifyLicenseExpiration(satellite_info.ProgramCode, satellite_info.SerialKey);
                bool result = satellite_info.LicenseEnabled;

                if (!string.IsNullOrWhiteSpace(licenseExpiration) && licenseExpiration.ToUpper().Contains("DESACTIVA"))
                {
                    result = false;
                }
                else
                {
                    result = true;
                }

                return result;
            }
        }

        /// <summary>
        /// Sets three flags on the project: fiel is true only when FIEL data exists and its
        /// ValidoHasta date is after today, ciec is true when a SAT password is stored, and path is
        /// true only when the issued, received and zip folders are all set. Any exception, such as
        /// a failing database call, resets all three to false. That includes a fiel flag already
        /// set in the same call.
        /// </summary>
        private void VerifyResources(Project project)
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_FielTemporal_BAL FielTemporalBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_FielTemporal_BAL(project.EbookConnectionString);
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.CLS_FielTemporalInfo FielTemporalInfo = null;
                FielTemporalInfo = FielTemporalBAL.GetFIELInfo();

                if (FielTemporalInfo == null || DateTime.Now.Date >= FielTemporalInfo.ValidoHasta.Date)
                    project.fiel = false;
                else
                    project.fiel = true;

                CLS_GeneralConfig_Info GeneralConfig = new CLS_GeneralConfig_BAL(project.EbookConnectionString).GetGeneralConfigInfo();
                project.ciec = !string.IsNullOrWhiteSpace(GeneralConfig.ContrasenaSAT);
                project.path = !string.IsNullOrWhiteSpace(GeneralConfig.FolderFacturasEmitidas) && !string.IsNullOrWhiteSpace(GeneralConfig.FolderFacturasRecibidas) && !string.IsNullOrWhiteSpace(GeneralConfig.DownloadZipPath);
            }
            catch
            {
                project.fiel = false;
                project.ciec = false;
                project.path = false;
            }
        }

        /// <summary>
        /// Returns the folder of the executable of the first running process with this name, which
        /// is given without its extension. It returns an empty string when no such process runs,
        /// the file name is blank, or the folder no longer exists. Reading MainModule can throw for
        /// a process this program may not inspect; that is rethrown with the method name prefixed.
        /// </summary>
        private string GetPathProcess(string NameProcess)
        {
            try
            {
                List<Process> Processes = Process.GetProcessesByName(NameProcess).ToList();

                if (Processes != null && Processes.Count > 0)
                {
                    string Path = Processes.First().MainModule.FileName;

                    if (string.IsNullOrWhiteSpace(Path))
                        return string.Empty;

                    string Path2 = System.IO.Path.GetDirectoryName(Path);

                    if (Directory.Exists(Path2))
                        return Path2;
                }

                return string.Empty;
            }
            catch (Exception ex)
            {
                throw new Exception("GetPathProcess: " + ex.Message);
            }
        }
    }
}
