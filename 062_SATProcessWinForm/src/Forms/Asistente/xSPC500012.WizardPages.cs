/*
 * Drives the wizard pages of the setup form: it builds a schedule entry per document type and
 * project, checks the basic settings before moving forward, loads lookup data, and prepares and
 * reinstalls the Windows service. Work handed to _CallBack.RunMethod reports back only through
 * _CallBack.FireEvent responses, and _CallBack_GralCallBack dispatches them by StepCustom to show
 * or hide the splash, fill the combo or grid, or show messages. The flag bEnableEvents is shared:
 * it is cleared before a background user load and set again by the LOAD_USERS or ERROR responses
 * and by the edit button's finally block. ListDocumentTypes is filled by the LOAD_DOCUMENTS
 * response and read by the documents page init, so the document types must be loaded before that
 * page is entered. ProcessService runs its steps in a fixed order: stop the service, close the
 * matching monitor window, copy files, fetch catalogs, prepare the PHP resource, run the
 * per-project check, and reinstall.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Classes;
using SATProcessCore.BusinessLayer.Configuration.Service;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.BusinessLayer.PHPCFDI;
using SATProcessCore.BusinessLayer.Service;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.Configuration.Service;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Global;
using SATProcessWinForm.Clasess.Customers;
using SATProcessWinForm.Classes;
using LORVAVEX.MINETRA.WinForms.Chk_Net.Classes;
using SATProcessWinForm.Forms.DownloadCenter;
using SATProcessWinForm.Forms.Volumenes;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using Funciones = SATProcessCore.Global.Funciones;

namespace SATProcessWinForm.Forms.Asistente
{
    public partial class xSPC500012 : eBookGeneralRibbonForm
    {
        #region "Métodos"

        #region "DownloadCenterDocumentsType"

        /// <summary>
        /// Reloads the saved configuration, resolves the project permissions for the configured
        /// user initials and rebuilds ListSchedulingDocumentInfo with one automatic, recurrent
        /// entry per loaded document type. Each entry's companies are the projects that pass
        /// VerifyProject for that document's required modules. Any failure in the outer steps is
        /// shown in a message box instead of being passed on.
        /// </summary>
        private void WizardPageDocumentsType_PageInit(object sender, EventArgs e)
        {
            try
            {
                CLS_Configuration_Info configurationInfo = new CLS_Configuration_BAL().LoadFromFile();
                // A missing or unreadable file yields null here, and a default configuration
                // object is used in its place so the later property reads still work.
                if (configurationInfo == null)
                {
                    configurationInfo = new CLS_Configuration_Info();
                }

                // The configured SourceData number is cast to the factory's enum to pick which
                // permissions source answers the lookups below.
                IPermissions PermissionsData = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance((CLS_ProjectPermissionFactory_BAL.eSourceData)configurationInfo.SourceData);
                // With blank initials no lookup is made, and projectPermission keeps whatever
                // value it already held.
                if (!String.IsNullOrWhiteSpace(configurationInfo.MinetraUserInitials))
                {
                    projectPermission = PermissionsData.GetByUserInitials(configurationInfo.MinetraUserInitials, string.Empty);
                }

                // With no projects there is nothing to schedule. The throw reaches the outer
                // catch, which shows it, and the list is left as it was before this call.
                if (projectPermission == null || projectPermission.Projects == null || projectPermission.Projects.Count <= 0)
                {
                    throw new Exception("Lo sentimos no se encontraron los proyectos configurados.");
                }

                // The list is created on first use and then reused, so any code holding a
                // reference to it sees the rebuilt contents.
                if (ListSchedulingDocumentInfo == null )
                {
                    ListSchedulingDocumentInfo = new List<CLS_SchedulingDocument_Info>();
                }

                // Clearing before rebuilding stops entries from being duplicated when the page is
                // entered more than once.
                ListSchedulingDocumentInfo.Clear();
                IRequiredModules RequiredModulesData = new CLS_RequiredModules_BAL(string.Empty);
                // ListDocumentTypes is set by the LOAD_DOCUMENTS response. If it is still null,
                // the foreach throws a NullReferenceException, which the outer catch reports.
                foreach (CLS_DocumentType_Info item in ListDocumentTypes)
                {
                    // A document whose entry fails to build is dropped without a message, and the
                    // loop carries on with the remaining documents.
                    try
                    {
                        // Every new entry starts as automatic, not manual, recurrent, in TOSTART
                        // state and with an empty result.
                        CLS_SchedulingDocument_Info SchedulingDocumentInfo = new CLS_SchedulingDocument_Info()
                        {
                            Automatic = true,
                            Manual = false,
                            ExecutionType = eExecutionType.RECURRENTE,
                            DocumentKey = item.DocumentKey,
                            Status = eStatus.TOSTART,
                            Result = string.Empty
                        };

                        List<CLS_SchedulingCompanies_Info> Companies = new List<CLS_SchedulingCompanies_Info>();
                        // The modules required by this document key are looked up once and then
                        // checked against every project in the inner loop.
                        List<CLS_RequiredModules_Info> RequiredModules = RequiredModulesData.GetEntityObjectByDocumentKey(item.DocumentKey);

                        foreach (var project in projectPermission.Projects)
                        {
                            // A project whose company lookup throws is left out of this document's
                            // companies without any message.
                            try
                            {
                                // A non-blank text from VerifyProject means the project fails the
                                // check, so it gets no company row for this document.
                                if (!string.IsNullOrWhiteSpace(VerifyProject(project, RequiredModules)))
                                {
                                    continue;
                                }

                                CLS_SchedulingCompanies_Info Company = new CLS_SchedulingCompanies_Info()
                                {
                                    CompanyId = project.Id,
                                    Company = project.Name,
                                    Status = eStatus.TOSTART
                                };
                                
                                // Each project's company data is read through that project's own
                                // connection string.
                                CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL() { ConnectionString = project.EbookConnectionString };
                                CLS_CompaniaInfo CompaniaInfo = CompaniaBAL.GetCompaniaInfo();

                                // The Rfc is copied only when the company record exists and has a
                                // non-blank value; otherwise the company keeps its default Rfc.
                                if (CompaniaInfo != null && !string.IsNullOrWhiteSpace(CompaniaInfo.Rfc))
                                {
                                    Company.Rfc = CompaniaInfo.Rfc;
                                }

                                Companies.Add(Company);
                            }
                            catch
                            {

                            }
                        }

                        // The companies are attached even when the list is empty, so a document
                        // with no qualifying project still gets an entry.
                        SchedulingDocumentInfo.Companies = Companies;

                        ListSchedulingDocumentInfo.Add(SchedulingDocumentInfo);
                    }
                    catch
                    {

                    }
                }
            }
            catch(Exception ex)
            {
                MessageBox.Show($"WizardPageDocumentsType_PageInit:{ex.Message}","Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Takes the focused row of the first detail view under the focused master row and finds
        /// its schedule entry by DocumentKey. It then opens the schedule editor with the projects
        /// and that entry, and on OK reloads the document types through the callback. The finally
        /// block sets bEnableEvents to true on every path out of this method.
        /// </summary>
        private void DocumentEditRepositoryItemButtonEdit_Click(object sender, EventArgs e)
        {
            try
            {
                if (bEnableEvents)
                {
                    // Relation index 0 is the only relation the master view names, and its caption
                    // is set in the MasterRowGetRelationDisplayCaption handler.
                    ColumnView ColumnView = (ColumnView)DocumentsTypesGridView.GetDetailView(DocumentsTypesGridView.FocusedRowHandle, 0);
                    CLS_DefaultDocumentTypeSchedules_Info DocumentTypeInfo = ColumnView.GetFocusedRow() as CLS_DefaultDocumentTypeSchedules_Info;
                    if (DocumentTypeInfo == null)
                    {
                        MessageBox.Show("Debe seleccionar el documento a editar.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    // The entry is null when page init did not build one for this key, for example
                    // if that document's build failed. That case is raised as an error.
                    CLS_SchedulingDocument_Info SchedulingDocumentInfo = ListSchedulingDocumentInfo.Find(x => x.DocumentKey.Equals(DocumentTypeInfo.DocumentKey));
                    if (SchedulingDocumentInfo == null)
                    {
                        throw new Exception("No se encontró la información del documento programado.");
                    }

                    xSPP170010 xSPP170010 = new xSPP170010
                    {
                        Projects = projectPermission.Projects,
                        DocumentTypeInfo = DocumentTypeInfo,
                        SchedulingDocumentInfo = SchedulingDocumentInfo
                    };
                    DialogResult DialogResult = xSPP170010.ShowDialog();

                    if (DialogResult == DialogResult.OK)
                    {
                        // Only the grid data is reloaded here. ListSchedulingDocumentInfo is
                        // rebuilt only when the documents page init runs again.
                        _CallBack.RunMethod(new Thread(LoadDocumentsType));
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("OpenXmlBarButtonItem_ItemClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            finally
            {
                bEnableEvents = true;
            }
        }

        /// <summary>
        /// Gives the detail tab of each master row a fixed caption in place of the relation name.
        /// </summary>
        private void DocumentsTypesGridView_MasterRowGetRelationDisplayCaption(object sender, MasterRowGetRelationNameEventArgs e)
        {
            e.RelationName = "Documentos por defecto";
        }

        #endregion
        
        #region "Configuration"

        /// <summary>
        /// When moving forward, each failing check sets e.Valid to false and writes its own
        /// ErrorText. If several checks fail, the text shown comes from the last one that failed.
        /// Moving backward skips every check.
        /// </summary>
        private void WizardPageBasicConfiguration_PageValidating(object sender, DevExpress.XtraWizard.WizardPageValidatingEventArgs e)
        {
            try
            {
                
                if (e.Direction == DevExpress.XtraWizard.Direction.Backward)
                {
                    return;
                }

                if (string.IsNullOrWhiteSpace (InstallationPathButtonEdit.Text)){
                    e.ErrorText = "Es necesario especificar la ruta de instalación";
                    e.Valid = false;
                }

                if (string.IsNullOrWhiteSpace(WindowsUserComboBoxEdit.Text))
                {
                    e.ErrorText = "Es necesario definir el usuario de windows";
                    e.Valid = false;
                }
                // An EditValue whose text is not an integer, or a null EditValue, makes this line
                // throw. The catch then marks the page invalid.
                if (int.Parse(PortSpinEdit.EditValue.ToString()) <= 0)
                {
                    e.ErrorText = "Es necesario definir el puerto del servicio";
                    e.Valid = false;
                }
                

                // A null EditValue throws on ToString, and the catch blocks navigation for that
                // case as well.
                if (string.IsNullOrWhiteSpace(MinetraUserLookUpEdit.EditValue.ToString()))
                {
                    e.ErrorText = "Es necesario definir el usuario de minetra";
                    e.Valid = false;
                }
                
                CLS_Customers m = new CLS_Customers();
                Boolean response = m.haveConfiguredAverageVolume();
                // This check runs only after the field checks, and it runs even when one of those
                // checks has already failed.
                if (!response )
                {
                    DialogResult message = MessageBox.Show("Debe agregar el volumen de facturación para sus empresas", "Mensaje", MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                    // Yes opens the volume form modally. The check is not repeated after it
                    // closes, so this step alone does not block the page.
                    if (message == DialogResult.Yes)
                    {
                        openFormVolumenFacturacion();
                    }
                    else if (message == DialogResult.No)
                    {
                        e.ErrorText = "El volumen de facturación para sus empresas es obligatorio";
                        e.Valid = false;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including the parse errors above, keeps the wizard on this page.
                e.Valid = false;
                MessageBox.Show("WizardPageAutomaticTasks_PageValidating:"+ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        #endregion

        /// <summary>
        /// Opens the advanced settings dialog on the form's ConfigurationInfo. The dialog result is
        /// not checked.
        /// </summary>
        private void ConfiguracionAvanzadaSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                xSPC100010 xSPC100010 = new xSPC100010
                {
                    ConfigurationInfo = ConfigurationInfo
                };
                xSPC100010.ShowDialog();

            }
            catch(Exception ex)
            {
                MessageBox.Show("ConfiguracionAvanzadaSimpleButton_Click:"+ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void VolumenSimpleButton_Click(object sender, EventArgs e)
        {
            openFormVolumenFacturacion();
        }

        /// <summary>
        /// Used both by the volume button and by the validation prompt. Errors are shown here and
        /// are not passed on, so validation goes on after a failure.
        /// </summary>
        private void openFormVolumenFacturacion()
        {
            try
            {
                xSPC900010 xSPC900010 = new xSPC900010();
                xSPC900010.ShowDialog();

            }
            catch (Exception ex)
            {
                MessageBox.Show("VolumenSimpleButton_Click:" + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void WindowsUserComboBoxEdit_Properties_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                // The user list is fetched only while the combo is empty; events are switched off
                // meanwhile and turned back on once the users are loaded, or by the ERROR callback.
                if (bEnableEvents && WindowsUserComboBoxEdit.Properties.Items.Count <= 0)
                {
                    bEnableEvents = false;
                    _CallBack.RunMethod(new Thread(LoadUsersWindows));
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show("WindowsUserComboBoxEdit_Properties_ButtonClick:"+ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Shows the folder browser without checking its result. A blank SelectedPath falls back to
        /// DEFAULT_PATH, and DEFAULT_FOLDER is always appended, so picking D:\Apps yields
        /// Path.Combine("D:\Apps", DEFAULT_FOLDER).
        /// </summary>
        private void InstallationPathButtonEdit_Properties_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            try
            {
                RutaInstalacionXtraFolderBrowserDialog.ShowDialog();

                string Path = RutaInstalacionXtraFolderBrowserDialog.SelectedPath;

                if (string.IsNullOrWhiteSpace(Path))
                {
                    Path = DEFAULT_PATH;
                }

                // The local named Path hides System.IO.Path, which is why the type name is written
                // out in full here.
                InstallationPathButtonEdit.Text = System.IO.Path.Combine(Path, DEFAULT_FOLDER);
            }
            catch (Exception ex)
            {
                MessageBox.Show("InstallationPathButtonEdit_Properties_ButtonClick:"+ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void InstallationPathButtonEdit_DoubleClick(object sender, EventArgs e)
        {
            // A double-click is routed to the first button so that it runs the same
            // folder-selection handler.
            InstallationPathButtonEdit.Properties.Buttons[0].PerformClick();
        }

        private void InstallationWizardControl_NextClick(object sender, DevExpress.XtraWizard.WizardCommandButtonClickEventArgs e)
        {
           
        }
        
        /// <summary>
        /// The check box is overwritten with whether the service is not running, so the service is
        /// started only when it is stopped, whatever the user chose. Errors are shown as a warning,
        /// and e.Cancel is never set, so finishing is not blocked.
        /// </summary>
        private void InstallationWizardControl_FinishClick(object sender, System.ComponentModel.CancelEventArgs e)
        {
            try
            {
                StartServiceCheckEdit.Checked = !CLS_GeneralFunctions_BAL.IsServiceRunning();
                
                if (StartServiceCheckEdit.Checked)
                {
                    StartService();
                    MessageBox.Show("Servicio iniciado correctamente", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("InstallationWizardControl_FinishClick: " + ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Copies the NOMBREPW and INICPW columns of the selected row into ConfigurationInfo and
        /// keys the look-up by the initials. When no row is selected, nothing is changed.
        /// </summary>
        private void MinetraUserLookUpEdit_EditValueChanged(object sender, EventArgs e)
        {
            DataRowView DataRowView = (sender as DevExpress.XtraEditors.LookUpEdit).GetSelectedDataRow() as DataRowView;
            if (DataRowView != null)
            {
                this.ConfigurationInfo.MinetraUserName = DataRowView["NOMBREPW"].ToString();
                ConfigurationInfo.MinetraUserInitials = DataRowView["INICPW"].ToString();
                this.MinetraUserLookUpEdit.EditValue = ConfigurationInfo.MinetraUserInitials;

            }
        }

        #region "BackgroundTask"

        /// <summary>
        /// Runs each response fired by the background methods. StepCustom chooses the action, and
        /// any unknown value is ignored.
        /// </summary>
        private void _CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    // The caption is always replaced, but the description only when a non-blank
                    // detail is sent, so an older description can stay on screen.
                    case "SHOW_LOADING":
                        {
                            if (_Splash.Visible == false)
                            {
                                _Splash.Visible = true;
                            }

                            _Splash.SetCaption(e.Response.MssgGral);

                            if (!string.IsNullOrWhiteSpace(e.Response.MssgDet))
                            {
                                _Splash.SetDescription(e.Response.MssgDet);
                            }
                            break;
                        }
                    case "HIDE_LOADING":
                        {
                            _Splash.Visible = false;
                            break;
                        }
                    // ERROR hides the splash, shows the message and turns events back on. This
                    // pairs with the flag being cleared before the Windows user load starts.
                    case "ERROR":
                        {                            
                            if (_Splash.Visible == true)
                            {
                                _Splash.Visible = false;
                            }

                            MessageBox.Show(e.Response.MssgError ?? "", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            
                            
                            bEnableEvents = true;
                            break;
                        }
                    // SHOW_INFO hides the splash and shows MssgGral, but leaves bEnableEvents as
                    // it is.
                    case "SHOW_INFO":
                        {
                            if (_Splash.Visible == true)
                            {
                                _Splash.Visible = false;
                            }

                            MessageBox.Show(e.Response.MssgGral ?? "", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);

                            break;
                        }
                    case "LOAD_CURRENT_USER":
                        {
                            WindowsUserComboBoxEdit.EditValue = e.Response.StrValue;
                            break;
                        }
                    // The combo's items are replaced in full, and events are enabled again, which
                    // ends the wait begun in the combo's button handler.
                    case "LOAD_USERS":
                        {

                            List<string> UsersNames = (e.Response.Obj as List<string>);

                            WindowsUserComboBoxEdit.Properties.Items.Clear();
                            WindowsUserComboBoxEdit.Properties.Items.AddRange(UsersNames);
                            bEnableEvents = true;
                            
                            break;
                        }
                    // This replaces the field that page init reads, and it becomes null if Obj is
                    // not a document type list.
                    case "LOAD_DOCUMENTS":
                        {
                            ListDocumentTypes = e.Response.Obj as List<CLS_DocumentType_Info>;
                            DocumentsTypesGridControl.DataSource = ListDocumentTypes;
                            break;
                        }
                    case "FINISHED":
                        {
                            MessageBox.Show(e.Response.MssgGral ?? "", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            break;
                        }
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show("_CallBack_GralCallBack:"+ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Binds the user table to the look-up, clearing DataSource first so the new table is bound
        /// again. The stored initials are re-selected only when a user name is saved. Errors are
        /// passed on with a prefix.
        /// </summary>
        private void LoadUsers()
        {
            try
            {
                DataTable Source = CLS_USUARIO.GetAllUsuarioDbPass();
                MinetraUserLookUpEdit.Properties.DataSource = null;
                MinetraUserLookUpEdit.Properties.DataSource = Source;
                MinetraUserLookUpEdit.Refresh();

                // The test is on the saved name, but the value assigned is the initials, because
                // the look-up is keyed by initials.
                if (!string.IsNullOrEmpty(this.ConfigurationInfo.MinetraUserName))
                {
                    this.MinetraUserLookUpEdit.EditValue = this.ConfigurationInfo.MinetraUserInitials;
                }
              
            }
            catch (Exception ex)
            {
                throw new Exception("LoadUsers: " + ex.Message);
            }
        }

        /// <summary>
        /// Follows the same pattern as the other background loaders: SHOW_LOADING, then the work,
        /// then a result or an ERROR response. HIDE_LOADING is always sent last from finally.
        /// </summary>
        private void LoadUsersWindows()
        {
            try
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando usuarios..."
                });

                List<string> UsersNames = Funciones.GetWindowsUsersNames();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOAD_USERS",
                    Obj = UsersNames
                });

            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    MssgError = "LoadUsersWindows: " + ex.Message
                });
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDE_LOADING"
                });
            }
        }

        /// <summary>
        /// Fills the Windows user combo with the current user's name. Both success and failure end
        /// with the splash hidden.
        /// </summary>
        private void LoadCurrentUserWindows()
        {
            try
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando usuario..."
                });

                string UserName = Funciones.GetWindowsCurrentUserName();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOAD_CURRENT_USER",
                    StrValue = UserName
                });
            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    MssgError = "LoadCurrentUserWindows: " + ex.Message
                });
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDE_LOADING"
                });
            }
        }

        /// <summary>
        /// Loads the document types with their default values and hands them to the UI through
        /// LOAD_DOCUMENTS.
        /// </summary>
        private void LoadDocumentsType()
        {
            try
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando los tipos de documentos..."
                });

                // This local hides the field of the same name, so the field changes only when the
                // LOAD_DOCUMENTS response is handled.
                List<CLS_DocumentType_Info> ListDocumentTypes = StandardDocumentType.GetDocumentsWithDefaultValues();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "LOAD_DOCUMENTS",
                    Obj = ListDocumentTypes
                });
            }
            catch (Exception ex)
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "ERROR",
                    MssgError = "LoadDocumentsType: " + ex.Message
                });
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDE_LOADING"
                });
            }
        }

        #endregion

        #region "Service"

        /// <summary>
        /// Reloads the configuration from file, so the settings must have been saved before this
        /// runs. It sets the static path and service type name, then installs. Enum.GetName returns
        /// null for a number with no defined name.
        /// </summary>
        private void InstallService()
        {
            ConfigurationInfo = ConfigurationBAL.LoadFromFile();
            CLS_GeneralFunctions_BAL.servicePath = ConfigurationInfo.InstallationPath;
            CLS_GeneralFunctions_BAL.TipoServicio = Enum.GetName(typeof(SATProcessCore.EntityObjects.Enums.eServiceType), (int)ConfigurationInfo.ServiceType);

            CLS_GeneralFunctions_BAL.InstallService();
        }

        /// <summary>
        /// Uses the in-memory ConfigurationInfo path without reloading it from file, then starts
        /// the service. Errors are passed on with a prefix.
        /// </summary>
        private void StartService()
        {
            try
            {
                CLS_GeneralFunctions_BAL.servicePath = ConfigurationInfo.InstallationPath;
                CLS_GeneralFunctions_BAL.StartService();
            }
            catch (Exception ex)
            {
                throw new Exception("StartService: " + ex.Message);
            }
        }
        
        /// <summary>
        /// Runs the setup steps in order, each one introduced by a SHOW_LOADING detail. A failure
        /// stores its text in ErrorMessage without firing ERROR, so bEnableEvents is not restored
        /// and no message is shown from here. InstallCompleted is set to true only when every step
        /// has finished.
        /// </summary>
        private void ProcessService()
        {
            try
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Deteniendo servicios..."
                });

                // The service is stopped first, and only if it is both installed and running, so
                // that its files can be replaced by the copy step.
                if (CLS_GeneralFunctions_BAL.IsServiceInstalled() && CLS_GeneralFunctions_BAL.IsServiceRunning())
                {
                    CLS_GeneralFunctions_BAL.StopService();
                }

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cerrando Monitor SAT"
                });
                VerificarSiExistMonitorRunning();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Copiando archivos..."
                });
                CopiarArchivosServicio();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Verificando Catálogos..."
                });
                DownloadDefaultCatalogs();

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Verificando recurso PHPCFDI..."
                });
                DownloadAndExtractPHPCFDIFiles();

                // The splash is hidden before the per-project check, so it does not stay on screen
                // while that check runs.
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDE_LOADING"
                });

                RunCHKPerConfiguredProject();
                
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Instalando servicio..."
                });

                // An existing registration is removed first, so the install below registers the
                // current path and service type.
                if (CLS_GeneralFunctions_BAL.IsServiceInstalled())
                {
                    CLS_GeneralFunctions_BAL.UninstallService();
                }

                InstallService();

                InstallCompleted = true;

                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "FINISHED",
                    MssgGral = "Configuración completada"
                });

            }
            catch (Exception ex)
            {
                ErrorMessage = "ProcessService: " + ex.Message;
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDE_LOADING"
                });
            }
        }

        /// <summary>
        /// Copies the program's listed libraries from the application folder into the install
        /// folder, followed by three fixed support files and the service configuration file. It
        /// reloads the configuration first and creates the install folder if it does not exist.
        /// Later steps use the InstallationPath set here.
        /// </summary>
        private void CopiarArchivosServicio()
        {
            try
            {
                var RutaOrigen = AppDomain.CurrentDomain.BaseDirectory;


                List<CLS_ProductsDLL.SateliteInfo> msatelites = CLS_ProductsDLL.LoadXML();
                // Entries are matched to the program name without regard to case, using the
                // current culture.
                List<CLS_ProductsDLL.SateliteInfo> satelites = msatelites.FindAll(x => x.NameSatelite.Equals(SATProcessCore.Properties.Resources.ProgramName, StringComparison.CurrentCultureIgnoreCase));

                if (satelites != null && satelites.Count >= 0)
                {
                    ConfigurationInfo = ConfigurationBAL.LoadFromFile();

                    if (!Directory.Exists(ConfigurationInfo.InstallationPath))
                    {
                        Directory.CreateDirectory(ConfigurationInfo.InstallationPath);
                    }

                    foreach (CLS_ProductsDLL.SateliteInfo item in satelites)
                    {
                        string PathOrigin = Path.Combine(RutaOrigen, item.NameDll);

                        CopiarArchivo(item.NameDll, PathOrigin, ConfigurationInfo.InstallationPath);
                        
                        
                    }

                    var PathOriginLorvavexSys = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Lorvavex.sys");
                    CopiarArchivo("Lorvavex.sys", PathOriginLorvavexSys, ConfigurationInfo.InstallationPath);


                    var PathOriginProjectsSys = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.sys");
                    CopiarArchivo("Projects.sys", PathOriginProjectsSys, ConfigurationInfo.InstallationPath);


                    var PathOriginPermisosCfg = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Permisos.cfg");
                    CopiarArchivo("Permisos.cfg", PathOriginPermisosCfg, ConfigurationInfo.InstallationPath);


                    var PathOriginServicioConfig = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, SATProcessCore.Properties.Settings.Default.ServiceConfigurationFileName);
                    CopiarArchivo(SATProcessCore.Properties.Settings.Default.ServiceConfigurationFileName, PathOriginServicioConfig, ConfigurationInfo.InstallationPath);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CopiarArchivosServicio: " + ex.Message);
            }
        }

        /// <summary>
        /// Copies a file only when its source exists, overwriting any existing copy. A missing
        /// source is skipped without error. For example, FileName a.dll and PathDestiny C:\Svc give
        /// C:\Svc\a.dll.
        /// </summary>
        private void CopiarArchivo(string FileName, string PathOrigin, string PathDestiny)
        {

            if (File.Exists(PathOrigin))
            {
                String pth = Path.Combine(PathDestiny, FileName);
                File.Copy(PathOrigin, pth, true);
            }
        }

        /// <summary>
        /// Downloads the default catalogs and passes on failures with the original exception kept
        /// as the inner one. Its finally block hides the splash until the next SHOW_LOADING.
        /// </summary>
        private void DownloadDefaultCatalogs()
        {
            try
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Descargando Catálogos..."
                });

                CLS_InstallBooksDefaultService_BAL _InstallBooks = new CLS_InstallBooksDefaultService_BAL("");
                _InstallBooks.DownloadDefaultCatalogs();
            }
            catch (Exception ex)
            {
                throw new Exception("DownloadDefaultCatalogs: " + ex.Message, ex);
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDE_LOADING"
                });
            }
        }

        /// <summary>
        /// When the PHP runtime or scripts are missing, it downloads the zip, extracts it and
        /// writes the scripts version. Otherwise it only updates the scripts. A non-blank
        /// redistributable message is then shown through SHOW_INFO.
        /// </summary>
        private void DownloadAndExtractPHPCFDIFiles()
        {
            try
            {
                // The install path comes from the configuration loaded during the copy step, so
                // this method depends on that step running first.
                CLS_PHPCFDI_BAL PHPCFDI = new CLS_PHPCFDI_BAL(ConfigurationInfo.InstallationPath, true);

                if (!PHPCFDI.VerifyIfPhpAndScriptsExist())
                {
                    _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOW_LOADING",
                        MssgGral = "Verificando recurso PHPCFDI...",
                        MssgDet = "Descargando recurso..."
                    });
                    string ZipResourceFile = PHPCFDI.DownloadZipResource();


                    _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOW_LOADING",
                        MssgGral = "Verificando recurso PHPCFDI...",
                        MssgDet = "Extrayendo recurso..."
                    });
                    PHPCFDI.DescompressZip(ZipResourceFile);

                    _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOW_LOADING",
                        MssgGral = "Verificando recurso PHPCFDI...",
                        MssgDet = "Asignando version..."
                    });
                    PHPCFDI.CreateScriptsVersion();

                }
                else
                {
                    _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOW_LOADING",
                        MssgGral = "Verificando recurso PHPCFDI...",
                        MssgDet = "Actualizando scripts..."
                    });
                    PHPCFDI.UpdateScripts();
                }

                string Mensaje = PHPCFDI.VerifyIfPHPNeedRedistPackage();
                if (!string.IsNullOrWhiteSpace(Mensaje))
                {
                    _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOW_INFO",
                        MssgGral = Mensaje
                    });
                }

            }
            catch (Exception ex)
            {
                throw new Exception("DownloadAndExtractPHPCFDIFiles: " + ex.Message, ex);
            }
            finally
            {
                _CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "HIDE_LOADING"
                });
            }
        }

        #endregion

        #region "Process"

        /// <summary>
        /// Kills every process with this name whose window title, up to the first '|', matches the
        /// form's Tag. Split always returns at least one element, so an empty title is compared as
        /// an empty string.
        /// </summary>
        private void VerificarSiExistMonitorRunning()
        {
            foreach (Process p in Process.GetProcessesByName("SATProcess"))
            {
                String[] arry1 = p.MainWindowTitle.Split('|');
                if (Tag == arry1[0])
                {
                    p.Kill();
                }

            }
        }

        #endregion

        #endregion

    }
}
