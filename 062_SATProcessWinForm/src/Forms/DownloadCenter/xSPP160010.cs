/*
 * Shows the log rows for one scheduling document in a grid grouped by company. Load resolves the
 * user's project permissions and creates the callback object and the loading splash; Shown then
 * hands LoadData to that callback inside a new Thread. LoadData builds a DataTable whose column
 * names match the grid's FieldName values, fills it from a central log or from each company's
 * database depending on DocumentKey, and reports each stage through FireEvent.
 * CallBack_GralCallBack switches on the step name to drive the splash, column visibility, grid
 * binding and error messages, so Load must have run before Shown and the three properties must be
 * set before the form is shown.
 */
using DevExpress.Utils;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.WinForms;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer.DownloadCenter;
using SATProcessCore.BusinessLayer.DownloadCenter.Interfaces;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.DataLayer.Permissions;
using SATProcessCore.EntityObjects.DownloadCenter;
using SATProcessCore.EntityObjects.Permissions;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using SATProcessCore.BusinessLayer.DownloadCenter.DocumentsTypes;

namespace SATProcessWinForm.Forms.DownloadCenter
{
    public partial class xSPP160010 : eBookGeneralRibbonForm
    {
        #region VARIABLES
        /// <summary>
        /// Created in Load and used by Shown and every LoadData step; if Load fails before it is
        /// assigned, it stays null.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        private CTRL_LoadingSplash loadingSplash;
        private CLS_BookInfo BookInfo;
        /// <summary>
        /// A value set by the caller before Load is kept; only a null value is fetched from the
        /// permission service by the current user's initials.
        /// </summary>
        public ProjectPermission ProjectPermission;
        /// <summary>
        /// Reassigned on every LoadData run from the central connection string.
        /// </summary>
        private ISchedulingCompanies SchedulingCompanies;
        #endregion //VARIABLES

        #region PROPIEDADES
        /// <summary>
        /// Passed to the company query and to every log query, so it selects whose log rows are
        /// shown.
        /// </summary>
        public int SchedulingDocumentId { get; set; }
        /// <summary>
        /// CD_METADATOS and CD_CFDI read the central request log with Request/StartDate/EndDate
        /// columns; CD_SITUACION_FISCAL and CD_OPINION_DE_CUMPLIMIENTO read each company's own
        /// database; CD_VISORES and any other key give an empty table.
        /// </summary>
        public string DocumentKey { get; set; }
        /// <summary>
        /// A value above zero keeps only that company; zero or less keeps all. The central
        /// request-log query takes only SchedulingDocumentId, so in that branch this filter only
        /// decides whether the no-companies error is raised.
        /// </summary>
        public int CompanyId { get; set; }
        #endregion //PROPIEDADES

        #region CONSTRUCTOR
        public xSPP160010()
        {
            InitializeComponent();
        }
        #endregion //CONSTRUCTOR

        #region EVENTOS
        private void xSPP160010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = this.Name;

