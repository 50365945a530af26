/*
 * Lets a user request downloads of a chosen document type for one or more checked projects, either
 * once ("Única") or on a recurring schedule ("Recurrente"). Load builds the permission object, the
 * business-layer services and the splash, and Shown then runs LoadData on a worker thread to fill
 * the document and project lists. The worker methods LoadData, SaveDocument and
 * SaveRecurrentDocument never touch the form directly: they fire step names through CallBack, and
 * CallBack_GralCallBack turns each step into a splash, enable, fill, clear or message action. The
 * event handlers keep DocumentTypeInfo, the layout visibility and the schedule controls
 * consistent, and the save button reads the controls on the UI thread through GetData before the
 * worker thread starts.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.Utils.Win;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Popup;
using DevExpress.XtraLayout;
using DevExpress.XtraLayout.Utils;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using SATProcessCore.BusinessLayer.Configuration.Service;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.BusinessLayer.Historics;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Global;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using ePeriodicidad = ServerZeroCore.Global.Enumeradores.ePeriodicidad;
using eReglasMensuales = ServerZeroCore.Global.Enumeradores.eReglasMensuales;
using eExecutionType = SATProcessCore.EntityObjects.Enums.DownloadCenter.eExecutionType;
using eStatus = SATProcessCore.EntityObjects.Enums.DownloadCenter.eStatus;
using eProcessAs = SATProcessCore.EntityObjects.Enums.DownloadCenter.eProcessAs;
using Funciones = SATProcessCore.Global.Funciones;

namespace SATProcessWinForm.Forms.DownloadCenter
{
    public partial class xSPP120010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Instancia de la clase de ejecución en segundo plano (Delegados de 
        /// llamadas recurrentes)
        /// </summary>
        CLS_BackgroundCallBack CallBack;

        /// <summary>
        /// Control para la pantalla de espero.
        /// </summary>
        CTRL_LoadingSplash loadingSplash;

        /// <summary>
        /// Define la propiedad recupera o define Información de la tarea programada.
        /// </summary>
        public CLS_ScheduledTask_Info ScheduledTaskInfo { get; set; }

        /// <summary>
        /// Instancia de la clase padre del documento.
        /// </summary>
        CLS_StandardSchedulingDocument StandardSchedulingDocument;

        /// <summary>
        /// Llamada a la clase que contiene la información principal de la tarea programada.
        /// </summary>
        CLS_SchedulingDocument_Info SchedulingDocumentInfo;

        /// <summary>
        /// Llamada a la clase que contiene la información principal del Tipo de documento
        /// </summary>
        CLS_DocumentType_Info DocumentTypeInfo;

        /// <summary>
        /// Permissions of the signed-in user, loaded in the Load event; its Projects list is both
        /// the source of the company selector and the lookup used to resolve every checked project
        /// Id, and its ProjectConfig supplies the central connection string for every service.
        /// </summary>
        ProjectPermission ProjectPermission;

        /// <summary>
        /// Lista de empresas y su configuración para realizar la solicitud de
        /// descarga.
        /// </summary>
        List<CLS_SchedulingCompanies_Info> ListSchedulingCompanies;

        /// <summary>
        /// Lista del catalogo de los tipos de comprobantes descargado del SAT.
        /// </summary>
        List<CLS_DocumentType_Info> ListDocuments;

        // Cntrol que envia los eventos de seleccionar todos o registrar algún proyecto.
        CheckedListBoxControl ListBoxControl;
        // Bandera para habilitar o deshabilitar los proyectos.
        bool SelectAll;

        // Instancia de la interfaz para consultar los datos del tipo de documento.
        IDocumentType DocumentType;

        //Instancia de la interfaz para consultar los datos por defecto de los documentos a descargar.
        IDefaultDocumentTypeSchedules DefaultDocumentTypeSchedules;

        // Intancia de la interfaz para consultar los filtros del servicio de descarga.
        IDownloadCenterTemplateFields TemplateFieldsBall;

        /// <summary>
        /// Service that lists the modules a document type requires; VerifyProject queries it with
        /// the current DocumentTypeInfo key each time a project is checked.
        /// </summary>
        IRequiredModules RequiredModules;

        /// <summary>
        /// Designer container disposed in Dispose; it holds only the components the designer
        /// registers in it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Constructor de inicialización del componente.
        /// </summary>
        public xSPP120010()
        {
            // Builds the controls only; services, permissions and the callback are not created
            // until the Load event, so no member that uses them may be called before Load runs.
            InitializeComponent();
        } // end constructor

        #region Métodos del sistema.

        /// <summary>
        /// Evento Load del componente. Llamada a las 
        /// configuraciones iniciales del formulario.
        /// </summary>
        private void xSPP120010_Load(object sender, EventArgs e)
        {
            try
            {
                // The status bar shows the form's Name, so the caption stays in step with the
                // form's identifier.
                FormNameBarStaticItem.Caption = Name;

                // Permissions come from SQL Server for the user's initials; everything below
                // depends on ProjectPermission, so an exception here ends Load early and leaves
                // the services null.
                var ProjectPermissionBAL = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(CLS_ProjectPermissionFactory_BAL.eSourceData.SQLServer);
                ProjectPermission = ProjectPermissionBAL.GetByUserInitials(LORVAVEX.EVRERA.GLOBAL.gUsuario.Iniciales, "");
                // A non-empty message means the connection configuration cannot be used; the form
                // is closed before any service is built, so none of the later handlers can run
                // against a missing connection.
                string ValidConnections = Funciones.VerifyConnection(ProjectPermission.ProjectConfig.IsCentral, ProjectPermission.ProjectConfig.Monitored, ProjectPermission.ProjectConfig.HasSatProcess, ProjectPermission.ProjectConfig.CentralConnectionString);
                if (!string.IsNullOrWhiteSpace(ValidConnections))
                {
                    MessageBox.Show(ValidConnections, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Close();
                    return;
                }

                // Validar las versiones de la base de datos.
                string VerifyDBVersions = Funciones.VerifyVersion(ProjectPermission);
                // Unlike the connection check, a version mismatch only warns and loading
                // continues.
                if (!string.IsNullOrWhiteSpace(VerifyDBVersions))
                {
                    MessageBox.Show(VerifyDBVersions, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }

                //Intanciamos la clase del delegado de métodos recurrentes.
                CallBack = new CLS_BackgroundCallBack();
                // The handler must be attached before any worker thread fires events, because
                // LoadData starts as soon as the form is shown.
                CallBack.GralCallBack += CallBack_GralCallBack;
                // All of these services share the central connection string, so every read and
                // save of this form goes to the same database.
                TemplateFieldsBall = new CLS_DownloadCenterTemplateFields_BAL(ProjectPermission.ProjectConfig.CentralConnectionString);
                DocumentType = new CLS_DocumentType_BAL(ProjectPermission.ProjectConfig.CentralConnectionString);
                DefaultDocumentTypeSchedules = new CLS_DefaultDocumentTypeSchedules_BAL(ProjectPermission.ProjectConfig.CentralConnectionString);
                StandardSchedulingDocument = new CLS_StandardSchedulingDocument(new CLS_SchedulingDocument_BAL(ProjectPermission.ProjectConfig.CentralConnectionString), new CLS_SchedulingCompanies_BAL(ProjectPermission.ProjectConfig.CentralConnectionString), ProjectPermission.ProjectConfig.CentralConnectionString);
                RequiredModules = new CLS_RequiredModules_BAL(ProjectPermission.ProjectConfig.CentralConnectionString);
                //Declaramos el control a usar para la ventana de espera.
                loadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.LoadingImage, HorzAlignment.Center);

                //Settings defined for the Weekly Rule
                radioGroup1.Properties.Items[0].Value = ePeriodicidad.Diario;
                radioGroup1.Properties.Items[1].Value = ePeriodicidad.Semanal;
                radioGroup1.Properties.Items[2].Value = ePeriodicidad.Mensual;

                //Configuración de los cuadros de dialogo.
                DaysOfMonthPopupContainerEdit.Properties.PopupFormMinSize = new Size(169, 130);
            }
            catch (Exception error)
            {
                // Any failure in the Load setup is only reported; the form stays open with
                // whatever services were created before the error.
                MessageBox.Show("xSPP120010_Load: " + error.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            } // end catch
        } // end Form1_Load

        /// <summary>
        /// Evento ShowForm del componente.
        /// </summary>
        private void xSPP120010_Shown(object sender, EventArgs e)
        {
            // LoadData runs after the form is visible so the loading splash has a window to cover.
            try
            {
                Thread thread = new Thread(() =>
                {
                    // Llamada al método de llenado de la pantalla.
                    LoadData();
                });
                // The worker is handed to CallBack rather than started here; everything LoadData
                // does reaches the form through CallBack_GralCallBack.
                CallBack.RunMethod(thread);
            }
            catch (Exception error)
            {
                MessageBox.Show("xSPP120010_Shown: " + error.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            } // end catch
        } // end Form1_Shown
        #endregion

        #region Métodos de los controles del sistema.

        /// <summary>
        /// Evento cuando cambia el tipo de documento.
        /// </summary>
        private void DocumentTypeComboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Limpiar los proyectos seleccionados, esto por si el usuario cambia el tipo de documento.
            CompanyComboBoxEdit.SetEditValue("");
            // Checked projects are cleared because VerifyProject judges each project against the
            // current document type, so a check made under the previous type could no longer be
            // valid.
            CompanyComboBoxEdit.DeselectAll();

            // Forcing index 0 ("Única") fires the download-type handler, which shows the template
            // fields and calls SelectedDocumentType.
            if (DownloadTypeComboBoxEdit.SelectedIndex < 0)
            {
                DownloadTypeComboBoxEdit.SelectedIndex = 0;
            }

            // Refreshes DocumentTypeInfo from the new selection; ShowControls below reads
            // DocumentTypeInfo, so this call must come first.
            SelectedDocumentType();



            // In recurring mode the parameter fields and their defaults are reloaded for the new
            // document key.
            if (DownloadTypeComboBoxEdit.Text.Equals("Recurrente"))
            {
                ShowControls(DocumentTypeInfo.DocumentKey);
            }
        } // end DocumentTypeComboBoxEdit_SelectedIndexChanged

        /// <summary>
        /// Evento cuando se cambia el tipo de descarga.
        /// </summary>
        private void DownloadTypeComboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A download type is only allowed once a document is chosen; resetting to -1 fires
            // this handler again, but that second pass only hides the panels because SelectedIndex
            // is then below zero.
            if (String.IsNullOrWhiteSpace(DocumentComboBoxEdit.Text) && DownloadTypeComboBoxEdit.SelectedIndex >= 0)
            {
                DownloadTypeComboBoxEdit.SelectedIndex = -1;
                MessageBox.Show("Seleccione el tipo de documento", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // All three optional areas are hidden first, so exactly the set for the selected mode
            // is visible after the switch.
            ctrl_DownloadCenterTemplateFieldsLayoutCI.Visibility = LayoutVisibility.Never;
            AutomaticParametersLayoutControlGroup.Visibility = LayoutVisibility.Never;
            autoFilledLayoutControlItem.Visibility = LayoutVisibility.Never;

            // The switch compares the item text, so renaming "Única" or "Recurrente" in the
            // designer also requires changing these cases and every other Equals check on that
            // text.
            if (DownloadTypeComboBoxEdit.SelectedIndex >= 0)
            {
                switch (DownloadTypeComboBoxEdit.Text.Trim())
                {
                    case "Única":
                        // The same ribbon button either downloads or saves; its caption and image
                        // tell the user which path DSaveBarButtonItem_ItemClick will take.
                        DSaveBarButtonItem.Caption = "Descargar";
                        DSaveBarButtonItem.ImageOptions.ImageUri = "pdf%20viewer/next";
                        ctrl_DownloadCenterTemplateFieldsLayoutCI.Visibility = LayoutVisibility.Always;
                        SelectedDocumentType();
                        break;
                    case "Recurrente":
                        DSaveBarButtonItem.Caption = "Guardar";
                        DSaveBarButtonItem.ImageOptions.ImageUri = "Apply";
                        // Loads the defaults for the document key before the schedule group
                        // becomes visible.
                        ShowControls(DocumentTypeInfo.DocumentKey);
                        AutomaticParametersLayoutControlGroup.Visibility = LayoutVisibility.Always;
                        // Selecting the first option fires radioGroup1_SelectedIndexChanged, which
                        // shows the daily items; it also guarantees a valid SelectedIndex, which
                        // the validator and GetDataScheduledTask index into without checking.
                        if (radioGroup1.SelectedIndex < 0)
                            radioGroup1.SelectedIndex = 0;
                        break;
                }
                
            }
        } // end DownloadTypeComboBoxEdit_SelectedIndexChanged

        /// <summary>
        /// Guardar la solicitud de descarga.
        /// </summary>
        private void DSaveBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Takes focus away from the editors before their values are read.
                RibbonControl.Focus();
                // FormIsValid throws instead of returning false, so a missing field ends up in the
                // catch below with its message prefixed, for example "Save: FormIsValid:
                // Seleccione la(s) empresa(s).".
                if (FormIsValid())
                {
                    if (DownloadTypeComboBoxEdit.Text.Equals("Recurrente"))
                    {
                        // In recurring mode GetData runs before the schedule check; it reads the
                        // controls here on the UI thread and also fetches each company's Rfc.
                        GetData();
                        if (FormIsValidParametersTask())
                        {
                            Thread thread = new Thread(() =>
                            {
                                // SaveRecurrentDocument uses the SchedulingDocumentInfo that
                                // GetData just filled.
                                SaveRecurrentDocument();
                            });

                            CallBack.RunMethod(thread);
                        }
                    }
                    else
                    {
                        // For a one-time download the template fields are validated first, and
                        // GetData runs only when they pass.
                        if(ctrl_DownloadCenterTemplateFields1.FormIsValid(DocumentTypeInfo.DocumentKey))
                        {
                            GetData();
                            Thread thread = new Thread(() =>
                            {
                                SaveDocument();
                            });

                            // SaveDocument reads the template fields again itself and, when it
                            // ends, resets SchedulingDocumentInfo so the next GetData builds a new
                            // object.
                            CallBack.RunMethod(thread);
                        }
                    }
                } // end if IsValid()
            }
            catch (Exception error)
            {
                MessageBox.Show("Save: " + error.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            } // end catch
        } // end btnSave_ItemClick

        /// <summary>
        /// Monitor de descargas.
        /// </summary>
        private void DownloadsBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Opens the download monitor as a modal dialog with the same permission object, so
                // it works on the same user's projects.
                xSPP130010 xspp130010 = new xSPP130010();
                xspp130010.ProjectPermission = ProjectPermission;
                xspp130010.ShowDialog();
            }
            catch (Exception error)
            {
                MessageBox.Show("Save: " + error.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            } // end catch
        } // end DownloadsBarButtonItem_ItemClick
        
        /// <summary>
        /// Evento para llenar los proyectos disponibles para poder las descargas.
        /// </summary>
        private void CompanyComboBoxEdit_Popup(object sender, EventArgs e)
        {
            // The checked list lives inside the popup window that DevExpress creates; it is
            // fetched from a fixed position in that window's control tree, so a change in the
            // popup's layout would make this cast return null.
            PopupContainerForm popupControl = (sender as IPopupControl).PopupWindow as PopupContainerForm;
            // The null test makes the ItemCheck handler attach only once, on the first popup,
            // although Popup fires each time the list opens.
            if (ListBoxControl == null)
            {
                ListBoxControl = popupControl.Controls[3].Controls[0] as CheckedListBoxControl;
                ListBoxControl.ItemCheck += checkedListBoxControl1_ItemCheck;
            } // end if
        } // end CompanyComboBoxEdit_Popup

        /// <summary>
        /// Evento cuando se selecciona algún proyecto, hacemos la verificación si el proyecto cuenta con los módulos necesarios 
        /// para hacer la descarga del tipo de documento.
        /// </summary>
        private void checkedListBoxControl1_ItemCheck(object sender, DevExpress.XtraEditors.Controls.ItemCheckEventArgs e)
        {
            // Kept outside the try so the catch can undo the check of the item that caused the
            // error.
            CheckedListBoxItem ItemCheck = null;
            try
            {
                // Verifica si el proceso es por parte del control o si la opción de seleccionar todos fue
                // seleccionada por el usuario.
                if (SelectAll)
                {
                    // SelectAll is true while the select-all branch below changes item states
                    // itself, so those changes return here instead of running the per-project
                    // check a second time.
                    return;
                }

                // Validar acción.
                // 0 UnChecked
                // 1 Checked
                // 2 Indeterminate
                if (e.State == CheckState.Unchecked || e.State == CheckState.Indeterminate)
                {
                    return;
                }

                // Proyectos
                CheckedListBoxControl CheckedListBox = (CheckedListBoxControl)sender;
                ItemCheck = (CheckedListBoxItem)CheckedListBox.GetItem(e.Index);
                // Without a document type there is nothing to check modules against, so the item
                // is unchecked at once.
                if (DocumentTypeInfo == null)
                {
                    ItemCheck.CheckState = CheckState.Unchecked;
                    return;
                } // end if

                int IdProject = 0;
                Project ProjectInfo = null;
                string Notice = string.Empty;
                // Index 0 is the list's select-all entry; every other index is a project whose
                // Value is its Id.
                if (e.Index == 0) // Todos
                {
                    if (!SelectAll)
                    {
                        SelectAll = true;
                        foreach (CheckedListBoxItem it in CheckedListBox.Items)
                        {
                            string Value = Convert.ToString(it.Value);
                            // The select-all entry is recognised by its text in Spanish or English
                            // and skipped; every other value is parsed as a project Id.
                            if (!Value.Equals("(Seleccionar Todos)", StringComparison.CurrentCultureIgnoreCase) && !Value.Equals("(Select All)", StringComparison.CurrentCultureIgnoreCase)) // end if
                            {
                                int.TryParse(Value, out IdProject);
                                ProjectInfo = ProjectPermission.Projects.Find(x => x.Id == IdProject);
                                string Msg = VerifyProject(ProjectInfo);
                                if (!string.IsNullOrWhiteSpace(Msg))
                                {
                                    // Reasons for all rejected projects are gathered into one
                                    // message; the tags are DevExpress HTML formatting, which the
                                    // last argument of XtraMessageBox.Show turns on.
                                    Notice += "<b><size=10>" + ProjectInfo.Name + ":</size></b>" + Environment.NewLine + Msg + Environment.NewLine;
                                    it.CheckState = CheckState.Unchecked;
                                }
                            } // end if
                        } // end foreach

                        // Mensaje
                        if (!string.IsNullOrWhiteSpace(Notice))
                        {
                            XtraMessageBox.Show(Notice, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning, DefaultBoolean.True);
                        } // end if

                        // Cleared again so that later single checks go through the per-project
                        // branch.
                        SelectAll = false;
                    } // end if
                }
                else // Proyecto
                {
                    // A single project is checked; if VerifyProject returns any text, the check is
                    // undone and the reasons are shown under the project's name.
                    SelectAll = false;
                    int.TryParse(Convert.ToString(ItemCheck.Value), out IdProject);
                    ProjectInfo = ProjectPermission.Projects.Find(x => x.Id == IdProject);
                    Notice = VerifyProject(ProjectInfo);
                    if (!string.IsNullOrWhiteSpace(Notice))
                    {
                        ItemCheck.CheckState = CheckState.Unchecked;
                        XtraMessageBox.Show("<b><size=10>" + ProjectInfo.Name + ":</size></b>" + Environment.NewLine + Notice, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning, DefaultBoolean.True);
                    }
                } // end if - else
            }
            catch (Exception error)
            {
                // Any error leaves the item unchecked, so a project is never left selected without
                // having passed VerifyProject.
                if (ItemCheck != null)
                {
                    ItemCheck.CheckState = CheckState.Unchecked;
                } // end if
                MessageBox.Show("checkedListBoxControl1_ItemCheck: " + error.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            } // end catch
        } // end checkedListBoxControl1_ItemCheck

        /// <summary>
        /// Evento del control "radioGroup". Estable la periodicidad de ejecución del recurso.
        /// </summary>
        private void radioGroup1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // BeginUpdate and EndUpdate group the visibility changes into a single relayout of the
            // form.
            GeneralLayoutControl.BeginUpdate();

            // Every schedule item is hidden first; the switch then shows only the items for the
            // chosen periodicity, and the date item is left hidden for all three.
            DatelayoutControlItem.Visibility = LayoutVisibility.Never;
            TimelayoutControlItem.Visibility = LayoutVisibility.Never;
            WeekdayslayoutControlItem.Visibility = LayoutVisibility.Never;
            MonthRulelayoutControlItem.Visibility = LayoutVisibility.Never;
            WeekOfDaylayoutControlItem.Visibility = LayoutVisibility.Never;
            DaysOfMonthlayoutControlItem.Visibility = LayoutVisibility.Never;
            layoutControlItem5.Visibility = LayoutVisibility.Never;



            // The null test covers the item values before Load assigns them; with no value the
            // items simply stay hidden.
            if (radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value != null)
            {
                switch ((ePeriodicidad)radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value)
                {
                    case ePeriodicidad.Diario:
                        TimelayoutControlItem.Visibility = LayoutVisibility.Always;
                        // The "Modificar" check box is shown with the time for every periodicity,
                        // because the time editor stays disabled until it is checked.
                        layoutControlItem5.Visibility = LayoutVisibility.Always;
                        break;
                    case ePeriodicidad.Semanal:
                        TimelayoutControlItem.Visibility = LayoutVisibility.Always;
                        WeekdayslayoutControlItem.Visibility = LayoutVisibility.Always;
                        layoutControlItem5.Visibility = LayoutVisibility.Always;
                        break;
                    case ePeriodicidad.Mensual:
                        TimelayoutControlItem.Visibility = LayoutVisibility.Always;
                        layoutControlItem5.Visibility = LayoutVisibility.Always;
                        MonthRulelayoutControlItem.Visibility = LayoutVisibility.Always;
                        // Monthly rule index 0 ("Días específicos") uses the days-of-month popup;
                        // any other index, including none selected, shows the weekday combo.
                        if (ReglasMensualescomboBoxEdit.SelectedIndex == 0)
                        {
                            DaysOfMonthlayoutControlItem.Visibility = LayoutVisibility.Always;
                        }
                        else
                        {
                            WeekOfDaylayoutControlItem.Visibility = LayoutVisibility.Always;
                        }
                        break;
                }
            }
            GeneralLayoutControl.EndUpdate();
        } // end radioGroup1_SelectedIndexChanged

        /// <summary>
        /// Evento del control "ReglasMensualescomboBoxEdit".
        /// </summary>
        private void ReglasMensualescomboBoxEdit_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Same rule as the monthly case of the periodicity handler: index 0 shows the day
            // list, any other index shows the weekday combo.
            if (ReglasMensualescomboBoxEdit.SelectedIndex == 0)
            {
                WeekOfDaylayoutControlItem.Visibility = LayoutVisibility.Never;
                DaysOfMonthlayoutControlItem.Visibility = LayoutVisibility.Always;
            }
            else
            {
                WeekOfDaylayoutControlItem.Visibility = LayoutVisibility.Always;
                DaysOfMonthlayoutControlItem.Visibility = LayoutVisibility.Never;
            }
        } // end ReglasMensualescomboBoxEdit_SelectedIndexChanged

        /// <summary>
        /// Evento del control "DaysOfMonthlistBoxControl".
        /// </summary>
        private void DaysOfMonthlistBoxControl_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                // Keeps the popup edit's text equal to the sorted selection, for example selecting
                // 15, 1 and 8 shows "1,8,15".
                DaysOfMonthPopupContainerEdit.EditValue = GetSelectDaysOfMonthAsString();
            }
            catch (Exception error)
            {
                MessageBox.Show(string.Format("DaysOfMonthlistBoxControl_SelectedIndexChanged: {0}", error.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        } // end DaysOfMonthlistBoxControl_SelectedIndexChanged

        /// <summary>
        /// Evento del control "DaysOfMonthPopupContainerEdit".
        /// </summary>
        private void DaysOfMonthPopupContainerEdit_Closed(object sender, ClosedEventArgs e)
        {
            try
            {
                // Closed runs for both Aceptar and Cancelar; in each case the list selection is
                // rebuilt from whatever EditValue holds after the popup closes.
                object value = DaysOfMonthPopupContainerEdit.EditValue;
                if (value != null)
                {
                    // Each comma-separated token is parsed on its own; a token that is not a
                    // number is skipped, so "1,x,15" selects days 1 and 15.
                    string[] DaysOfMonth = value.ToString().Split(',');
                    List<int> ListDaysOfMonth = new List<int>();
                    foreach (string day in DaysOfMonth)
                    {
                        try
                        {
                            ListDaysOfMonth.Add(Convert.ToInt32(day));
                        }
                        catch { }
                    }
                    SetSelectDaysOfMonth(ListDaysOfMonth.ToArray());
                }
            }
            catch (Exception error)
            {
                MessageBox.Show(string.Format("DaysOfMonthPopupContainerEdit_Closed: {0}", error.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        } // end DaysOfMonthPopupContainerEdit_Closed

        /// <summary>
        /// Evento del control "AceptarPopupsimpleButton".
        /// </summary>
        private void AceptarPopupsimpleButton_Click(object sender, EventArgs e)
        {
            // Closing through ClosePopup accepts the popup, after which the Closed handler
            // reselects the list from EditValue.
            DaysOfMonthPopupContainerEdit.ClosePopup();
        } // end AceptarPopupsimpleButton_Click

        /// <summary>
        /// Evento del control "CancelarPopupsimpleButton".
        /// </summary>
        private void CancelarPopupsimpleButton_Click(object sender, EventArgs e)
        {
            // CancelPopup closes the popup without accepting it; the Closed handler still runs and
            // reselects the list from the edit value.
            DaysOfMonthPopupContainerEdit.CancelPopup();
        } // end CancelarPopupsimpleButton_Click

        /// <summary>
        /// Controla la visibilidad del control "TimetimeEdit"
        /// </summary>
        private void TimeEditcheckEdit_CheckedChanged(object sender, EventArgs e)
        {
            // The time item is disabled by default and enabled only while "Modificar" is checked,
            // so the default execution time from ShowControls is kept unless the user chooses to
            // edit it.
            TimelayoutControlItem.Enabled = false;
            if (TimeEditcheckEdit.Checked)
            {
                TimelayoutControlItem.Enabled = true;
            }
        } // end TimeEditcheckEdit_CheckedChanged
        #endregion

        #region Métodos y deléganos asíncronos.

        /// <summary>
        /// Método para ir actualizando la ventana de espera.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            // Every worker method talks to the form only through these step names, so a new step
            // needs a case here, and an unknown name falls to the default and does nothing.
            switch (e.Response.StepCustom)
            {
                case "SHOW_LOADING":
                    // The splash's caption and description are set before Show, so repeated
                    // SHOW_LOADING steps during a save only change the text shown.
                    loadingSplash.SetCaption(e.Response.MssgGral);
                    loadingSplash.SetDescription(e.Response.MssgDet);
                    loadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
                    break;
                case "HIDE_LOADING":
                    loadingSplash.Hide();
                    break;
                case "ENABLEDCTRS":
                    // Llamada al método responsable de bloquear los controles del formulario mientras
                    // se realiza el envió de las solicitudes de descarga.
                    EnabledCtrs(e.Response.BoolValue);
                    break;
                case "LOAD_DOCUMENTSTYPE": // Tipo de documentos para descargar.
                    // Items are appended and never cleared, so the document list is filled once
                    // per LoadData; DocumentTypeInfo is later found again by this Name text.
                    foreach (CLS_DocumentType_Info item in (List<CLS_DocumentType_Info>)e.Response.Obj)
                    {
                        DocumentComboBoxEdit.Properties.Items.Add(item.Name);
                    } // end for
                    break;
                case "LOAD_PROJECTS": // Companías disponibles.
                    List<Project> ListProjectSource = (List<Project>)e.Response.Obj;
                    // Projects are added with their Id as the item value, which is why GetData and
                    // VerifyNewDownloadSPDocuments can cast checked values to int.
                    CompanyComboBoxEdit.Properties.Items.Clear();
                    foreach (Project proj in ListProjectSource)
                    {
                        CompanyComboBoxEdit.Properties.Items.Add(proj.Id, proj.Name);
                    }
                    break;
                case "CLEARCONTROLS":
                    // Llamada al método de limpieza del formulario.
                    if (e.Response.BoolValue)
                    {
                        // Limpia solo los controles del formulario.
                        ClearControls();

                        // Return and break end this handler the same way here.
                        return;
                    }
                    // Limpiar los parámetros de la solicitud de descarga.
                    ctrl_DownloadCenterTemplateFields1.CleanControls();
                    break;
                case "SHOW_SAVE":
                    // Muestra mensaje cuando la solicitud se guarda exitosamente.
                    if (e.Response.BoolValue)
                    {
                        MessageBox.Show("Solicitud de descarga agendada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                        return;
                    }

                    MessageBox.Show("Solicitud de descarga iniciada", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    break;
                case "SHOW_LAYOUTSCONTROL":
                    // Reapplies ShowControls for the current document key, so DocumentTypeInfo
                    // must already be set when this step is fired.
                    ShowControls(DocumentTypeInfo.DocumentKey);
                    break;
                case "ERROR":
                    // Muestra el mensaje de error cuando el proceso de guardado falla.
                    MessageBox.Show(e.Response.MssgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    break;
                default: // Terminar proceso.
                    break;
            } // End switch
        } // end CallBack_GralCallBack
        #endregion

        #region Métodos auxiliares.
        /// <summary>
        /// Llamada a la función que verificar los campos del formulario para no cometer errores en el guardado
        /// de la información.
        /// </summary>
        private bool FormIsValid()
        {
            try
            {
                // The index test runs first, so DocumentTypeInfo is only read once a document is
                // selected, which means SelectedDocumentType has already set it.
                if (DocumentComboBoxEdit.SelectedIndex <= -1 || string.IsNullOrWhiteSpace(DocumentTypeInfo.DocumentKey))
                {
                    DocumentComboBoxEdit.Focus();
                    throw new Exception("Seleccione el tipo de documento.");
                }

                if (DownloadTypeComboBoxEdit.SelectedIndex <= -1)
                {
                    DownloadTypeComboBoxEdit.Focus();
                    throw new Exception("Debe seleccionar el tipo de descarga.");
                }

                // The text of the checked combo is empty only when no project is checked.
                if (String.IsNullOrWhiteSpace(CompanyComboBoxEdit.Text))
                {
                    CompanyComboBoxEdit.Focus();
                    throw new Exception("Seleccione la(s) empresa(s).");
                }

                return true;
            }
            catch (Exception error)
            {
                // Rethrows with the method name as prefix, and the save handler shows the combined
                // message; unlike the schedule validator, this method never returns false.
                throw new Exception("FormIsValid: " + error.Message);
            } // end catch
        } // end FormIsValid

        /// <summary>
        /// Verifica si el formulario es válido.
        /// </summary>
        private bool FormIsValidParametersTask()
        {
            try
            {
                // Relies on radioGroup1 having a selection, which the download-type handler
                // guarantees by selecting the first option when recurring mode is chosen.
                if ((ePeriodicidad)radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value == ePeriodicidad.Semanal && WeekDayscheckedComboBoxEdit.Properties.Items.GetCheckedValues().Count <= 0)
                {
                    WeekDayscheckedComboBoxEdit.Focus();
                    throw new Exception("No ha seleccionado los días de la semana en los que se ejecutará la tarea.");
                }

                if ((ePeriodicidad)radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value == ePeriodicidad.Mensual)
                {
                    if (ReglasMensualescomboBoxEdit.SelectedIndex < 0)
                    {
                        ReglasMensualescomboBoxEdit.Focus();
                        throw new Exception("No ha seleccionado la regla de ejecución mensual.");
                    }

                    // Index 0 needs at least one selected day; any other rule needs a weekday from
                    // WeekOfDaycomboBoxEdit instead.
                    if (ReglasMensualescomboBoxEdit.SelectedIndex == 0)
                    {
                        if (DaysOfMonthlistBoxControl.SelectedItems.Count <= 0)
                        {
                            DaysOfMonthPopupContainerEdit.Focus();
                            throw new Exception("No ha seleccionado los días específicos en los que se ejecutará la tarea.");
                        }
                    }
                    else if (WeekOfDaycomboBoxEdit.SelectedIndex < 0)
                    {
                        WeekOfDaycomboBoxEdit.Focus();
                        throw new Exception("No ha seleccionado el día en que se ejecutará la tarea.");
                    }
                }

                return true;
            }
            catch (Exception error)
            {
                // Unlike FormIsValid, this method shows its own message and returns false, so the
                // caller only starts the worker when it gets true.
                MessageBox.Show(error.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);

                return false;
            }
        } // end FormIsValidParametersTask

        #region GetData(Método para recolectar la información de los controles).

        /// <summary>
        /// Evento para recolectar la información del documento programado.
        /// </summary>
        private void GetData()
        {
            //Clase información de la tarea programada.
            if (SchedulingDocumentInfo == null)
            {
                // The object is created only once and reused: SaveDocument sets it back to null
                // when it ends, while after a recurring save the same instance is overwritten
                // field by field on the next call.
                SchedulingDocumentInfo = new CLS_SchedulingDocument_Info();
            }

            // Now is only a first value; SaveRecurrentDocument replaces it with the scheduled date
            // and time.
            SchedulingDocumentInfo.ExecutionDate = DateTime.Now;
            SchedulingDocumentInfo.Automatic = DownloadTypeComboBoxEdit.Text.Equals("Recurrente");
            SchedulingDocumentInfo.Manual = DownloadTypeComboBoxEdit.Text.Equals("Única");
            // Automatic, Manual and ExecutionType all come from the same combo text, so they
            // always agree.
            SchedulingDocumentInfo.ExecutionType = DownloadTypeComboBoxEdit.Text.Equals("Recurrente") ? eExecutionType.RECURRENTE : eExecutionType.UNICA;
            SchedulingDocumentInfo.DocumentKey = DocumentTypeInfo.DocumentKey;
            SchedulingDocumentInfo.Status = eStatus.TOSTART;
            SchedulingDocumentInfo.Result = string.Empty;

            // Checked values are project Ids, as added by LOAD_PROJECTS.
            List<object> Projects = CompanyComboBoxEdit.Properties.Items.GetCheckedValues();
            ListSchedulingCompanies = new List<CLS_SchedulingCompanies_Info>();
            // Recorrido de los proyectos seleccionados.
            foreach (int iCompanyId in Projects)
            {
                // An Id with no matching permitted project is skipped, so the request covers only
                // projects the user still has in ProjectPermission.
                Project ProjectInfo = ProjectPermission.Projects.Find(x => x.Id == iCompanyId);
                if (ProjectInfo != null)
                {
                    CLS_SchedulingCompanies_Info SchedulingCompaniesInfo = new CLS_SchedulingCompanies_Info()
                    {
                        CompanyId = ProjectInfo.Id,
                        Company = ProjectInfo.Name,
                        Status = eStatus.TOSTART
                    };
                    // Each company's Rfc is read from that project's own ebook database, so
                    // GetData opens a connection per checked project on the UI thread.
                    CLS_CompaniaBAL CompaniaBAL = new CLS_CompaniaBAL()
                    {
                        ConnectionString = ProjectInfo.EbookConnectionString
                    };

                    CLS_CompaniaInfo CompaniaEbookInfo = CompaniaBAL.GetCompaniaInfo();
                    // Rfc is set only when a non-blank value is found; otherwise the company entry
                    // keeps whatever Rfc its constructor gives it.
                    if (CompaniaEbookInfo != null && !string.IsNullOrWhiteSpace(CompaniaEbookInfo.Rfc))
                        SchedulingCompaniesInfo.Rfc = CompaniaEbookInfo.Rfc;

                    ListSchedulingCompanies.Add(SchedulingCompaniesInfo);
                }
            } // end foreach

            // The company list is rebuilt on each call, so removed checks never carry over into
            // the next request.
            SchedulingDocumentInfo.Companies = ListSchedulingCompanies;
        } // end GetData
        #endregion

        #region ShowControls(Método para ocultar los controles del documento).
        /// <summary>
        /// Método para ocultar y mostrar los controles del formulario dependiendo del 
        /// documento.
        /// </summary>
        /// <param name="DocumentKey">Documento.</param>
        public void ShowControls(string DocumentKey)
        {
            try
            {
                // All parameter items are hidden first; a blank key returns with them hidden.
                ParametrosDescargaLabel.Visibility = LayoutVisibility.Never;
                IntervaloLayoutControlItem.Visibility = LayoutVisibility.Never;
                ReglaLayoutControlItem.Visibility = LayoutVisibility.Never;
                UnidadTiempoLayoutControlItem.Visibility = LayoutVisibility.Never;
                EstadoComprobanteLayoutControlItem.Visibility = LayoutVisibility.Never;
                TipoComprobanteLayoutControlItem.Visibility = LayoutVisibility.Never;
                if (string.IsNullOrWhiteSpace(DocumentKey))
                    return;

                // The key is parsed case-insensitively into eDocumentType; a key not in the enum
                // throws, which the catch reports in a message box, and a key with no case here
                // leaves the items hidden but still loads the defaults below.
                switch ((eDocumentType)Enum.Parse(typeof(eDocumentType), DocumentKey, true))
                {
                    case eDocumentType.CD_CFDI:
                    case eDocumentType.CD_CSDS:
                    case eDocumentType.CD_RETENCIONES:
                        ParametrosDescargaLabel.Visibility = LayoutVisibility.Always;
                        IntervaloLayoutControlItem.Visibility = LayoutVisibility.Always;
                        ReglaLayoutControlItem.Visibility = LayoutVisibility.Always;
                        UnidadTiempoLayoutControlItem.Visibility = LayoutVisibility.Always;
                        break;
                    // These three keys also show the voucher status and voucher type items in
                    // addition to the interval, rule and unit items.
                    case eDocumentType.CD_OPINION_CUMPLIMIENTO_32D:
                    case eDocumentType.CD_ACUSERECIBO:
                    case eDocumentType.CD_INVALID_CFDI:
                        ParametrosDescargaLabel.Visibility = LayoutVisibility.Always;
                        IntervaloLayoutControlItem.Visibility = LayoutVisibility.Always;
                        ReglaLayoutControlItem.Visibility = LayoutVisibility.Always;
                        UnidadTiempoLayoutControlItem.Visibility = LayoutVisibility.Always;
                        EstadoComprobanteLayoutControlItem.Visibility = LayoutVisibility.Always;
                        TipoComprobanteLayoutControlItem.Visibility = LayoutVisibility.Always;
                        break;
                }

                //Clase con los valores por defectos del documento a descargar.
                if (DocumentTypeInfo != null)
                {
                    // Defaults are looked up first for the daily periodicity and then by key
                    // alone; if neither exists the method returns and the controls keep their
                    // previous values.
                    CLS_DefaultDocumentTypeSchedules_Info DefaultDocumentTypeSchedulesInfo = DefaultDocumentTypeSchedules.GetEntityObjectByDocumentKeyAndPeriodicity(DocumentTypeInfo.DocumentKey, ePeriodicidad.Diario);
                    if (DefaultDocumentTypeSchedulesInfo == null)
                    {
                        DefaultDocumentTypeSchedulesInfo = DefaultDocumentTypeSchedules.GetEntityObjectByDocumentKey(DocumentTypeInfo.DocumentKey);
                        if (DefaultDocumentTypeSchedulesInfo == null)
                        {
                            return;
                        }
                    }

                    //Default Data for "UnidadTiempoComboBoxEdit", this control always has the first index selected by default.
                    UnidadTiempoComboBoxEdit.Properties.Items.Clear();
                    if (!String.IsNullOrWhiteSpace(DefaultDocumentTypeSchedulesInfo.DefaultData))
                    {
                        string[] DefaultDatas = DefaultDocumentTypeSchedulesInfo.DefaultData.Split('|');
                        if (DefaultDatas != null && DefaultDatas.Length > 0)
                        {
                            UnidadTiempoComboBoxEdit.Properties.Items.AddRange(DefaultDatas);
                        }
                    }
                    // Index 0 selects the designer's only rule; the Text assignment below then
                    // applies the stored default rule.
                    ReglaComboBoxEdit.SelectedIndex = 0;

                    TimetimeEdit.EditValue = DefaultDocumentTypeSchedulesInfo.DefaultExecutionTime;
                    IntervaloSpinEdit.EditValue = DefaultDocumentTypeSchedulesInfo.DefaultInterval;
                    ReglaComboBoxEdit.Text = DefaultDocumentTypeSchedulesInfo.DefaultRule;
                    UnidadTiempoComboBoxEdit.Text = DefaultDocumentTypeSchedulesInfo.DefaultUnitOfTime;
                    // The stored month rule is used directly as an index, so its enum values must
                    // follow the combo's order, with 0 for "Días específicos".
                    ReglasMensualescomboBoxEdit.SelectedIndex = (int)DefaultDocumentTypeSchedulesInfo.DefaultMonthRule;
                    // Index 0 of the weekday combo is the "Día" entry, so a stored day maps to its
                    // DayOfWeek value plus one: Monday (1) becomes index 2, "Lunes"; no stored day
                    // selects "Día".
                    WeekOfDaycomboBoxEdit.SelectedIndex = DefaultDocumentTypeSchedulesInfo.DefaultDaysOfWeek == null || DefaultDocumentTypeSchedulesInfo.DefaultDaysOfWeek.Length == 0 ? 0 : (int)DefaultDocumentTypeSchedulesInfo.DefaultDaysOfWeek[0] + 1;
                    if (DefaultDocumentTypeSchedulesInfo.DefaultPeriodicity == ePeriodicidad.InDefinido)
                    {
                        // An undefined default periodicity falls back to the first option, which
                        // the Load event mapped to daily.
                        radioGroup1.SelectedIndex = 0;
                    }
                } // end if
            }
            catch (Exception error)
            {
                MessageBox.Show(error.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            } // end catch
        } // end ShowControls
        #endregion


        #region GetDataScheduledTask(Método devolver información del documento que se guardara).
        /// <summary>
        /// Método para regresar la información de la tarea.
        /// </summary>
        private CLS_ScheduledTask_Info GetDataScheduledTask()
        {
            //Clase información de la tarea programada.
            if (ScheduledTaskInfo == null)
            {
                ScheduledTaskInfo = new CLS_ScheduledTask_Info();
            } // end if

            ScheduledTaskInfo.Date = DatedateEdit.DateTime;
            ScheduledTaskInfo.Time = TimetimeEdit.Time;
            // Frequency, occurrences, monitor time and retries are fixed values; the user can
            // change only the date, time, periodicity and rules.
            ScheduledTaskInfo.Frequency = 1;
            ScheduledTaskInfo.Ocurrences = 0;
            ScheduledTaskInfo.MonitorTime = 1;
            ScheduledTaskInfo.Retries = 3;
            ScheduledTaskInfo.RetryTime = 1;
            ScheduledTaskInfo.Periodicity = (ePeriodicidad)radioGroup1.Properties.Items[radioGroup1.SelectedIndex].Value;
            // The monthly rule is the combo index cast to the enum, which relies on the same order
            // that ShowControls assumes.
            ScheduledTaskInfo.MonthRule = (eReglasMensuales)ReglasMensualescomboBoxEdit.SelectedIndex;

            // MonthRule is assigned just above because GetSelectMonthlyWeekOfDay reads it from
            // ScheduledTaskInfo; monthly schedules take their weekday from the monthly combo and
            // the others take the checked weekdays.
            ScheduledTaskInfo.DaysOfWeek = ScheduledTaskInfo.Periodicity == ePeriodicidad.Mensual ? GetSelectMonthlyWeekOfDay() : GetSelectedDaysOfWeek();


            // Days of the month are stored only for a monthly schedule with the specific-days
            // rule; every other case stores an empty array.
            if (ScheduledTaskInfo.Periodicity != ePeriodicidad.Mensual || ScheduledTaskInfo.MonthRule != eReglasMensuales.DiasEspecificosNum)
            {
                ScheduledTaskInfo.DaysOfMonth = new int[0];
            }
            else
            {
                ScheduledTaskInfo.DaysOfMonth = GetSelectDaysOfMonth();
            }

            return ScheduledTaskInfo;
        } // end GetDataScheduledTask
        #endregion

        /// <summary>
        /// Guarda la solicitud de descarga recurrente.
        /// </summary>
        private void SaveRecurrentDocument()
        {
            // Saved decides in the finally whether the confirmation is shown, so an error never
            // produces both an error and a success message.
            bool Saved = false;
            try
            {
                // Deshabilitar controles.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ENABLEDCTRS",
                    BoolValue = false
                });

                // Mostrar mensaje de guardado
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Creando las solicitudes de descarga..."
                });

                //Clase con la configuración recurrente de la tarea.
                ScheduledTaskInfo = GetDataScheduledTask();
                // The execution date joins the date of DatedateEdit with the time of TimetimeEdit,
                // seconds included.
                SchedulingDocumentInfo.ExecutionDate = new DateTime(
              ScheduledTaskInfo.Date.Year,
              ScheduledTaskInfo.Date.Month,
              ScheduledTaskInfo.Date.Day,
              ScheduledTaskInfo.Time.Hour,
              ScheduledTaskInfo.Time.Minute,
              ScheduledTaskInfo.Time.Second);
                //Model values of the schedule recurrent, in case that the values were modified by the user.
                CLS_RecalculatedValuesScheduledDocuments_Info RecalculatedValuesScheduledDocumentsInfo = new CLS_RecalculatedValuesScheduledDocuments_Info()
                {
                    DefaultInterval = Convert.ToInt32(IntervaloSpinEdit.EditValue),
                    DefaultRule = ReglaComboBoxEdit.Text,
                    DefaultUnitOfTime = UnidadTiempoComboBoxEdit.Text,
                    DefaultExecutionTime = ScheduledTaskInfo.Time,
                    DefaultDaysOfMonth = ScheduledTaskInfo.DaysOfMonth,
                    DefaultDaysOfWeek = ScheduledTaskInfo.DaysOfWeek,
                    DefaultMonthRule = ScheduledTaskInfo.MonthRule,
                    DefaultPeriodicity = ScheduledTaskInfo.Periodicity
                };

                // Only metadata gets a ProcessAs derived from the recalculated values; other keys
                // keep the ProcessAs already on the object.
                if (SchedulingDocumentInfo.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase))
                {
                    SchedulingDocumentInfo.ProcessAs = StandardSchedulingDocument.GetEnumProcessAs(SchedulingDocumentInfo.DocumentKey, RecalculatedValuesScheduledDocumentsInfo);
                }

                StandardSchedulingDocument.SaveSchedulingDocumentRecurrente(SchedulingDocumentInfo, ScheduledTaskInfo, RecalculatedValuesScheduledDocumentsInfo);
                Saved = true;
                //CLEAR ALL CONTROLS
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "CLEARCONTROLS",
                    BoolValue = true
                });
            }
            catch (Exception error)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = error.Message
                });
            }
            finally
            {
                // Ocultar el mensaje de espera.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDE_LOADING"
                });

                // Habilitar los controles del formulario.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ENABLEDCTRS",
                    BoolValue = true
                });

                // Mostrar mensaje de guardado
                if (Saved)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOW_SAVE",
                        BoolValue = true
                    });
                }
            } // end try - catch - finally
        } // end SaveRecurrentDocument

        /// <summary>
        /// Guarda y envía la solicitud de descarga única.
        /// </summary>
        private void SaveDocument()
        {
            // As in the recurring save, Saved governs the confirmation shown from the finally.
            bool Saved = false;
            try
            {
                // Captured once so the complete-month test below measures against a single moment.
                DateTime Now = DateTime.Now;
                // Deshabilitar controles.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ENABLEDCTRS",
                    BoolValue = false
                });

                // Mostrar mensaje de guardado
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Creando las solicitudes de descarga..."
                });
                // ORDINARIA is the default and only the metadata auto-fill path replaces it.
                SchedulingDocumentInfo.ProcessAs = eProcessAs.ORDINARIA;
                
                // The date range comes from the template fields control for the current key; a
                // range left at DateTime.MinValue is rejected later by
                // VerifyNewDownloadSPDocuments.
                CLS_DownloadCenterTemplateFields_Info CLS_DownloadCenterTemplateFields_Info = ctrl_DownloadCenterTemplateFields1.GetDownloadCenterTemplateFields(DocumentTypeInfo.DocumentKey);
                DateTime initialDate = CLS_DownloadCenterTemplateFields_Info.FechaInicial;
                DateTime EndDate = CLS_DownloadCenterTemplateFields_Info.FechaFinal; 

                //Validación solo para metadatos
                bool VerifyBoolValidateDates = DocumentTypeInfo.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase);

                // The complete-month rule applies only to metadata. The auto-fill checkbox itself
                // is shown only for metadata, in SelectedDocumentType.
                if (VerifyBoolValidateDates && autoFilledCheckEdit.Checked)
                {
                    // The end date is inclusive up to 23:59:59, so one second is added before
                    // counting days: from the 1st at 00:00:00 to the 31st at 23:59:59 gives
                    // exactly 31 days.
                    int CustomDays = EndDate.AddSeconds(1).Subtract(initialDate).Days;
                    // The month length is taken from the start date's month, so a range that
                    // begins mid-month or crosses into the next month does not count as complete.
                    int MonthDays = DateTime.DaysInMonth(initialDate.Year, initialDate.Month);
                    // A full month counts as complete only if it also ends before the end of
                    // today, that is before today at 23:59:59. The current, unfinished month
                    // therefore always goes to REPASO_ESPECIAL.
                    bool IsCompleteMonth = CustomDays == MonthDays && EndDate < Now.Date.AddDays(1).AddSeconds(-1);
                    // A complete, finished month is processed as REPASO_MENSUAL; any partial
                    // range, or the current month, as REPASO_ESPECIAL.
                    SchedulingDocumentInfo.ProcessAs = IsCompleteMonth ? eProcessAs.REPASO_MENSUAL : eProcessAs.REPASO_ESPECIAL;
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Verificando rango de fechas solicitado..."
                });

                List<CLS_ProjectSolicitud_Info> ListProjectSolicitud = new List<CLS_ProjectSolicitud_Info>();
                // Fills one entry per month slice and checked project; it returns early and leaves
                // the list empty for keys other than CFDI and metadata.
                VerifyNewDownloadSPDocuments(ref ListProjectSolicitud, initialDate, EndDate);

                // For other keys the list is empty, so the closed-month handling is skipped here
                // and the send loop further down does not run.
                if (ListProjectSolicitud != null && ListProjectSolicitud.Count > 0)
                {
                    // Only CFDI entries can be closed, because for metadata
                    // VerifyNewDownloadSPDocuments never calls ValidaSolicitudProject and marks
                    // every entry open.
                    List<CLS_ProjectSolicitud_Info> ClosedMonthProject = ListProjectSolicitud.FindAll(x => x.isClosedMonth == true);

                    if (ClosedMonthProject != null && ClosedMonthProject.Any())
                    {
                        // The splash is hidden first so the question is not shown behind it.
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "HIDE_LOADING",
                        });

                        if (MessageBox.Show("Una o varias empresas tienen cerrado el mes con respecto al rango seleccionado, ¿Desea reabrir los meses solo para los proyectos que tienen cerrado el mes?", "información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "SHOW_LOADING",
                                MssgGral = "Espere un momento",
                                MssgDet = "Abriendo los meses cerrados del rango solicitado..."
                            });
                            // Calls OpenMonth for every closed entry and updates that entry's closed flag.
                            foreach (CLS_ProjectSolicitud_Info Item in ClosedMonthProject)
                            {
                                try
                                {
                                    // Each closed entry is reopened in its own project's ebook
                                    // database for the month of that entry's start date; the flag
                                    // then follows the result of OpenMonth.
                                    CLS_ImportIncidents_BAL ImportIncidentsBAL = new CLS_ImportIncidents_BAL(Item.project.EbookConnectionString);
                                    bool IsOpenMonth = ImportIncidentsBAL.OpenMonth(Item.startDate.Month, Item.startDate.Year, Item.project.Id);
                                    Item.isClosedMonth = !IsOpenMonth;
                                }
                                catch (Exception error)
                                {
                                    // A failure is reported and the entry stays closed, so the
                                    // next step removes it while the other entries continue.
                                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                                    {
                                        StepCustom = "ERROR",
                                        MssgError = string.Format("No se pudo reabrir el mes {0}/{1} de {2}: {3}", Item.startDate.Month, Item.startDate.Year, Item.project.Name, error.Message)
                                    });
                                }
                            }
                        }

                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "SHOW_LOADING",
                            MssgGral = "Espere un momento",
                            MssgDet = "Omitiendo solicitudes con estatus de mes cerrado..."
                        });

                        // Removes entries the user chose not to reopen as well as those that could
                        // not be reopened.
                        ListProjectSolicitud.RemoveAll(x => x.isClosedMonth == true);
                    }
                    // With nothing left, the method returns before saving; the finally still hides
                    // the splash, unlocks the form and resets SchedulingDocumentInfo, and no
                    // success message is shown.
                    if (ListProjectSolicitud == null || !ListProjectSolicitud.Any())
                    {
                        MessageBox.Show("Lo sentimos no se pudo generar la solicitud de descarga debido a que el rango de fechas solicitado no es válido o no cuenta con meses abiertos.", "información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return;
                    }
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Creando las solicitudes de descarga..."
                });

                // A one-time request starts at once, so the document and every company are saved
                // already in progress.
                SchedulingDocumentInfo.Status = eStatus.INPROGRESS;
                foreach (CLS_SchedulingCompanies_Info CompanyInfo in SchedulingDocumentInfo.Companies)
                {
                    CompanyInfo.StartDate = DateTime.Now;
                    CompanyInfo.Status = eStatus.INPROGRESS;
                }
                //Guadar solicitud de descarga.
                int SchedulingDocumentID = StandardSchedulingDocument.SaveSchedulingDocument(SchedulingDocumentInfo);
                SchedulingDocumentInfo.Id = SchedulingDocumentID;
                // Template fields are saved and requests sent only when the save returns a
                // positive Id; otherwise Saved stays false and no confirmation appears.
                if (SchedulingDocumentID > 0)
                {
                    if (CLS_DownloadCenterTemplateFields_Info != null)
                    {
                        // The template fields are linked to the saved document through its Id
                        // before they are stored.
                        CLS_DownloadCenterTemplateFields_Info.IdDocumentoProgramado = SchedulingDocumentID;
                        TemplateFieldsBall.Save(CLS_DownloadCenterTemplateFields_Info);
                    }
                    #region "Validación de meses cerrados y módulos necesarios"
                    List<Project> projectsToProcess = new List<Project>();
                    // Grouping by project collapses the month slices into a list of distinct
                    // projects for the web-scraping check.
                    ListProjectSolicitud?.GroupBy(x => x.project).ToList()?.ForEach(x => projectsToProcess.Add(x.Key));
                    List<CLS_ProcessRange_Info> ListProcessRange = new CLS_ProcessRange_BAL().IsPossibleByWebScraping(projectsToProcess, SchedulingDocumentID);

                    if (ListProjectSolicitud != null && ListProjectSolicitud.Count > 0)
                    {
                        // Each start date marks one month slice, so one request is sent per month
                        // for every project that still has that month open.
                        foreach (IGrouping<DateTime, CLS_ProjectSolicitud_Info> DateGroup in ListProjectSolicitud.GroupBy(x => x.startDate))
                        {
                            List<Project> Projects = new List<Project>();
                            DateGroup.ToList().ForEach(x => Projects.Add(x.project));
                            CLS_ProjectSolicitud_Info First = DateGroup.First();
                            // Metadata with auto-fill checked sends check requests; every other
                            // case sends ordinary requests with the process ranges and the
                            // metadata and central flags.
                            if (VerifyBoolValidateDates && autoFilledCheckEdit.Checked)
                                StandardSchedulingDocument.SendCheckRequests(Projects, SchedulingDocumentInfo, First.startDate, First.endDate);
                            else
                                StandardSchedulingDocument.SendRequest(Projects, ListProcessRange, SchedulingDocumentInfo, First.startDate, First.endDate, VerifyBoolValidateDates, ProjectPermission.ProjectConfig.IsCentral);
                        }
                    }
                    #endregion
                    // Set only after every month slice has been sent, so an exception during
                    // sending leaves Saved false.
                    Saved = true;
                    //CLEAR ALL CONTROLS
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "CLEARCONTROLS",
                        BoolValue = false
                    });
                }
            }
            catch (Exception error)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = error.Message
                });
            }
            finally
            {
                // Ocultar el mensaje de espera.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDE_LOADING"
                });

                // Habilitar los controles del formulario.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ENABLEDCTRS",
                    BoolValue = true
                });

                // Mostrar mensaje de guardado
                if (Saved)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOW_SAVE",
                        BoolValue = false
                    });
                } // end if Saved
                // Cleared after every one-time attempt, successful or not, so the next GetData
                // starts from a new document object.
                SchedulingDocumentInfo = null;
            } // end try - catch - finally
        } // end SaveDocument

        /// <summary>
        /// Limpia los controles de la periodicidad y de los parámetros de descarga.
        /// </summary>
        private void ClearControls()
        {
            try
            {
                // Clears the schedule and parameter editors only; the document, company and
                // download-type selectors keep their values.
                DaysOfMonthPopupContainerEdit.Text = String.Empty;
                DatedateEdit.EditValue = null;
                WeekDayscheckedComboBoxEdit.Text = String.Empty;
                WeekDayscheckedComboBoxEdit.RefreshEditValue();
                TimetimeEdit.EditValue = new DateTime(2000, 01, 01, 0, 0, 0);
                // Unchecking fires TimeEditcheckEdit_CheckedChanged, which disables the time
                // editor again.
                TimeEditcheckEdit.Checked = false;
                IntervaloSpinEdit.EditValue = 0;
                ReglaComboBoxEdit.SelectedIndex = -1;
                UnidadTiempoComboBoxEdit.SelectedIndex = -1;
                EstadoComprobanteComboBoxEdit.SelectedIndex = -1;
                TipoComprobanteRadioGroup.SelectedIndex = -1;
            }
            catch (Exception error)
            {
                throw new Exception("ClearControls: " + error.Message);
            }
        } // end ClearControls

        /// <summary>
        /// Carga los tipos de documentos y los proyectos disponibles.
        /// </summary>
        private void LoadData()
        {
            try
            {
                // Deshabilitar controles
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ENABLEDCTRS", BoolValue = false });

                // Mostrar mensaje de espera.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Cargando los tipos de documentos..."
                });

                // Tipo de documentos para descargar.
                ListDocuments = DocumentType.GetEntityObjects();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "LOAD_DOCUMENTSTYPE",
                    Obj = ListDocuments
                });

                // Cargar la configuración.
                new CLS_Configuration_BAL().LoadFromFile();

                // Mostrar mensaje de espera.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOW_LOADING", MssgGral = "Espere un momento", MssgDet = "Cargando Proyectos..." });

                // Proyectos
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "LOAD_PROJECTS",
                    Obj = ProjectPermission.Projects
                });
            }
            catch (Exception error)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = error.Message });
            }
            finally
            {
                // Ocultar mensaje de espera.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "HIDE_LOADING" });

                // Habilitar los controles del formulario.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ENABLEDCTRS", BoolValue = true });
            } // end try - catch - finally
        } // end LoadData

        /// <summary>
        /// Método para verificar si el rango de fechas es valido para descargar los documentos CFDI o Metadatos
        /// </summary>
        private void VerifyNewDownloadSPDocuments(ref List<Project> Projects, DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                // Only CFDI and metadata requests have their date range checked; every other key
                // returns with the list unchanged.
                if (!DocumentTypeInfo.DocumentKey.Equals("CD_CFDI", StringComparison.CurrentCultureIgnoreCase) && !DocumentTypeInfo.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase))
                {
                    return;
                }

                bool VerifyBoolValidateDates = DocumentTypeInfo.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase);

                // MinValue means the template fields gave no date, which is treated as a missing
                // range.
                if (FechaInicial == DateTime.MinValue || FechaFinal == DateTime.MinValue)
                {
                    throw new Exception("No se encontraron los controles del rango de fechas.");
                }

                List<int> CompaniesIds = new List<int>();
                foreach (int iCompanyId in CompanyComboBoxEdit.Properties.Items.GetCheckedValues())
                {
                    Project ProjectInfo = ProjectPermission.Projects.Find(x => x.Id == iCompanyId);
                    if (ProjectInfo != null)
                    {
                        // Metadata accepts every project; for CFDI a null from
                        // ValidaSolicitudProject marks the project as closed for the range, and
                        // its Id is set aside.
                        Project ValidateProjectRange = VerifyBoolValidateDates ? ProjectInfo : StandardSchedulingDocument.ValidaSolicitudProject(ProjectInfo, FechaInicial, FechaFinal);
                        if (ValidateProjectRange != null)
                        {
                            Projects.Add(ProjectInfo);
                        }
                        else
                        {
                            CompaniesIds.Add(iCompanyId);
                        }
                    }
                } // end foreach

                if (CompaniesIds != null && CompaniesIds.Count > 0)
                {
                    // Answering No returns without unchecking anything, while the accepted
                    // projects stay in the list passed by reference.
                    if (MessageBox.Show("Uno o varios proyectos tienen cerrado el año/mes seleccionado, ¿Desea enviar la solicitud solo para los proyectos que tienen abierto el año/mes?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) != DialogResult.Yes)
                    {
                        return;
                    }

                    foreach (int CompanyId in CompaniesIds)
                    {
                        // The item is found by its value, the project Id, and then unchecked so
                        // the closed project drops out of the selection.
                        int IndexProject = CompanyComboBoxEdit.Properties.Items.IndexOf(CompanyId);
                        CompanyComboBoxEdit.Properties.Items[IndexProject].CheckState = CheckState.Unchecked;
                    }
                } // end if
            }
            catch (Exception error)
            {
                // Rethrows with the method name as prefix, so the caller's catch reports where the
                // check failed.
                throw new Exception("VerifyNewDownloadSPDocuments: " + error.Message);
            } // end catch
        } // end VerifyNewDownloadSPDocuments

        private void VerifyNewDownloadSPDocuments(ref List<CLS_ProjectSolicitud_Info> projectSolicitud, DateTime startDate, DateTime endDate)
        {
            try
            {
                if (!DocumentTypeInfo.DocumentKey.Equals("CD_CFDI", StringComparison.CurrentCultureIgnoreCase) && !DocumentTypeInfo.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase))
                {
                    return;
                }

                bool VerifyBoolValidateDates = DocumentTypeInfo.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase);

                if (startDate == DateTime.MinValue || endDate == DateTime.MinValue)
                {
                    throw new Exception("No se encontraron los controles del rango de fechas.");
                }
                // Each element of the range is a list whose first and second items are the start
                // and end of one slice, so a range covering three months with two checked projects
                // yields six entries.
                var DateRange = StandardSchedulingDocument.GenerateDateRangeByMonth(startDate, endDate);
                foreach (List<DateTime> DateSplit in DateRange)
                {
                    var InitialDate = DateSplit[0];
                    var FinalDate = DateSplit[1];
                    foreach (int iCompanyId in CompanyComboBoxEdit.Properties.Items.GetCheckedValues())
                    {
                        Project ProjectInfo = ProjectPermission.Projects.Find(x => x.Id == iCompanyId);
                        if (ProjectInfo != null)
                        {
                            // A null result keeps the original project on the entry but flags it
                            // closed, so SaveDocument can offer to reopen that month.
                            Project ValidateProjectRange = VerifyBoolValidateDates ? ProjectInfo : StandardSchedulingDocument.ValidaSolicitudProject(ProjectInfo, InitialDate, FinalDate);
                            CLS_ProjectSolicitud_Info CLS_ProjectSolicitud_Info = new CLS_ProjectSolicitud_Info
                            {
                                project = ValidateProjectRange == null ? ProjectInfo : ValidateProjectRange,
                                startDate = InitialDate,
                                endDate = FinalDate,
                                isClosedMonth = false
                            };
                            if (ValidateProjectRange == null)
                                CLS_ProjectSolicitud_Info.isClosedMonth = true;

                            projectSolicitud.Add(CLS_ProjectSolicitud_Info);
                        }
                    } // end foreach
                }
            }
            catch (Exception error)
            {
                throw new Exception("VerifyDocumentCFDIOrMetadatos: " + error.Message);
            } // end catch
        } // end VerifyDocumentCFDIOrMetadatos

        /// <summary>
        /// Verifica si el proyecto cuenta con los módulos y configuración para realizar las descargas.
        /// </summary>
        /// <returns>Mensaje de los módulos catalogo de descargas.</returns>
        private string VerifyProject(Project ProjectInfo)
        {
            try
            {
                StringBuilder Notice = new StringBuilder();
                string Modules = string.Empty;

                // The required modules depend on DocumentTypeInfo, which is why the company
                // selection is cleared whenever the document type changes.
                List<CLS_RequiredModules_Info> ListRequiredModules = RequiredModules.GetEntityObjectByDocumentKey(DocumentTypeInfo.DocumentKey);
                if (ListRequiredModules != null && ListRequiredModules.Count > 0)
                {
                    CLS_SatelliteBAL Catalog = new CLS_SatelliteBAL();
                    List<CLS_SatelliteInfo> ListSatellites = Catalog.GetSatellites(ProjectInfo.EbookConnectionString); 

                    foreach (var iModule in ListRequiredModules)
                    {
                        // A project with no satellites at all lists every required module as
                        // missing.
                        if (ListSatellites == null || ListSatellites.Count <= 0)
                        {
                            Modules += string.IsNullOrWhiteSpace(Modules) ? iModule.ModuleName : ", " + iModule.ModuleName;
                            continue;
                        } // end if

                        // Verificar si el tipo de documento requiere de los procesos necesarios.
                        CLS_SatelliteInfo SatelliteInfo = ListSatellites.Find(x => x.ProgramCode.Equals(iModule.ModuleName, StringComparison.OrdinalIgnoreCase));
                        if (SatelliteInfo != null)
                        {
                            if (!VerifyProductLicense(SatelliteInfo))
                            {
                                // An expired module is both reported and listed as missing, and
                                // the loop goes on to the next required module.
                                Notice.AppendLine("La licencia del módulo " + SatelliteInfo.ProgramCode + " ha expirado." + Environment.NewLine);
                                Modules += string.IsNullOrWhiteSpace(Modules) ? iModule.ModuleName : ", " + iModule.ModuleName;
                                continue;
                            }

                            // The first required module that is present with a valid license
                            // accepts the project at once, discarding the notes gathered so far;
                            // any one of the modules is enough.
                            return string.Empty;
                        }
                        Modules += string.IsNullOrWhiteSpace(Modules) ? iModule.ModuleName : ", " + iModule.ModuleName;
                    } // end foreach
                }
                else
                {
                    // With no required modules configured the notice is not empty, so the project
                    // is rejected.
                    Notice.AppendLine("No se encontraron los recursos necesarios para la descarga.");
                } // end if - else

                if (!string.IsNullOrWhiteSpace(Modules))
                {
                    // The list of missing or expired modules is added last; an empty result means
                    // the project passed.
                    Notice.AppendLine("Para poder realizar esta descarga se requiere alguno de los siguientes módulos vigentes: " + Modules);
                }

                return Notice.ToString();
            }
            catch (Exception error)
            {
                // Rethrows the message only, so the caller's catch reports it under its own name.
                throw new Exception(error.Message);
            } // end catch
        } // end VerifyProject

        /// <summary>
        /// Verifica si la licencia del módulo está vigente.
        /// </summary>
        public bool VerifyProductLicense(CLS_SatelliteInfo satellite_info)
        {
            // A module without a program code is never considered licensed.
            if (string.IsNullOrWhiteSpace(satellite_info.ProgramCode))
            {
                return false;
            } // end if

            // Validar la fecha
            if (string.IsNullOrWhiteSpace(satellite_info.SerialKey))
            {
                // Without a serial key only the expiration date counts, and the module expires on
                // that day itself.
                if (DateTime.Now.Date >= satellite_info.ExpirationDate) // Vencido
                {
                    return false;
                }
                return true;
            }

            // Modules that have a serial key are checked through the license service instead of
            // the local date.
            CLS_LicenseServiceProxy LicenseProxy = new CLS_LicenseServiceProxy();
            LicenseProxy.LicenseServiceActive();
            string MssgError = LicenseProxy.VerifyLicenseExpiration(satellite_info.ProgramCode, satellite_info.SerialKey);
            bool LicenseEnabled = satellite_info.LicenseEnabled;
            // Only a service message containing "DESACTIVA" in any letter case makes the result
            // false; the initial value from satellite_info is replaced in both branches.
            if (!string.IsNullOrWhiteSpace(MssgError) && MssgError.ToUpper().Contains("DESACTIVA"))
            {
                LicenseEnabled = false;
            }
            else
            {
                LicenseEnabled = true;
            }

            return LicenseEnabled;
        } // end VerifyProductLicense
        #endregion

        #region Métodos de controles
        private void SelectedDocumentType()
        {
            try
            {
                // The auto-fill option is hidden first and shown again only for metadata in
                // one-time mode.
                autoFilledLayoutControlItem.Visibility = LayoutVisibility.Never;
                if (DocumentComboBoxEdit.SelectedIndex > -1)
                {
                    // Matching is by display name, so the names in ListDocuments must be unique
                    // for the right document type to be found.
                    DocumentTypeInfo = ListDocuments.Find(x => x.Name.Equals(DocumentComboBoxEdit.Text));
                    if (DocumentTypeInfo != null && !DownloadTypeComboBoxEdit.Text.Equals("Recurrente"))
                    {
                        // The missing-CFDI option is offered only for metadata.
                        if (DocumentTypeInfo.DocumentKey.Equals("CD_METADATOS", StringComparison.CurrentCultureIgnoreCase))
                        {
                            autoFilledLayoutControlItem.Visibility = LayoutVisibility.Always;
                        }

                        // The template fields control shows the inputs that belong to the selected
                        // key.
                        ctrl_DownloadCenterTemplateFields1.ShowCtrlsBydocumentKey(DocumentTypeInfo.DocumentKey);
                    }
                }
            }
            catch (Exception error)
            {
                throw new Exception("SelectedDocumentType: " + error.Message);
            }
        } // end SelectedDocumentType
        /// <summary>
        /// Habilitar o deshabilitar los controles del formulario.
        /// </summary>
        private void EnabledCtrs(bool value)
        {
            // Locks or unlocks only the four controls that start or shape a request.
            DSaveBarButtonItem.Enabled = value;
            DocumentComboBoxEdit.Enabled = value;
            DownloadTypeComboBoxEdit.Enabled = value;
            CompanyComboBoxEdit.Enabled = value;
        } // end EnabledCtrs

        /// <summary>
        /// Regresa los días de la semana seleccionados.
        /// </summary>
        private DayOfWeek[] GetSelectedDaysOfWeek()
        {
            var CheckedItems = WeekDayscheckedComboBoxEdit.Properties.Items.GetCheckedValues();
            List<DayOfWeek> SelectedDaysOfWeek = new List<DayOfWeek>();

            foreach (var item in CheckedItems)
            {
                // Checked values are the designer's 0 to 6, which match DayOfWeek from Sunday (0)
                // to Saturday (6).
                SelectedDaysOfWeek.Add((DayOfWeek)item);
            }

            return SelectedDaysOfWeek.ToArray();
        } // end GetSelectedDaysOfWeek

        //Get the list of items selected in multiselect control in string format.
        private string GetSelectDaysOfMonthAsString()
        {
            // Joins the sorted days with commas, the same format the Closed handler splits again.
            return string.Join(",", GetSelectDaysOfMonth().ToArray());
        } // end GetSelectDaysOfMonthAsString

        /// <summary>
        /// Regresa los días del mes seleccionados, ordenados.
        /// </summary>
        private int[] GetSelectDaysOfMonth()
        {
            // Items are strings converted to int; the list also contains "0" entries, which are
            // removed so they never become a day.
            List<int> SelectedDaysOfMonth = DaysOfMonthlistBoxControl.SelectedItems.Cast<object>().Select(x => Convert.ToInt32(x)).ToList();
            SelectedDaysOfMonth.RemoveAll(x => x == 0);
            return SelectedDaysOfMonth.OrderBy(x => x).ToArray();
        } // end GetSelectDaysOfMonth

        /// <summary>
        /// Selecciona en la lista los días del mes indicados.
        /// </summary>
        private void SetSelectDaysOfMonth(int[] DaysOfMonth)
        {
            try
            {
                // Creates the task object if none exists yet.
                if (ScheduledTaskInfo == null)
                {
                    ScheduledTaskInfo = new CLS_ScheduledTask_Info();
                } // end if

                // Clears the selection first so days not in the array are deselected; a null or
                // empty array leaves the list empty.
                DaysOfMonthlistBoxControl.UnSelectAll();

                if (DaysOfMonth == null || DaysOfMonth.Length == 0)
                {
                    return;
                }

                foreach (int day in DaysOfMonth)
                {
                    // Items are strings, so each day is found by its text; a day not in the list
                    // is skipped.
                    int index = DaysOfMonthlistBoxControl.Items.IndexOf(day.ToString());
                    if (index >= 0)
                    {
                        DaysOfMonthlistBoxControl.SetSelected(index, true);
                    }
                }
            }
            catch { }
        } // end SetSelectDaysOfMonth

        /// <summary>
        /// Regresa el día de la semana seleccionado para la regla mensual.
        /// </summary>
        private DayOfWeek[] GetSelectMonthlyWeekOfDay()
        {
            List<DayOfWeek> ToReturn = new List<DayOfWeek>();
            try
            {
                // A weekday is returned only when the monthly rule is not the specific-days rule
                // and a real day is chosen; index minus one reverses the "Día" offset, so index 2,
                // "Lunes", gives Monday.
                if (ScheduledTaskInfo.MonthRule != eReglasMensuales.DiasEspecificosNum && WeekOfDaycomboBoxEdit.SelectedIndex > 0)
                {
                    ToReturn.Add((DayOfWeek)(WeekOfDaycomboBoxEdit.SelectedIndex - 1));
                }
            }
            catch { }

            return ToReturn.ToArray();
        } // end GetSelectMonthlyWeekOfDay
        #endregion

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xSPP120010));
            DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem1 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem1 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem2 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip2 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem3 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem2 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem4 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.SuperToolTip superToolTip3 = new DevExpress.Utils.SuperToolTip();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem5 = new DevExpress.Utils.ToolTipTitleItem();
            DevExpress.Utils.ToolTipItem toolTipItem3 = new DevExpress.Utils.ToolTipItem();
            DevExpress.Utils.ToolTipTitleItem toolTipTitleItem6 = new DevExpress.Utils.ToolTipTitleItem();
            this.GeneralLayoutControl = new DevExpress.XtraLayout.LayoutControl();
            this.autoFilledCheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.ctrl_DownloadCenterTemplateFields1 = new SATProcessWinForm.Controls.Ctrl_DownloadCenterTemplateFields();
            this.EstadoComprobanteComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.TipoComprobanteRadioGroup = new DevExpress.XtraEditors.RadioGroup();
            this.UnidadTiempoComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.ReglaComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.IntervaloSpinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.DaysOfMonthPopupContainerControl = new DevExpress.XtraEditors.PopupContainerControl();
            this.CancelarPopupsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.AceptarPopupsimpleButton = new DevExpress.XtraEditors.SimpleButton();
            this.label1 = new System.Windows.Forms.Label();
            this.DaysOfMonthlistBoxControl = new DevExpress.XtraEditors.ListBoxControl();
            this.ReglasMensualescomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.DocumentComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.DownloadTypeComboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.CompanyComboBoxEdit = new DevExpress.XtraEditors.CheckedComboBoxEdit();
            this.TimetimeEdit = new DevExpress.XtraEditors.TimeEdit();
            this.DatedateEdit = new DevExpress.XtraEditors.DateEdit();
            this.WeekOfDaycomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.DaysOfMonthPopupContainerEdit = new DevExpress.XtraEditors.PopupContainerEdit();
            this.WeekDayscheckedComboBoxEdit = new DevExpress.XtraEditors.CheckedComboBoxEdit();
            this.radioGroup1 = new DevExpress.XtraEditors.RadioGroup();
            this.TimeEditcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.AutomaticParametersLayoutControlGroup = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.MonthRulelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.DaysOfMonthlayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.WeekOfDaylayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.DatelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.WeekdayslayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.TimelayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem5 = new DevExpress.XtraLayout.LayoutControlItem();
            this.IntervaloLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.ReglaLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.UnidadTiempoLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.ParametrosDescargaLabel = new DevExpress.XtraLayout.SimpleLabelItem();
            this.simpleSeparator1 = new DevExpress.XtraLayout.SimpleSeparator();
            this.TipoComprobanteLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.EstadoComprobanteLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem1 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.autoFilledLayoutControlItem = new DevExpress.XtraLayout.LayoutControlItem();
            this.label11 = new System.Windows.Forms.Label();
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.DSaveBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            this.DownloadsBarButtonItem = new DevExpress.XtraBars.BarButtonItem();
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralLayoutControl)).BeginInit();
            this.GeneralLayoutControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.autoFilledCheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoComprobanteComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteRadioGroup.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnidadTiempoComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReglaComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervaloSpinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthPopupContainerControl)).BeginInit();
            this.DaysOfMonthPopupContainerControl.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthlistBoxControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReglasMensualescomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DocumentComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DownloadTypeComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CompanyComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimetimeEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties.CalendarTimeProperties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekOfDaycomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthPopupContainerEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekDayscheckedComboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimeEditcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AutomaticParametersLayoutControlGroup)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthRulelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthlayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekOfDaylayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekdayslayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimelayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervaloLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReglaLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnidadTiempoLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParametrosDescargaLabel)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoComprobanteLayoutControlItem)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctrl_DownloadCenterTemplateFieldsLayoutCI)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.autoFilledLayoutControlItem)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.RibbonControl.ExpandCollapseItem,
            this.RibbonControl.SearchEditItem,
            this.DSaveBarButtonItem,
            this.DownloadsBarButtonItem});
            this.RibbonControl.MaxItemId = 13;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(590, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.GeneralLayoutControl);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(590, 390);
            // 
            // GeneralSmallImageCollection
            // 
            this.GeneralSmallImageCollection.ImageStream = ((DevExpress.Utils.ImageCollectionStreamer)(resources.GetObject("GeneralSmallImageCollection.ImageStream")));
            this.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png");
            this.GeneralSmallImageCollection.Images.SetKeyName(4, "1412975925_Revert.png");
            // 
            // GeneralLayoutControl
            // 
            this.GeneralLayoutControl.Controls.Add(this.autoFilledCheckEdit);
            this.GeneralLayoutControl.Controls.Add(this.ctrl_DownloadCenterTemplateFields1);
            this.GeneralLayoutControl.Controls.Add(this.EstadoComprobanteComboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.TipoComprobanteRadioGroup);
            this.GeneralLayoutControl.Controls.Add(this.UnidadTiempoComboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.ReglaComboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.IntervaloSpinEdit);
            this.GeneralLayoutControl.Controls.Add(this.DaysOfMonthPopupContainerControl);
            this.GeneralLayoutControl.Controls.Add(this.ReglasMensualescomboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.DocumentComboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.DownloadTypeComboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.CompanyComboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.TimetimeEdit);
            this.GeneralLayoutControl.Controls.Add(this.DatedateEdit);
            this.GeneralLayoutControl.Controls.Add(this.WeekOfDaycomboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.DaysOfMonthPopupContainerEdit);
            this.GeneralLayoutControl.Controls.Add(this.WeekDayscheckedComboBoxEdit);
            this.GeneralLayoutControl.Controls.Add(this.radioGroup1);
            this.GeneralLayoutControl.Controls.Add(this.TimeEditcheckEdit);
            this.GeneralLayoutControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.GeneralLayoutControl.Location = new System.Drawing.Point(0, 0);
            this.GeneralLayoutControl.Name = "GeneralLayoutControl";
            this.GeneralLayoutControl.Root = this.Root;
            this.GeneralLayoutControl.Size = new System.Drawing.Size(590, 390);
            this.GeneralLayoutControl.TabIndex = 0;
            this.GeneralLayoutControl.Text = "layoutControl1";
            // 
            // autoFilledCheckEdit
            // 
            this.autoFilledCheckEdit.Location = new System.Drawing.Point(227, 60);
            this.autoFilledCheckEdit.MenuManager = this.RibbonControl;
            this.autoFilledCheckEdit.Name = "autoFilledCheckEdit";
            this.autoFilledCheckEdit.Properties.Caption = "Descargar CFDIs faltantes";
            this.autoFilledCheckEdit.Size = new System.Drawing.Size(149, 19);
            this.autoFilledCheckEdit.StyleController = this.GeneralLayoutControl;
            this.autoFilledCheckEdit.TabIndex = 43;
            // 
            // ctrl_DownloadCenterTemplateFields1
            // 
            this.ctrl_DownloadCenterTemplateFields1.documentKey = null;
            this.ctrl_DownloadCenterTemplateFields1.Location = new System.Drawing.Point(10, 82);
            this.ctrl_DownloadCenterTemplateFields1.Name = "ctrl_DownloadCenterTemplateFields1";
            this.ctrl_DownloadCenterTemplateFields1.Size = new System.Drawing.Size(368, 39);
            this.ctrl_DownloadCenterTemplateFields1.TabIndex = 42;
            this.ctrl_DownloadCenterTemplateFields1.Visible = false;
            // 
            // EstadoComprobanteComboBoxEdit
            // 
            this.EstadoComprobanteComboBoxEdit.Location = new System.Drawing.Point(140, 315);
            this.EstadoComprobanteComboBoxEdit.MenuManager = this.RibbonControl;
            this.EstadoComprobanteComboBoxEdit.Name = "EstadoComprobanteComboBoxEdit";
            this.EstadoComprobanteComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.EstadoComprobanteComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Cancelado",
            "Vigente"});
            this.EstadoComprobanteComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.EstadoComprobanteComboBoxEdit.Size = new System.Drawing.Size(435, 20);
            this.EstadoComprobanteComboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.EstadoComprobanteComboBoxEdit.TabIndex = 41;
            // 
            // TipoComprobanteRadioGroup
            // 
            this.TipoComprobanteRadioGroup.Location = new System.Drawing.Point(140, 339);
            this.TipoComprobanteRadioGroup.MenuManager = this.RibbonControl;
            this.TipoComprobanteRadioGroup.Name = "TipoComprobanteRadioGroup";
            this.TipoComprobanteRadioGroup.Properties.Columns = 3;
            this.TipoComprobanteRadioGroup.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem('I', "Ingreso"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem('E', "Egreso"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem('P', "Pago")});
            this.TipoComprobanteRadioGroup.Size = new System.Drawing.Size(435, 26);
            this.TipoComprobanteRadioGroup.StyleController = this.GeneralLayoutControl;
            this.TipoComprobanteRadioGroup.TabIndex = 40;
            // 
            // UnidadTiempoComboBoxEdit
            // 
            this.UnidadTiempoComboBoxEdit.Location = new System.Drawing.Point(422, 291);
            this.UnidadTiempoComboBoxEdit.MenuManager = this.RibbonControl;
            this.UnidadTiempoComboBoxEdit.Name = "UnidadTiempoComboBoxEdit";
            this.UnidadTiempoComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.UnidadTiempoComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.UnidadTiempoComboBoxEdit.Size = new System.Drawing.Size(153, 20);
            this.UnidadTiempoComboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.UnidadTiempoComboBoxEdit.TabIndex = 39;
            // 
            // ReglaComboBoxEdit
            // 
            this.ReglaComboBoxEdit.Location = new System.Drawing.Point(267, 291);
            this.ReglaComboBoxEdit.MenuManager = this.RibbonControl;
            this.ReglaComboBoxEdit.Name = "ReglaComboBoxEdit";
            this.ReglaComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ReglaComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Último(s)"});
            this.ReglaComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.ReglaComboBoxEdit.Size = new System.Drawing.Size(151, 20);
            this.ReglaComboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.ReglaComboBoxEdit.TabIndex = 38;
            // 
            // IntervaloSpinEdit
            // 
            this.IntervaloSpinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.IntervaloSpinEdit.Location = new System.Drawing.Point(140, 291);
            this.IntervaloSpinEdit.MenuManager = this.RibbonControl;
            this.IntervaloSpinEdit.Name = "IntervaloSpinEdit";
            this.IntervaloSpinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.IntervaloSpinEdit.Size = new System.Drawing.Size(123, 20);
            this.IntervaloSpinEdit.StyleController = this.GeneralLayoutControl;
            this.IntervaloSpinEdit.TabIndex = 37;
            // 
            // DaysOfMonthPopupContainerControl
            // 
            this.DaysOfMonthPopupContainerControl.Controls.Add(this.CancelarPopupsimpleButton);
            this.DaysOfMonthPopupContainerControl.Controls.Add(this.AceptarPopupsimpleButton);
            this.DaysOfMonthPopupContainerControl.Controls.Add(this.label1);
            this.DaysOfMonthPopupContainerControl.Controls.Add(this.DaysOfMonthlistBoxControl);
            this.DaysOfMonthPopupContainerControl.Location = new System.Drawing.Point(577, 134);
            this.DaysOfMonthPopupContainerControl.MaximumSize = new System.Drawing.Size(198, 135);
            this.DaysOfMonthPopupContainerControl.MinimumSize = new System.Drawing.Size(198, 135);
            this.DaysOfMonthPopupContainerControl.Name = "DaysOfMonthPopupContainerControl";
            this.DaysOfMonthPopupContainerControl.Size = new System.Drawing.Size(198, 135);
            this.DaysOfMonthPopupContainerControl.TabIndex = 35;
            // 
            // CancelarPopupsimpleButton
            // 
            this.CancelarPopupsimpleButton.Location = new System.Drawing.Point(116, 106);
            this.CancelarPopupsimpleButton.Name = "CancelarPopupsimpleButton";
            this.CancelarPopupsimpleButton.Size = new System.Drawing.Size(75, 23);
            this.CancelarPopupsimpleButton.TabIndex = 7;
            this.CancelarPopupsimpleButton.Text = "Cancelar";
            this.CancelarPopupsimpleButton.Click += new System.EventHandler(this.CancelarPopupsimpleButton_Click);
            // 
            // AceptarPopupsimpleButton
            // 
            this.AceptarPopupsimpleButton.Location = new System.Drawing.Point(35, 106);
            this.AceptarPopupsimpleButton.Name = "AceptarPopupsimpleButton";
            this.AceptarPopupsimpleButton.Size = new System.Drawing.Size(75, 23);
            this.AceptarPopupsimpleButton.TabIndex = 6;
            this.AceptarPopupsimpleButton.Text = "Aceptar";
            this.AceptarPopupsimpleButton.Click += new System.EventHandler(this.AceptarPopupsimpleButton_Click);
            // 
            // label1
            // 
            this.label1.BackColor = System.Drawing.Color.White;
            this.label1.Location = new System.Drawing.Point(85, 77);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(105, 21);
            this.label1.TabIndex = 5;
            // 
            // DaysOfMonthlistBoxControl
            // 
            this.DaysOfMonthlistBoxControl.ColumnWidth = 28;
            this.DaysOfMonthlistBoxControl.Dock = System.Windows.Forms.DockStyle.Top;
            this.DaysOfMonthlistBoxControl.Items.AddRange(new object[] {
            "1",
            "8",
            "15",
            "22",
            "29",
            "2",
            "9",
            "16",
            "23",
            "30",
            "3",
            "10",
            "17",
            "24",
            "31",
            "4",
            "11",
            "18",
            "25",
            "0",
            "5",
            "12",
            "19",
            "26",
            "0",
            "6",
            "13",
            "20",
            "27",
            "0",
            "7",
            "14",
            "21",
            "28"});
            this.DaysOfMonthlistBoxControl.Location = new System.Drawing.Point(0, 0);
            this.DaysOfMonthlistBoxControl.MultiColumn = true;
            this.DaysOfMonthlistBoxControl.Name = "DaysOfMonthlistBoxControl";
            this.DaysOfMonthlistBoxControl.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple;
            this.DaysOfMonthlistBoxControl.Size = new System.Drawing.Size(198, 100);
            this.DaysOfMonthlistBoxControl.TabIndex = 4;
            this.DaysOfMonthlistBoxControl.SelectedIndexChanged += new System.EventHandler(this.DaysOfMonthlistBoxControl_SelectedIndexChanged);
            // 
            // ReglasMensualescomboBoxEdit
            // 
            this.ReglasMensualescomboBoxEdit.Location = new System.Drawing.Point(140, 176);
            this.ReglasMensualescomboBoxEdit.Name = "ReglasMensualescomboBoxEdit";
            this.ReglasMensualescomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.ReglasMensualescomboBoxEdit.Properties.Items.AddRange(new object[] {
            "Días específicos",
            "Primer",
            "Segundo",
            "Tercer",
            "Cuarto",
            "Ultimo"});
            this.ReglasMensualescomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.ReglasMensualescomboBoxEdit.Size = new System.Drawing.Size(152, 20);
            this.ReglasMensualescomboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.ReglasMensualescomboBoxEdit.TabIndex = 30;
            this.ReglasMensualescomboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.ReglasMensualescomboBoxEdit_SelectedIndexChanged);
            // 
            // DocumentComboBoxEdit
            // 
            this.DocumentComboBoxEdit.Location = new System.Drawing.Point(137, 12);
            this.DocumentComboBoxEdit.MenuManager = this.RibbonControl;
            this.DocumentComboBoxEdit.Name = "DocumentComboBoxEdit";
            this.DocumentComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DocumentComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.DocumentComboBoxEdit.Size = new System.Drawing.Size(239, 20);
            this.DocumentComboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.DocumentComboBoxEdit.TabIndex = 4;
            this.DocumentComboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.DocumentTypeComboBoxEdit_SelectedIndexChanged);
            // 
            // DownloadTypeComboBoxEdit
            // 
            this.DownloadTypeComboBoxEdit.Location = new System.Drawing.Point(137, 60);
            this.DownloadTypeComboBoxEdit.MenuManager = this.RibbonControl;
            this.DownloadTypeComboBoxEdit.Name = "DownloadTypeComboBoxEdit";
            this.DownloadTypeComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DownloadTypeComboBoxEdit.Properties.Items.AddRange(new object[] {
            "Única",
            "Recurrente"});
            this.DownloadTypeComboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.DownloadTypeComboBoxEdit.Size = new System.Drawing.Size(86, 20);
            this.DownloadTypeComboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.DownloadTypeComboBoxEdit.TabIndex = 6;
            this.DownloadTypeComboBoxEdit.SelectedIndexChanged += new System.EventHandler(this.DownloadTypeComboBoxEdit_SelectedIndexChanged);
            // 
            // CompanyComboBoxEdit
            // 
            this.CompanyComboBoxEdit.Location = new System.Drawing.Point(137, 36);
            this.CompanyComboBoxEdit.MenuManager = this.RibbonControl;
            this.CompanyComboBoxEdit.Name = "CompanyComboBoxEdit";
            this.CompanyComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.CompanyComboBoxEdit.Size = new System.Drawing.Size(239, 20);
            this.CompanyComboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.CompanyComboBoxEdit.TabIndex = 5;
            this.CompanyComboBoxEdit.Popup += new System.EventHandler(this.CompanyComboBoxEdit_Popup);
            // 
            // TimetimeEdit
            // 
            this.TimetimeEdit.EditValue = new System.DateTime(2020, 1, 28, 0, 0, 0, 0);
            this.TimetimeEdit.Location = new System.Drawing.Point(140, 248);
            this.TimetimeEdit.Name = "TimetimeEdit";
            this.TimetimeEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.TimetimeEdit.Size = new System.Drawing.Size(358, 20);
            this.TimetimeEdit.StyleController = this.GeneralLayoutControl;
            toolTipTitleItem1.Text = "Hora de ejecución";
            toolTipItem1.LeftIndent = 6;
            toolTipItem1.Text = "Hora de ejecución de la tarea.";
            toolTipTitleItem2.LeftIndent = 6;
            toolTipTitleItem2.Text = "RalleNia";
            superToolTip1.Items.Add(toolTipTitleItem1);
            superToolTip1.Items.Add(toolTipItem1);
            superToolTip1.Items.Add(toolTipTitleItem2);
            this.TimetimeEdit.SuperTip = superToolTip1;
            this.TimetimeEdit.TabIndex = 6;
            // 
            // DatedateEdit
            // 
            this.DatedateEdit.EditValue = null;
            this.DatedateEdit.Location = new System.Drawing.Point(140, 200);
            this.DatedateEdit.Name = "DatedateEdit";
            this.DatedateEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DatedateEdit.Properties.CalendarTimeProperties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DatedateEdit.Size = new System.Drawing.Size(435, 20);
            this.DatedateEdit.StyleController = this.GeneralLayoutControl;
            toolTipTitleItem3.Text = "Fecha";
            toolTipItem2.LeftIndent = 6;
            toolTipItem2.Text = "Fecha de ejecución de la tarea.";
            toolTipTitleItem4.LeftIndent = 6;
            toolTipTitleItem4.Text = "RalleNia";
            superToolTip2.Items.Add(toolTipTitleItem3);
            superToolTip2.Items.Add(toolTipItem2);
            superToolTip2.Items.Add(toolTipTitleItem4);
            this.DatedateEdit.SuperTip = superToolTip2;
            this.DatedateEdit.TabIndex = 10;
            // 
            // WeekOfDaycomboBoxEdit
            // 
            this.WeekOfDaycomboBoxEdit.Location = new System.Drawing.Point(437, 176);
            this.WeekOfDaycomboBoxEdit.Name = "WeekOfDaycomboBoxEdit";
            this.WeekOfDaycomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.WeekOfDaycomboBoxEdit.Properties.DropDownRows = 8;
            this.WeekOfDaycomboBoxEdit.Properties.Items.AddRange(new object[] {
            "Día",
            "Domingo",
            "Lunes",
            "Martes",
            "Miércoles",
            "Jueves",
            "Viernes",
            "Sábado"});
            this.WeekOfDaycomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.WeekOfDaycomboBoxEdit.Size = new System.Drawing.Size(138, 20);
            this.WeekOfDaycomboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.WeekOfDaycomboBoxEdit.TabIndex = 31;
            // 
            // DaysOfMonthPopupContainerEdit
            // 
            this.DaysOfMonthPopupContainerEdit.EditValue = "";
            this.DaysOfMonthPopupContainerEdit.Location = new System.Drawing.Point(296, 176);
            this.DaysOfMonthPopupContainerEdit.Name = "DaysOfMonthPopupContainerEdit";
            this.DaysOfMonthPopupContainerEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.DaysOfMonthPopupContainerEdit.Properties.PopupControl = this.DaysOfMonthPopupContainerControl;
            this.DaysOfMonthPopupContainerEdit.Properties.PopupSizeable = false;
            this.DaysOfMonthPopupContainerEdit.Properties.ShowPopupCloseButton = false;
            this.DaysOfMonthPopupContainerEdit.Size = new System.Drawing.Size(137, 20);
            this.DaysOfMonthPopupContainerEdit.StyleController = this.GeneralLayoutControl;
            this.DaysOfMonthPopupContainerEdit.TabIndex = 33;
            this.DaysOfMonthPopupContainerEdit.Closed += new DevExpress.XtraEditors.Controls.ClosedEventHandler(this.DaysOfMonthPopupContainerEdit_Closed);
            // 
            // WeekDayscheckedComboBoxEdit
            // 
            this.WeekDayscheckedComboBoxEdit.EditValue = "";
            this.WeekDayscheckedComboBoxEdit.Location = new System.Drawing.Point(140, 224);
            this.WeekDayscheckedComboBoxEdit.Name = "WeekDayscheckedComboBoxEdit";
            this.WeekDayscheckedComboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.WeekDayscheckedComboBoxEdit.Properties.DropDownRows = 10;
            this.WeekDayscheckedComboBoxEdit.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.CheckedListBoxItem[] {
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem(0, "Domingo"),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem(1, "Lunes"),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem(2, "Martes"),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem(3, "Miércoles"),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem(4, "Jueves"),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem(5, "Viernes"),
            new DevExpress.XtraEditors.Controls.CheckedListBoxItem(6, "Sábado")});
            this.WeekDayscheckedComboBoxEdit.Size = new System.Drawing.Size(435, 20);
            this.WeekDayscheckedComboBoxEdit.StyleController = this.GeneralLayoutControl;
            this.WeekDayscheckedComboBoxEdit.TabIndex = 34;
            // 
            // radioGroup1
            // 
            this.radioGroup1.Location = new System.Drawing.Point(15, 144);
            this.radioGroup1.Name = "radioGroup1";
            this.radioGroup1.Properties.Columns = 3;
            this.radioGroup1.Properties.Items.AddRange(new DevExpress.XtraEditors.Controls.RadioGroupItem[] {
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Diaria"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Semanal"),
            new DevExpress.XtraEditors.Controls.RadioGroupItem(null, "Mensual")});
            this.radioGroup1.Size = new System.Drawing.Size(560, 28);
            this.radioGroup1.StyleController = this.GeneralLayoutControl;
            toolTipTitleItem5.Text = "Periodicidad";
            toolTipItem3.LeftIndent = 6;
            toolTipItem3.Text = "Periodicidad de ejecución de las tareas.";
            toolTipTitleItem6.LeftIndent = 6;
            toolTipTitleItem6.Text = "RalleNia";
            superToolTip3.Items.Add(toolTipTitleItem5);
            superToolTip3.Items.Add(toolTipItem3);
            superToolTip3.Items.Add(toolTipTitleItem6);
            this.radioGroup1.SuperTip = superToolTip3;
            this.radioGroup1.TabIndex = 5;
            this.radioGroup1.SelectedIndexChanged += new System.EventHandler(this.radioGroup1_SelectedIndexChanged);
            // 
            // TimeEditcheckEdit
            // 
            this.TimeEditcheckEdit.Location = new System.Drawing.Point(502, 248);
            this.TimeEditcheckEdit.MenuManager = this.RibbonControl;
            this.TimeEditcheckEdit.Name = "TimeEditcheckEdit";
            this.TimeEditcheckEdit.Properties.Caption = "Modificar";
            this.TimeEditcheckEdit.Size = new System.Drawing.Size(73, 19);
            this.TimeEditcheckEdit.StyleController = this.GeneralLayoutControl;
            this.TimeEditcheckEdit.TabIndex = 36;
            this.TimeEditcheckEdit.CheckedChanged += new System.EventHandler(this.TimeEditcheckEdit_CheckedChanged);
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.AutomaticParametersLayoutControlGroup,
            this.emptySpaceItem1,
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI,
            this.layoutControlItem3,
            this.autoFilledLayoutControlItem});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(590, 390);
            this.Root.TextVisible = false;
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold;
            this.layoutControlItem1.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem1.AppearanceItemCaption.Options.UseTextOptions = true;
            this.layoutControlItem1.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.layoutControlItem1.Control = this.DocumentComboBoxEdit;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(368, 24);
            this.layoutControlItem1.Text = "Documento";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(122, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold;
            this.layoutControlItem2.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem2.AppearanceItemCaption.Options.UseTextOptions = true;
            this.layoutControlItem2.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.layoutControlItem2.Control = this.CompanyComboBoxEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(368, 24);
            this.layoutControlItem2.Text = "Empresa(s)";
            this.layoutControlItem2.TextSize = new System.Drawing.Size(122, 13);
            // 
            // AutomaticParametersLayoutControlGroup
            // 
            this.AutomaticParametersLayoutControlGroup.CustomizationFormText = "Periodicidad";
            this.AutomaticParametersLayoutControlGroup.ExpandButtonVisible = true;
            this.AutomaticParametersLayoutControlGroup.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem4,
            this.MonthRulelayoutControlItem,
            this.DaysOfMonthlayoutControlItem,
            this.WeekOfDaylayoutControlItem,
            this.DatelayoutControlItem,
            this.WeekdayslayoutControlItem,
            this.TimelayoutControlItem,
            this.layoutControlItem5,
            this.IntervaloLayoutControlItem,
            this.ReglaLayoutControlItem,
            this.UnidadTiempoLayoutControlItem,
            this.ParametrosDescargaLabel,
            this.simpleSeparator1,
            this.TipoComprobanteLayoutControlItem,
            this.emptySpaceItem3,
            this.EstadoComprobanteLayoutControlItem});
            this.AutomaticParametersLayoutControlGroup.Location = new System.Drawing.Point(0, 111);
            this.AutomaticParametersLayoutControlGroup.Name = "AutomaticParametersLayoutControlGroup";
            this.AutomaticParametersLayoutControlGroup.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.AutomaticParametersLayoutControlGroup.Size = new System.Drawing.Size(570, 259);
            this.AutomaticParametersLayoutControlGroup.Text = "Periodicidad";
            this.AutomaticParametersLayoutControlGroup.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.radioGroup1;
            this.layoutControlItem4.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.layoutControlItem4.CustomizationFormText = "layoutControlItem3";
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(564, 32);
            this.layoutControlItem4.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem4.Text = "layoutControlItem3";
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // MonthRulelayoutControlItem
            // 
            this.MonthRulelayoutControlItem.Control = this.ReglasMensualescomboBoxEdit;
            this.MonthRulelayoutControlItem.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.MonthRulelayoutControlItem.CustomizationFormText = "El/Los";
            this.MonthRulelayoutControlItem.Location = new System.Drawing.Point(0, 32);
            this.MonthRulelayoutControlItem.Name = "MonthRulelayoutControlItem";
            this.MonthRulelayoutControlItem.Size = new System.Drawing.Size(281, 24);
            this.MonthRulelayoutControlItem.Text = "El/Los";
            this.MonthRulelayoutControlItem.TextSize = new System.Drawing.Size(122, 13);
            this.MonthRulelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // DaysOfMonthlayoutControlItem
            // 
            this.DaysOfMonthlayoutControlItem.Control = this.DaysOfMonthPopupContainerEdit;
            this.DaysOfMonthlayoutControlItem.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.DaysOfMonthlayoutControlItem.CustomizationFormText = "Días";
            this.DaysOfMonthlayoutControlItem.Location = new System.Drawing.Point(281, 32);
            this.DaysOfMonthlayoutControlItem.Name = "DaysOfMonthlayoutControlItem";
            this.DaysOfMonthlayoutControlItem.Size = new System.Drawing.Size(141, 24);
            this.DaysOfMonthlayoutControlItem.Text = "Días";
            this.DaysOfMonthlayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.DaysOfMonthlayoutControlItem.TextVisible = false;
            // 
            // WeekOfDaylayoutControlItem
            // 
            this.WeekOfDaylayoutControlItem.Control = this.WeekOfDaycomboBoxEdit;
            this.WeekOfDaylayoutControlItem.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.WeekOfDaylayoutControlItem.CustomizationFormText = " ";
            this.WeekOfDaylayoutControlItem.Location = new System.Drawing.Point(422, 32);
            this.WeekOfDaylayoutControlItem.Name = "WeekOfDaylayoutControlItem";
            this.WeekOfDaylayoutControlItem.Size = new System.Drawing.Size(142, 24);
            this.WeekOfDaylayoutControlItem.Text = " ";
            this.WeekOfDaylayoutControlItem.TextLocation = DevExpress.Utils.Locations.Left;
            this.WeekOfDaylayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.WeekOfDaylayoutControlItem.TextVisible = false;
            this.WeekOfDaylayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // DatelayoutControlItem
            // 
            this.DatelayoutControlItem.Control = this.DatedateEdit;
            this.DatelayoutControlItem.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.DatelayoutControlItem.CustomizationFormText = "Fecha:";
            this.DatelayoutControlItem.Location = new System.Drawing.Point(0, 56);
            this.DatelayoutControlItem.Name = "DatelayoutControlItem";
            this.DatelayoutControlItem.Size = new System.Drawing.Size(564, 24);
            this.DatelayoutControlItem.Text = "Fecha:";
            this.DatelayoutControlItem.TextSize = new System.Drawing.Size(122, 13);
            this.DatelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // WeekdayslayoutControlItem
            // 
            this.WeekdayslayoutControlItem.Control = this.WeekDayscheckedComboBoxEdit;
            this.WeekdayslayoutControlItem.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.WeekdayslayoutControlItem.CustomizationFormText = "Días de la semana:";
            this.WeekdayslayoutControlItem.Location = new System.Drawing.Point(0, 80);
            this.WeekdayslayoutControlItem.Name = "WeekdayslayoutControlItem";
            this.WeekdayslayoutControlItem.Size = new System.Drawing.Size(564, 24);
            this.WeekdayslayoutControlItem.Text = "Días de la semana:";
            this.WeekdayslayoutControlItem.TextSize = new System.Drawing.Size(122, 13);
            // 
            // TimelayoutControlItem
            // 
            this.TimelayoutControlItem.Control = this.TimetimeEdit;
            this.TimelayoutControlItem.ControlAlignment = System.Drawing.ContentAlignment.TopLeft;
            this.TimelayoutControlItem.CustomizationFormText = "Hora de ejecución:";
            this.TimelayoutControlItem.Enabled = false;
            this.TimelayoutControlItem.Location = new System.Drawing.Point(0, 104);
            this.TimelayoutControlItem.Name = "TimelayoutControlItem";
            this.TimelayoutControlItem.Size = new System.Drawing.Size(487, 24);
            this.TimelayoutControlItem.Text = "Hora de ejecución:";
            this.TimelayoutControlItem.TextSize = new System.Drawing.Size(122, 13);
            this.TimelayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // layoutControlItem5
            // 
            this.layoutControlItem5.Control = this.TimeEditcheckEdit;
            this.layoutControlItem5.Location = new System.Drawing.Point(487, 104);
            this.layoutControlItem5.Name = "layoutControlItem5";
            this.layoutControlItem5.Size = new System.Drawing.Size(77, 24);
            this.layoutControlItem5.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem5.TextVisible = false;
            this.layoutControlItem5.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // IntervaloLayoutControlItem
            // 
            this.IntervaloLayoutControlItem.Control = this.IntervaloSpinEdit;
            this.IntervaloLayoutControlItem.Location = new System.Drawing.Point(0, 147);
            this.IntervaloLayoutControlItem.Name = "IntervaloLayoutControlItem";
            this.IntervaloLayoutControlItem.Size = new System.Drawing.Size(252, 24);
            this.IntervaloLayoutControlItem.Text = "El/Los";
            this.IntervaloLayoutControlItem.TextSize = new System.Drawing.Size(122, 13);
            // 
            // ReglaLayoutControlItem
            // 
            this.ReglaLayoutControlItem.Control = this.ReglaComboBoxEdit;
            this.ReglaLayoutControlItem.Location = new System.Drawing.Point(252, 147);
            this.ReglaLayoutControlItem.Name = "ReglaLayoutControlItem";
            this.ReglaLayoutControlItem.Size = new System.Drawing.Size(155, 24);
            this.ReglaLayoutControlItem.Text = " ";
            this.ReglaLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.ReglaLayoutControlItem.TextVisible = false;
            // 
            // UnidadTiempoLayoutControlItem
            // 
            this.UnidadTiempoLayoutControlItem.Control = this.UnidadTiempoComboBoxEdit;
            this.UnidadTiempoLayoutControlItem.Location = new System.Drawing.Point(407, 147);
            this.UnidadTiempoLayoutControlItem.Name = "UnidadTiempoLayoutControlItem";
            this.UnidadTiempoLayoutControlItem.Size = new System.Drawing.Size(157, 24);
            this.UnidadTiempoLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.UnidadTiempoLayoutControlItem.TextVisible = false;
            // 
            // ParametrosDescargaLabel
            // 
            this.ParametrosDescargaLabel.AllowHotTrack = false;
            this.ParametrosDescargaLabel.Location = new System.Drawing.Point(0, 130);
            this.ParametrosDescargaLabel.Name = "ParametrosDescargaLabel";
            this.ParametrosDescargaLabel.Size = new System.Drawing.Size(564, 17);
            this.ParametrosDescargaLabel.Text = "Parámetros de descarga";
            this.ParametrosDescargaLabel.TextSize = new System.Drawing.Size(122, 13);
            // 
            // simpleSeparator1
            // 
            this.simpleSeparator1.AllowHotTrack = false;
            this.simpleSeparator1.Location = new System.Drawing.Point(0, 128);
            this.simpleSeparator1.Name = "simpleSeparator1";
            this.simpleSeparator1.Size = new System.Drawing.Size(564, 2);
            // 
            // TipoComprobanteLayoutControlItem
            // 
            this.TipoComprobanteLayoutControlItem.Control = this.TipoComprobanteRadioGroup;
            this.TipoComprobanteLayoutControlItem.Location = new System.Drawing.Point(0, 195);
            this.TipoComprobanteLayoutControlItem.Name = "TipoComprobanteLayoutControlItem";
            this.TipoComprobanteLayoutControlItem.Size = new System.Drawing.Size(564, 30);
            this.TipoComprobanteLayoutControlItem.Text = "Tipo de comprobante:";
            this.TipoComprobanteLayoutControlItem.TextSize = new System.Drawing.Size(122, 13);
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.AllowHotTrack = false;
            this.emptySpaceItem3.Location = new System.Drawing.Point(0, 225);
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Size = new System.Drawing.Size(564, 10);
            this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // EstadoComprobanteLayoutControlItem
            // 
            this.EstadoComprobanteLayoutControlItem.Control = this.EstadoComprobanteComboBoxEdit;
            this.EstadoComprobanteLayoutControlItem.Location = new System.Drawing.Point(0, 171);
            this.EstadoComprobanteLayoutControlItem.Name = "EstadoComprobanteLayoutControlItem";
            this.EstadoComprobanteLayoutControlItem.Size = new System.Drawing.Size(564, 24);
            this.EstadoComprobanteLayoutControlItem.Text = "Estado del Comprobante:";
            this.EstadoComprobanteLayoutControlItem.TextSize = new System.Drawing.Size(122, 13);
            // 
            // emptySpaceItem1
            // 
            this.emptySpaceItem1.AllowHotTrack = false;
            this.emptySpaceItem1.Location = new System.Drawing.Point(368, 0);
            this.emptySpaceItem1.Name = "emptySpaceItem1";
            this.emptySpaceItem1.Size = new System.Drawing.Size(202, 111);
            this.emptySpaceItem1.TextSize = new System.Drawing.Size(0, 0);
            // 
            // ctrl_DownloadCenterTemplateFieldsLayoutCI
            // 
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI.Control = this.ctrl_DownloadCenterTemplateFields1;
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI.Location = new System.Drawing.Point(0, 72);
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI.Name = "ctrl_DownloadCenterTemplateFieldsLayoutCI";
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI.Padding = new DevExpress.XtraLayout.Utils.Padding(0, 0, 0, 0);
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI.Size = new System.Drawing.Size(368, 39);
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI.TextSize = new System.Drawing.Size(0, 0);
            this.ctrl_DownloadCenterTemplateFieldsLayoutCI.TextVisible = false;
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.AppearanceItemCaption.FontStyleDelta = System.Drawing.FontStyle.Bold;
            this.layoutControlItem3.AppearanceItemCaption.Options.UseFont = true;
            this.layoutControlItem3.AppearanceItemCaption.Options.UseTextOptions = true;
            this.layoutControlItem3.AppearanceItemCaption.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far;
            this.layoutControlItem3.Control = this.DownloadTypeComboBoxEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(215, 24);
            this.layoutControlItem3.Text = " Tipo de descarga";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(122, 13);
            // 
            // autoFilledLayoutControlItem
            // 
            this.autoFilledLayoutControlItem.Control = this.autoFilledCheckEdit;
            this.autoFilledLayoutControlItem.Location = new System.Drawing.Point(215, 48);
            this.autoFilledLayoutControlItem.Name = "autoFilledLayoutControlItem";
            this.autoFilledLayoutControlItem.Size = new System.Drawing.Size(153, 24);
            this.autoFilledLayoutControlItem.TextSize = new System.Drawing.Size(0, 0);
            this.autoFilledLayoutControlItem.TextVisible = false;
            this.autoFilledLayoutControlItem.Visibility = DevExpress.XtraLayout.Utils.LayoutVisibility.Never;
            // 
            // label11
            // 
            this.label11.BackColor = System.Drawing.Color.White;
            this.label11.Location = new System.Drawing.Point(85, 77);
            this.label11.Name = "label11";
            this.label11.Size = new System.Drawing.Size(105, 21);
            this.label11.TabIndex = 5;
            // 
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup1});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "Inicio";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.DSaveBarButtonItem);
            this.ribbonPageGroup1.ItemLinks.Add(this.DownloadsBarButtonItem);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "Opciones";
            // 
            // DSaveBarButtonItem
            // 
            this.DSaveBarButtonItem.Caption = "Descargar";
            this.DSaveBarButtonItem.Id = 10;
            this.DSaveBarButtonItem.ImageOptions.ImageUri.Uri = "pdf%20viewer/next";
            this.DSaveBarButtonItem.Name = "DSaveBarButtonItem";
            this.DSaveBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DSaveBarButtonItem_ItemClick);
            // 
            // DownloadsBarButtonItem
            // 
            this.DownloadsBarButtonItem.Caption = "Monitor de descargas";
            this.DownloadsBarButtonItem.Id = 12;
            this.DownloadsBarButtonItem.ImageOptions.SvgImage = ((DevExpress.Utils.Svg.SvgImage)(resources.GetObject("DownloadsBarButtonItem.ImageOptions.SvgImage")));
            this.DownloadsBarButtonItem.Name = "DownloadsBarButtonItem";
            this.DownloadsBarButtonItem.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.DownloadsBarButtonItem_ItemClick);
            // 
            // xSPP120010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(590, 551);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xSPP120010.IconOptions.Icon")));
            this.Name = "xSPP120010";
            this.Text = "Solicitud de descarga";
            this.Load += new System.EventHandler(this.xSPP120010_Load);
            this.Shown += new System.EventHandler(this.xSPP120010_Shown);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralLayoutControl)).EndInit();
            this.GeneralLayoutControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.autoFilledCheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoComprobanteComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteRadioGroup.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnidadTiempoComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReglaComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervaloSpinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthPopupContainerControl)).EndInit();
            this.DaysOfMonthPopupContainerControl.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthlistBoxControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReglasMensualescomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DocumentComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DownloadTypeComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CompanyComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimetimeEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties.CalendarTimeProperties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatedateEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekOfDaycomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthPopupContainerEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekDayscheckedComboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.radioGroup1.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimeEditcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AutomaticParametersLayoutControlGroup)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MonthRulelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DaysOfMonthlayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekOfDaylayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DatelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.WeekdayslayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TimelayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IntervaloLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ReglaLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.UnidadTiempoLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ParametrosDescargaLabel)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.simpleSeparator1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.TipoComprobanteLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.EstadoComprobanteLayoutControlItem)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ctrl_DownloadCenterTemplateFieldsLayoutCI)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.autoFilledLayoutControlItem)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion

        #region Propiedades del sistema

        /// <summary>
        /// When checked for a one-time metadata request, SaveDocument sends check requests and
        /// chooses between REPASO_MENSUAL and REPASO_ESPECIAL.
        /// </summary>
        private CheckEdit autoFilledCheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem autoFilledLayoutControlItem;

        private DevExpress.XtraLayout.LayoutControl GeneralLayoutControl;
        private DevExpress.XtraEditors.ComboBoxEdit DocumentComboBoxEdit;
        private DevExpress.XtraEditors.ComboBoxEdit DownloadTypeComboBoxEdit;
        private LayoutControlGroup Root;
        private LayoutControlItem layoutControlItem1;
        private LayoutControlItem layoutControlItem2;
        private LayoutControlItem layoutControlItem3;
        private BarButtonItem DSaveBarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;


        /// <summary>
        /// Item values are project Ids; its popup's inner checked list is what
        /// CompanyComboBoxEdit_Popup hooks for module checks.
        /// </summary>
        private DevExpress.XtraEditors.CheckedComboBoxEdit CompanyComboBoxEdit;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private TimeEdit TimetimeEdit;
        private DateEdit DatedateEdit;
        private ComboBoxEdit ReglasMensualescomboBoxEdit;
        /// <summary>
        /// Index 0 is the "Día" entry, so weekdays sit at DayOfWeek value plus one.
        /// </summary>
        private ComboBoxEdit WeekOfDaycomboBoxEdit;
        private PopupContainerEdit DaysOfMonthPopupContainerEdit;
        private Label label11;

        private CheckedComboBoxEdit WeekDayscheckedComboBoxEdit;
        /// <summary>
        /// Item values start null and are set to the ePeriodicidad values in the Load event.
        /// </summary>
        private RadioGroup radioGroup1;
        private LayoutControlGroup AutomaticParametersLayoutControlGroup;
        private LayoutControlItem TimelayoutControlItem;
        private LayoutControlItem DatelayoutControlItem;
        private LayoutControlItem MonthRulelayoutControlItem;
        private LayoutControlItem WeekOfDaylayoutControlItem;
        private LayoutControlItem DaysOfMonthlayoutControlItem;
        private LayoutControlItem WeekdayslayoutControlItem;
        private LayoutControlItem layoutControlItem4;
        private PopupContainerControl DaysOfMonthPopupContainerControl;
        private SimpleButton CancelarPopupsimpleButton;
        private SimpleButton AceptarPopupsimpleButton;
        private Label label1;
        /// <summary>
        /// Holds the day numbers as strings, including "0" entries that GetSelectDaysOfMonth drops.
        /// </summary>
        private ListBoxControl DaysOfMonthlistBoxControl;
        private EmptySpaceItem emptySpaceItem3;
        private CheckEdit TimeEditcheckEdit;
        private LayoutControlItem layoutControlItem5;
        private BarButtonItem DownloadsBarButtonItem;
        private ComboBoxEdit UnidadTiempoComboBoxEdit;
        private ComboBoxEdit ReglaComboBoxEdit;
        private SpinEdit IntervaloSpinEdit;
        private LayoutControlItem IntervaloLayoutControlItem;
        private LayoutControlItem ReglaLayoutControlItem;
        private LayoutControlItem UnidadTiempoLayoutControlItem;
        private DevExpress.XtraLayout.SimpleLabelItem ParametrosDescargaLabel;
        private DevExpress.XtraLayout.SimpleSeparator simpleSeparator1;
        private RadioGroup TipoComprobanteRadioGroup;
        private DevExpress.XtraLayout.LayoutControlItem TipoComprobanteLayoutControlItem;

        private ComboBoxEdit EstadoComprobanteComboBoxEdit;
        private DevExpress.XtraLayout.LayoutControlItem EstadoComprobanteLayoutControlItem;
        /// <summary>
        /// Supplies the date range and the template fields of a one-time request for the current
        /// document key.
        /// </summary>
        private SATProcessWinForm.Controls.Ctrl_DownloadCenterTemplateFields ctrl_DownloadCenterTemplateFields1;
        private DevExpress.XtraLayout.LayoutControlItem ctrl_DownloadCenterTemplateFieldsLayoutCI;
        #endregion
    } // end Class xSPP120010
} // end Namespace SATProcessWinForm.Forms.DownloadCenter
