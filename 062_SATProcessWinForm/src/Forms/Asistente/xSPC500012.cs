/*
 * A wizard for installing or reconfiguring the SAT request monitor service. On load, the saved
 * configuration is merged with server values and with defaults, and it is bound to the editors,
 * the project grid and the document-type grid. Each forward move to the document-type,
 * automatic-task or completion page is cancelled at first. The matching save runs on a worker
 * thread, and the wizard then re-selects the target page with allowPageChanging set so that the
 * repeated event lets the move through. Projects the user adds or removes change the grid's bound
 * list directly, and removals are also collected in ProjectsToDelete.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.ServiceProcess;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using DevExpress.XtraLayout;
using DevExpress.XtraWizard;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer.Configuration.Service;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessWinForm.Forms.Permisos;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer;
using System.Threading.Tasks;

namespace SATProcessWinForm.Forms.Asistente
{
    public partial class xSPC500012 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Loads the saved configuration from file and supplies the default configuration that the
        /// saved task times are compared against in Load.
        /// </summary>
        private CLS_Configuration_BAL ConfigurationBAL;
        private const string DEFAULT_PATH = @"LORVAVEX\SATProcessService";
        private const string DEFAULT_FOLDER = @"SATProcessService";
        private string Tag = "Monitor Solicitudes SAT (WS)";
        string ErrorMessage = string.Empty;

        /// <summary>
        /// Runs LoadCurrentUserWindows on its own thread when no Windows user is known; its
        /// GralCallBack event is subscribed in Load.
        /// </summary>
        CLS_BackgroundCallBack _CallBack;
        CTRL_LoadingSplash _Splash;
        CLS_EstuderConfigurationInfo _ProjectConfiguration;
        CLS_ClientConfiguration _ClientConfiguration;
        /// <summary>
        /// Chosen by the permission factory from ConfigurationInfo.SourceData. Load forces
        /// SourceData to 0, so the factory always receives the source value 0.
        /// </summary>
        IPermissions PermissionInstance;
        /// <summary>
        /// Permission record for the chosen user initials. Its Projects list becomes the grid's
        /// DataSource, so adding or removing rows changes this same list object.
        /// </summary>
        ProjectPermission projectPermission;
        /// <summary>
        /// Shared with the editors through data binding: path, Windows user and port edits are
        /// written into this object, which the save steps then work from.
        /// </summary>
        CLS_Configuration_Info ConfigurationInfo;
        /// <summary>
        /// True when the service is already installed. It picks the window title between the
        /// configuration and installation wizards.
        /// </summary>
        private bool InstallCompleted;
        /// <summary>
        /// Projects removed from the grid during this session, with at most one entry per Id.
        /// Re-adding a project takes it back out, so only projects still absent at save time stay
        /// here.
        /// </summary>
        List<Project> ProjectsToDelete = new List<Project>();
        /// <summary>
        /// Snapshot of the projects present when the form opened. AddRange copies the references
        /// into a new list, so rows removed from the grid later still appear here.
        /// </summary>
        List<Project> TempProjects = new List<Project>();
        /// <summary>
        /// Bound to the document-type grid, so checkbox and button edits in the grid change these
        /// objects.
        /// </summary>
        List<CLS_DocumentType_Info> ListDocumentTypes;
        /// <summary>
        /// Built from Clone results right after the document types load, before the user can edit
        /// the grid, so it keeps the values as they were loaded.
        /// </summary>
        List<CLS_DocumentType_Info> ListCopyDocumentTypes;
        List<CLS_SchedulingDocument_Info> ListSchedulingDocumentInfo;
        CLS_StandardDocumentType StandardDocumentType;
        /// <summary>
        /// Set to true only just before the handler assigns SelectedPage itself. The event this
        /// raises returns early instead of cancelling again; the handler's finally resets the flag.
        /// </summary>
        bool allowPageChanging;

        private IContainer components;
        private WizardControl InstallationWizardControl;
        private WelcomeWizardPage WelcomeWizardPage;
        private WizardPage WizardPageBasicConfiguration;
        private CompletionWizardPage WizardPageCompletion;
        private WizardPage WizardPageProjects;
        private WizardPage WizardPageAutomaticTasks;
        private LayoutControl layoutControl1;
        private ButtonEdit InstallationPathButtonEdit;
        private LayoutControlGroup Root;
        private LayoutControlItem layoutControlItem1;
        private ComboBoxEdit ServiceTypeComboBoxEdit;
        private LayoutControlItem layoutControlItem2;
        private LayoutControlItem layoutControlItem3;
        private ComboBoxEdit WindowsUserComboBoxEdit;
        private SpinEdit PortSpinEdit;
        private LayoutControlGroup layoutControlGroup1;
        private LayoutControlItem layoutControlItem5;
        private LayoutControlItem layoutControlItem6;
        private LayoutControlGroup layoutControlGroup2;
        private LayoutControlItem layoutControlItem4;
        private LayoutControl layoutControl4;
        private GridControl ProjectsGridControl;
        private GridView ProjectsGridView;
        private GridColumn ProjectIdGridColumn;
        private GridColumn ProjectNameGridColumn;
        private SimpleButton AddProjectSimpleButton;
        private SimpleButton RemoveProjectSimpleButton;
        private LayoutControlGroup layoutControlGroup6;
        private LayoutControlItem layoutControlItem27;
        private LayoutControlItem layoutControlItem28;
        private LayoutControlItem layoutControlItem29;
        private LayoutControl layoutControl3;
        private CheckEdit CanceledCheckEdit;
        private CheckEdit CuadresCheckEdit;
        private CheckEdit MonthlyClosingsCheckEdit;
        private LayoutControlGroup layoutControlGroup5;
        private LayoutControlGroup layoutControlGroup7;
        private LayoutControlGroup layoutControlGroup11;
        private LayoutControlItem layoutControlItem14;
        private LayoutControlGroup layoutControlGroup12;
        private LayoutControlItem layoutControlItem15;
        private LayoutControlGroup layoutControlGroup13;
        private LayoutControlItem layoutControlItem16;
        private ComboBoxEdit PermissionSourceComboBoxEdit;
        private EmptySpaceItem emptySpaceItem3;
        private EmptySpaceItem emptySpaceItem4;
        private EmptySpaceItem emptySpaceItem5;
        private TimeEdit CuadresDateEdit;
        private TimeEdit CanceledDateEdit;
        private LayoutControlItem layoutControlItem23;
        private EmptySpaceItem emptySpaceItem1;
        private LayoutControlItem layoutControlItem22;
        private EmptySpaceItem emptySpaceItem2;
        private LayoutControlItem layoutControlItem20;
        private EmptySpaceItem emptySpaceItem7;
        private CheckEdit StartServiceCheckEdit;
        private LookUpEdit MinetraUserLookUpEdit;
        private XtraFolderBrowserDialog RutaInstalacionXtraFolderBrowserDialog;
        private SpinEdit DayVerificationOfMonthlyClosingsSpinEdit;
        private WizardPage WizardPageDocumentsType;
        private GridControl DocumentsTypesGridControl;
        private GridView DocumentsTypesGridView;
        private GridColumn gridColumn2;
        private RepositoryItemCheckEdit StatusRepositoryItemCheckEdit;
        private RepositoryItemButtonEdit DocumentEditRepositoryItemButtonEdit;
        private GridView DefaultDocumentTypeSchedulesGridView;
        private GridColumn gridColumn7;
        private GridColumn gridColumn8;
        private GridColumn gridColumn9;
        private GridColumn gridColumn10;
        private GridColumn gridColumn11;
        private GridColumn gridColumn12;
        private CheckEdit RepasoDiarioCheckEdit;
        private LayoutControlGroup layoutControlGroup8;
        private LayoutControlItem layoutControlItem12;
        private EmptySpaceItem emptySpaceItem6;
        private TimeEdit RepasoDiarioDateEdit;
        private LayoutControlItem layoutControlItem13;
        private TimeEdit CuadreDiarioDateEdit;
        private CheckEdit CuadreDiarioCheckEdit;
        private LayoutControlGroup layoutControlGroup9;
        private LayoutControlItem layoutControlItem11;
        private LayoutControlItem layoutControlItem17;
        private EmptySpaceItem emptySpaceItem8;
        private GridColumn FielGridColumn;
        private RepositoryItemCheckEdit repositoryItemCheckEdit1;
        private GridColumn CIECGridColumn;
        private RepositoryItemCheckEdit repositoryItemCheckEdit2;
        private GridColumn PathGridColumn;
        private RepositoryItemCheckEdit repositoryItemCheckEdit3;
        private SimpleButton ConfiguracionAvanzadaSimpleButton;
        private LayoutControlItem layoutControlItem18;
        private EmptySpaceItem emptySpaceItem9;
        private CheckEdit DescargaWSCheckEdit;
        private TimeEdit DescargaWSDateEdit;
        private LayoutControlGroup layoutControlGroup3;
        private LayoutControlItem layoutControlItem7;
        private LayoutControlItem layoutControlItem8;
        private EmptySpaceItem emptySpaceItem10;
        private SimpleButton VolumenSimpleButton;
        private LayoutControlItem layoutControlItem9;
        private TimeEdit DayVerificationOfMonthlyClosingsDateEdit;
        private LayoutControlItem layoutControlItem10;

        public xSPC500012()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Setup order matters here: the configuration is loaded and merged before the editors are
        /// bound, so the bound controls show the merged values. Task editors are filled before the
        /// defaults can override them.
        /// </summary>
        private void xSPC500012_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;
                _CallBack = new CLS_BackgroundCallBack();
                _CallBack.GralCallBack += _CallBack_GralCallBack;
                _Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.LoadingImage, DevExpress.Utils.HorzAlignment.Far);

                ConfigurationBAL = new CLS_Configuration_BAL();
                // LoadFromFile can return null, for example when no configuration has been saved
                // yet. A new empty configuration is used then, so the later binding calls always
                // have an object.
                ConfigurationInfo = ConfigurationBAL.LoadFromFile();
                if (ConfigurationInfo == null)
                {
                    ConfigurationInfo = new CLS_Configuration_Info();
                }

                InstallCompleted = CLS_GeneralFunctions_BAL.IsServiceInstalled();

                Text = InstallCompleted ? "Asistente de Configuración." : "Asistente de Instalación.";

                // Once the service is installed, the installation path can no longer be edited;
                // the bound value is still shown.
                if (CLS_GeneralFunctions_BAL.IsServiceInstalled() == true)
                {
                    InstallationPathButtonEdit.Enabled = false;
                }

                // Server values only fill gaps, so values saved in the file win. Example: a saved
                // Port of 0 is replaced by ServicePort, while a saved Port of 8080 is kept. A
                // blank server WinUser leaves WindowsUser as an empty string.
                var Configuracion = GetConfigZerverZero();

                if (Configuracion != null)
                {
                    if (string.IsNullOrWhiteSpace(ConfigurationInfo.WindowsUser))
                    {
                        ConfigurationInfo.WindowsUser = string.IsNullOrWhiteSpace(Configuracion.WinUser) ? "" : Configuracion.WinUser;
                    }
                    if (ConfigurationInfo.Port <= 0)
                    {
                        ConfigurationInfo.Port = Configuracion.ServicePort;
                    }
                }

                InstallationPathButtonEdit.DataBindings.Add("EditValue", ConfigurationInfo, "InstallationPath");
                // ServiceType is set in code rather than bound to an editor, so whatever the file
                // held is overwritten every time the form loads.
                ConfigurationInfo.ServiceType = eServiceType.TaskScheduler; // El único tipo de Servicio es el Calendario de Tareas
                WindowsUserComboBoxEdit.DataBindings.Add("EditValue", ConfigurationInfo, "WindowsUser");
                PortSpinEdit.DataBindings.Add("EditValue", ConfigurationInfo, "Port");

                ConfigurationInfo.SourceData = 0;

                PermissionInstance = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance((CLS_ProjectPermissionFactory_BAL.eSourceData)ConfigurationInfo.SourceData);

                // Uses the initials saved in the configuration, otherwise those of the current
                // session user. If both are blank, the grid keeps a null DataSource;
                // AddProjectSimpleButton_Click creates the list on first use.
                var userInitials = string.IsNullOrWhiteSpace(ConfigurationInfo.MinetraUserInitials) ? gUsuario.Iniciales : ConfigurationInfo.MinetraUserInitials;
                if (!string.IsNullOrWhiteSpace(userInitials))
                {
                    projectPermission = PermissionInstance.GetByUserInitials(userInitials);
                    ProjectsGridControl.DataSource = projectPermission.Projects;
                    // TempProjects gets the loaded projects as a separate list of the same
                    // objects.
                    TempProjects.AddRange(projectPermission.Projects);
                }

                // Restores each saved task into its checkbox and time editor. Process types not
                // handled by the switch are ignored. On a first run with no tasks, this whole
                // block, including the default-time check below, is skipped.
                if (ConfigurationInfo.Tasks != null && ConfigurationInfo.Tasks.Count() > 0)
                {
                    foreach (var task in ConfigurationInfo.Tasks)
                    {
                        switch (task.ProcessType)
                        {
                            case eProcessType.Repaso_diario:
                                RepasoDiarioCheckEdit.Checked = true;
                                RepasoDiarioDateEdit.EditValue = task.ExecutionTime;
                                break;
                            case eProcessType.Cuadre_diario:
                                CuadreDiarioCheckEdit.Checked = true;
                                CuadreDiarioDateEdit.EditValue = task.ExecutionTime;
                                break;
                            case eProcessType.Verificacion_Cancelados:
                                CanceledCheckEdit.Checked = true;
                                CanceledDateEdit.EditValue = task.ExecutionTime;
                                break;
                            case eProcessType.Cuadres_Globales:
                                CuadresCheckEdit.Checked = true;
                                CuadresDateEdit.EditValue = task.ExecutionTime;
                                break;
                            case eProcessType.Cierres_Mensuales:
                                MonthlyClosingsCheckEdit.Checked = true;
                                // Only the first configured day of the month is shown. An empty
                                // DaysOfMonth array shows 5 instead.
                                DayVerificationOfMonthlyClosingsSpinEdit.EditValue = task.DaysOfMonth.Length == 0 ? 5 : task.DaysOfMonth[0];
                                DayVerificationOfMonthlyClosingsDateEdit.EditValue = task.ExecutionTime;
                                break;
                            case eProcessType.Parametros_descarga_WS:
                                DescargaWSCheckEdit.Checked = true;
                                DescargaWSDateEdit.EditValue = task.ExecutionTime;
                                break;
                        }
                    }

                    // Actualizar hora de los procesos si la configuración predeterminada es diferente
                    CLS_Configuration_Info defaultConfig = ConfigurationBAL.GetDefaultConfiguration();
                    CLS_Task_Info tareaAsig, tareaDef;

                    // Only the time of day is compared, and the date part of ExecutionTime is
                    // ignored. Example: saved Repaso_diario at 02:00 and default at 03:00 differ,
                    // so the box is checked and the editor shows 03:00. If no task is saved, the
                    // default is checked in as well.
                    tareaAsig = ConfigurationInfo.Tasks.Find(x => x.ProcessType == eProcessType.Repaso_diario);
                    // The check that follows reads tareaDef.ExecutionTime directly, so the default
                    // configuration is expected to contain this process type. Any exception here
                    // goes to the catch at the end of Load.
                    tareaDef = defaultConfig.Tasks.Find(x => x.ProcessType == eProcessType.Repaso_diario);

                    if (tareaAsig == null || ((tareaAsig != null) && (tareaDef.ExecutionTime.TimeOfDay != tareaAsig.ExecutionTime.TimeOfDay)))
                    {
                        RepasoDiarioCheckEdit.Checked = true;
                        RepasoDiarioDateEdit.EditValue = tareaDef.ExecutionTime;
                    }

                    // The same reconciliation is applied to Cuadre_diario and then to
                    // Parametros_descarga_WS. Verificacion_Cancelados, Cuadres_Globales and
                    // Cierres_Mensuales keep their saved times.
                    tareaAsig = ConfigurationInfo.Tasks.Find(x => x.ProcessType == eProcessType.Cuadre_diario);
                    tareaDef = defaultConfig.Tasks.Find(x => x.ProcessType == eProcessType.Cuadre_diario);

                    if (tareaAsig == null || ((tareaAsig != null) && (tareaDef.ExecutionTime.TimeOfDay != tareaAsig.ExecutionTime.TimeOfDay)))
                    {
                        CuadreDiarioCheckEdit.Checked = true;
                        CuadreDiarioDateEdit.EditValue = tareaDef.ExecutionTime;
                    }

                    tareaAsig = ConfigurationInfo.Tasks.Find(x => x.ProcessType == eProcessType.Parametros_descarga_WS);
                    tareaDef = defaultConfig.Tasks.Find(x => x.ProcessType == eProcessType.Parametros_descarga_WS);

                    if (tareaAsig == null || ((tareaAsig != null) && (tareaDef.ExecutionTime.TimeOfDay != tareaAsig.ExecutionTime.TimeOfDay)))
                    {
                        DescargaWSCheckEdit.Checked = true;
                        DescargaWSDateEdit.EditValue = tareaDef.ExecutionTime;
                    }
                }

                StandardDocumentType = new CLS_StandardDocumentType(new CLS_DocumentType_BAL(), new CLS_DefaultDocumentTypeSchedules_BAL());
                // Document types come back with their default schedules filled in. The clone list
                // is taken immediately, before the grid is bound, so it holds the values as
                // loaded.
                ListDocumentTypes = StandardDocumentType.GetDocumentsWithDefaultValues();
                ListCopyDocumentTypes = ListDocumentTypes.Select(x => x.Clone() as CLS_DocumentType_Info).ToList();
                DocumentsTypesGridControl.DataSource = ListDocumentTypes;
                _ClientConfiguration = new CLS_ClientConfiguration();
                _ProjectConfiguration = _ClientConfiguration.GetConfig();

                LoadUsers();

                // Still blank after the file and server values, so the current Windows user is
                // looked up on a background thread through _CallBack instead of blocking Load.
                if (string.IsNullOrWhiteSpace(ConfigurationInfo.WindowsUser))
                {
                    _CallBack.RunMethod(new System.Threading.Thread(LoadCurrentUserWindows));
                }
            }
            catch (Exception ex)
            {
                // Any failure only shows a message. The form stays open with whatever was loaded
                // up to the step that threw.
                MessageBox.Show("xSPC500012_Load:" + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Async void handler. Moving back, and re-entry while allowPageChanging is true, pass
        /// straight through. For the three guarded pages, e.Cancel is set before the first await,
        /// because the wizard reads it as soon as the handler yields. After a successful save the
        /// page is selected again, and that raises this event a second time.
        /// </summary>
        private async void InstallationWizardControl_SelectedPageChanging(object sender, WizardPageChangingEventArgs e)
        {
            try
            {
                if (e.Direction == Direction.Backward) return;
                if (allowPageChanging) return;

                WizardControl wizard = sender as WizardControl;

                if (e.Page.Equals(WizardPageDocumentsType))
                {
                    // allowPageChanging is always false at this point, so this always cancels the
                    // move until the checks below succeed.
                    e.Cancel = !allowPageChanging;
                    // Leaving the projects page needs two things: every project must pass
                    // VerifyResourcesProject, and SaveProjects must return true. If the resource
                    // check fails, the user gets an error and stays on the current page. If
                    // SaveProjects returns false, the user also stays, and this handler shows no
                    // message.
                    if (await Task.Run(() => VerifyResourcesProject()))
                    {
                        bool ok = await Task.Run(() => SaveProjects());
                        if (ok) // Guarda los proyectos seleccionados si anteriormente se seleccionaron
                        {
                            allowPageChanging = true;
                            // This assignment raises SelectedPageChanging again. The nested call
                            // sees allowPageChanging true, returns without cancelling, and the
                            // page changes.
                            wizard.SelectedPage = e.Page;
                        }
                    }
                    else
                    {
                        MessageBox.Show("Algunas empresas no cuentan con los recursos necesarios para poder continuar con la configuración.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    }
                }
                else if (e.Page.Equals(WizardPageAutomaticTasks))
                {
                    e.Cancel = !allowPageChanging;
                    // The document-type selections are saved before the automatic-tasks page
                    // opens. A false result leaves the wizard on the document-type page.
                    bool ok = await Task.Run(() => SaveDocumentTypes()); // Guarda los Tipos de documento seleccionados si anteriormente se seleccionaron.
                    if (ok)
                    {
                        allowPageChanging = true;
                        wizard.SelectedPage = e.Page;
                    }
                }
                else if (e.Page.Equals(WizardPageCompletion))
                {
                    try
                    {
                        e.Cancel = !allowPageChanging;

                        // Both buttons are disabled while the configuration is saved and the
                        // service is installed or configured. The inner finally enables them again
                        // whether the steps succeed, fail or throw.
                        ConfiguracionAvanzadaSimpleButton.Enabled = false;
                        VolumenSimpleButton.Enabled = false;

                        bool ok = await Task.Run(() => SaveConfiguration());

                        if (ok)
                        {
                            // Install or configuration runs only after SaveConfiguration succeeds.
                            // The completion page is shown only if both steps return true.
                            if (await Task.Run(() => InstallOrConfigureService(true)))
                            {
                                allowPageChanging = true;
                                wizard.SelectedPage = e.Page;
                            }
                        }
                    }
                    finally
                    {
                        ConfiguracionAvanzadaSimpleButton.Enabled = true;
                        VolumenSimpleButton.Enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("InstallationWizardControl_SelectedPageChanging: " + ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Runs after the awaited work has finished, so the flag cannot stay true and let a
                // later forward move skip its save step.
                allowPageChanging = false;
            }
        }

        /// <summary>
        /// Blocks moving forward from the projects page while the grid has no list or an empty one.
        /// The ErrorText is what the wizard reports. Moving back is never blocked here.
        /// </summary>
        private void WizardPageProjects_PageValidating(object sender, WizardPageValidatingEventArgs e)
        {
            try
            {
                if (e.Direction == Direction.Forward)
                {
                    // The cast assumes the grid is bound to a List<Project> or to null. Any other
                    // DataSource type throws, which the catch turns into an invalid page.
                    var ListProjects = (List<Project>)ProjectsGridControl.DataSource;
                    if ((ListProjects == null) || (ListProjects.Count <= 0))
                    {
                        e.ErrorText = "Debe agregar mínimo un proyecto para poder continuar con la configuración.";
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception also makes the page invalid, so the wizard does not advance after
                // an unexpected error.
                e.Valid = false;
                MessageBox.Show("WizardPageProjects_PageValidating:" + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }
        /// <summary>
        /// Opens the project picker with the current list, then merges the picked projects into
        /// that list.
        /// </summary>
        private void AddProjectSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                // Obtenemos los valores que contiene el Grid y guardamos en la lista list
                var list = (List<Project>)ProjectsGridControl.DataSource ?? new List<Project>();
                // Si es la primera vez que se ejecuta la configuración inicial, crea un objeto nuevo y guardamos los datos
                if (ProjectsGridControl.DataSource == null)
                {
                    // Binding the new list here means later additions go into the same object the
                    // grid shows.
                    ProjectsGridControl.DataSource = list;
                }
                // Abrimos la ventana para Agregar un nuevo proyecto al Permiso de CHK.
                xSPC800010 f = new xSPC800010();
                // The picker receives the live list, the same object the grid is bound to.
                f.ProjectsGrid = list;
                f.ShowDialog();
                // Recuperamos los valores que fueron seleccionados en la ventana anterior
                foreach (var currentSelected in f.SelectedProjects)
                {
                    // Si la lista es diferente de nulo verificar que la lista ya contenga el proyecto seleccionado
                    if (list?.Find(x => x.Id.Equals(currentSelected.Id)) == null)
                    {
                        // Se se trata de un proyecto no agregado manualmente, se agrega a la lista
                        list.Add(new Project { Id = currentSelected.Id, Name = currentSelected.ConfigurationName, Key = currentSelected.ProjectKey, fiel = f.fiel, ciec = f.ciec, path = f.path });
                    }
                    // A project removed and then added again is taken out of ProjectsToDelete, so
                    // it is not treated as deleted. Example: remove project 7, then add 7, and it
                    // is back in the grid and no longer queued.
                    if (ProjectsToDelete.Find(x => x.Id == currentSelected.Id) != null)
                    {
                        ProjectsToDelete.RemoveAll(x => x.Id == currentSelected.Id);
                    }
                }
                // The picker is disposed only after its SelectedProjects and fiel, ciec and path
                // values have been read.
                f.Dispose();
                // Needed because List<Project> sends no change notifications, so the grid would
                // not show the added rows otherwise.
                ProjectsGridControl.RefreshDataSource();
            }
            catch (Exception ex)
            {
                MessageBox.Show("AddProjectSimpleButton_Click: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Removes the focused project from the bound list and records it once in ProjectsToDelete.
        /// Nothing happens when no row has focus.
        /// </summary>
        private void RemoveProjectSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                var ListProjects = (List<Project>)ProjectsGridControl.DataSource;
                var currentProject = (Project)ProjectsGridView.GetFocusedRow();
                if (currentProject == null)
                    return;

                // The row is removed from the same list the grid displays and TempProjects was
                // built from. TempProjects is a separate list, so it still holds the project.
                ListProjects.Remove(currentProject);
                if (ProjectsToDelete.Find(x => x.Id == currentProject.Id) == null)
                {
                    ProjectsToDelete.Add(currentProject);
                }
                // The list was changed directly, so the grid has to be refreshed to drop the
                // removed row.
                ProjectsGridControl.RefreshDataSource();
            }
            catch (Exception ex)
            {
                MessageBox.Show("RemoveProjectSimpleButton_Click: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

    }
}