                if (ProjectPermission == null)
                {
                    IPermissions permissions = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance(CLS_ProjectPermissionFactory_BAL.eSourceData.Service);
                    ProjectPermission = permissions.GetByUserInitials(gUsuario.Iniciales, "");
                }

                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += CallBack_GralCallBack;
                // The splash is attached to this form and centered horizontally; it is shown and
                // hidden only from the SHOW_LOADING and HIDE_LOADING steps.
                loadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.LoadingImage, DevExpress.Utils.HorzAlignment.Center);
            }
            catch (Exception ex)
            {
                // The error is shown but the form still opens; with CallBack unassigned, the call
                // in Shown throws and lands in that handler's catch.
                MessageBox.Show("xSPP160010_Load: " + ex.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void xSPP160010_Shown(object sender, EventArgs e)
        {
            try
            {
                // LoadData returns nothing; everything it produces reaches the form only through
                // the FireEvent steps handled in CallBack_GralCallBack.
                CallBack.RunMethod(new Thread(() =>
                {
                    LoadData();
                }));
            }
            catch (Exception ex)
            {
                MessageBox.Show("xSPP160010_Shown: " + ex.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            // Step names not listed here are ignored, and FINISH does nothing.
            switch (e.Response.StepCustom)
            {
                case "SHOW_LOADING":
                    {
                        loadingSplash.SetCaption(e.Response.MssgGral);
                        loadingSplash.SetDescription(e.Response.MssgDet);
                        loadingSplash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    }
                case "HIDE_LOADING":
                    {
                        loadingSplash.Hide();
                        break;
                    }
                case "LOAD_BITACORA":
                    {
                        // Obj carries the table built in LoadData and replaces any earlier source.
                        // The designer groups the view by the company column, so expanding all
                        // groups shows each company's rows without extra clicks.
                        DataTable data = (DataTable)e.Response.Obj;
                        BitacoraGridControl.DataSource = data;
                        BitacoraGridView.ExpandAllGroups();
                        break;
                    }
                case "ERROR":
                    {
                        MessageBox.Show(e.Response.MssgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        break;
                    }
                case "CONTROLS":
                    {
                        // True only for CD_METADATOS and CD_CFDI: Request becomes a second
                        // grouping level under the company, the start/end range replaces the
                        // single Date column.
                        if (e.Response.BoolValue)
                        {
                            RequestGridColumn.Visible = true;
                            RequestGridColumn.GroupIndex = 1;
                            StartDateGridColumn.Visible = true;
                            EndDateGridColumn.Visible = true;
                            DateGridColumn.Visible = false;
                        }
                        else
                        {
                            // DateGridColumn is not touched here, so it keeps its designer
                            // visibility.
                            RequestGridColumn.Visible = false;
                            StartDateGridColumn.Visible = false;
                            EndDateGridColumn.Visible = false;
                        }
                        break;
                    }
                case "FINISH":
                    {
                        break;
                    }
            }
        }
        #endregion //EVENTOS

        #region MÉTODOS PROPIOS
        private void LoadData()
        {
            try
            {
                // Each throw in this method goes to the catch, which sends ERROR, and the finally
                // then sends HIDE_LOADING.
                if (ProjectPermission == null || ProjectPermission.Projects == null || ProjectPermission.Projects.Count <= 0)
                    throw new Exception("No se encontraron proyectos configurados");

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Obteniendo información de las empresas ..."
                });

                SchedulingCompanies = new CLS_SchedulingCompanies_BAL(ProjectPermission.ProjectConfig.CentralConnectionString);
                List<CLS_SchedulingCompanies_Info> companies = SchedulingCompanies.GetSchedulingCompaniesBySchedulingDocumentId(SchedulingDocumentId);

                if (companies == null || companies.Count <= 0)
                    throw new Exception("No se encontró información de las empresas configuradas.");

                if (CompanyId > 0)
                {
                    // Example: CompanyId 7 with companies 3, 7 and 9 keeps only 7; if no entry
                    // matches, the same error as an empty list is raised.
                    companies.RemoveAll(x => x.CompanyId != CompanyId);

                    if (companies.Count <= 0)
                        throw new Exception("No se encontró información de las empresas configuradas.");
                }

                // Merge matches columns by name, so these names must equal those returned by the
                // log queries and the grid's FieldName values.
                DataTable dtAll = new DataTable();
                dtAll.Columns.Add("NUM_DOC", typeof(decimal));
                dtAll.Columns.Add("RFC", typeof(string));

                bool requestLogBit = (DocumentKey == "CD_METADATOS" || DocumentKey == "CD_CFDI");

                // Sent before the data, so the column layout is already set when LOAD_BITACORA
                // binds the table.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "CONTROLS",
                    BoolValue = requestLogBit
                });

                // Only one date layout exists per table: the Request/StartDate/EndDate trio for
                // request logs, or the single Date column otherwise.
                if (requestLogBit)
                {
                    dtAll.Columns.Add("Request", typeof(string));
                    dtAll.Columns.Add("StartDate", typeof(DateTime));
                    dtAll.Columns.Add("EndDate", typeof(DateTime));
                }
                else
                    dtAll.Columns.Add("Date", typeof(DateTime));

                dtAll.Columns.Add("ErrorMessage", typeof(string));
                dtAll.Columns.Add("DescriptionStep", typeof(string));
                dtAll.Columns.Add("NumberAttempt", typeof(double));

                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOW_LOADING",
                    MssgGral = "Espere un momento",
                    MssgDet = "Obteniendo información de la bitácora ..."
                });

                // Request logs come from one central query for the whole document; the other keys
                // query each company's database in turn.
                if (requestLogBit)
                {
                    DataTable dtCompanies = new CLS_ScheduledDocumentLog_BAL(ProjectPermission.ProjectConfig.CentralConnectionString).GetLogBySchedulingDocumentId(SchedulingDocumentId, false);

                    if (dtCompanies != null && dtCompanies.Rows.Count > 0)
                    {
                        dtAll.Merge(dtCompanies);
                    }
                }
                else
                {
                    foreach (CLS_SchedulingCompanies_Info iCompany in companies)
                    {
                        // Companies are matched to projects by Id equal to CompanyId; a company
                        // with no matching project in the user's permissions adds no rows.
                        Project project = ProjectPermission.Projects.Find(x => x.Id == iCompany.CompanyId);

                        if (project != null)
                        {
                            switch (DocumentKey)
                            {
                                case "CD_VISORES":
                                    {
                                        // Skips to the next company, so CD_VISORES never adds
                                        // rows; keys not listed leave the switch without adding
                                        // rows as well.
                                        continue;
                                    }

                                case "CD_SITUACION_FISCAL":
                                    {
                                        DataTable dtCompanies = new BitacoraSituacionFiscalBAL(project.EbookConnectionString).GetLogBySchedulingDocumentId(SchedulingDocumentId);

                                        if (dtCompanies != null && dtCompanies.Rows.Count > 0)
                                        {
                                            dtAll.Merge(dtCompanies);
                                        }
                                    }
                                    break;

                                case "CD_OPINION_DE_CUMPLIMIENTO":
                                    {
                                        DataTable dtCompanies = new BitacoraOpinionCumplimientoBAL(project.EbookConnectionString).GetLogBySchedulingDocumentId(SchedulingDocumentId);

                                        if (dtCompanies != null && dtCompanies.Rows.Count > 0)
                                        {
                                            dtAll.Merge(dtCompanies);
                                        }
                                    }
                                    break;
                            }
                        }
                    }
                }

                // Sent even when no rows were merged, so the grid then shows its columns with no
                // data.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "LOAD_BITACORA",
                    Obj = dtAll
                });
            }
            catch (Exception ex)
            {
                // LOAD_BITACORA is not sent on this path, so the grid keeps whatever source it had
                // before.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    MssgError = ex.Message
                });
            }
            finally
            {
                // Runs on success and on error, so the splash is always closed once LoadData ends.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDE_LOADING"
                });
            }
        }
        #endregion //MÉTODOS PROPIOS
    }
}
