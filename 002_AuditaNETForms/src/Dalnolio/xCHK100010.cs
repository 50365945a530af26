/*
 * Lists the known projects in a grid. Execute then starts a worker thread that takes each grid row
 * in turn, switches the global configuration to that project's connections and gets or creates a
 * fixed set of fifteen reports. The worker never touches controls directly. It raises
 * CLS_BackgroundResponseInfo events tagged by StepCustom, and CallBack_GralCallBack dispatches on
 * that tag to show or hide the splash, write a row's Reporte and Estado cells, or advance the
 * progress bar. The Load handler must run before either button is used, because it creates the
 * callback and splash that all later steps rely on. When the run ends, the configuration is set
 * back to the first row's project.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using System.Threading;
using LORVAVEX.MINETRA.WinForms;
using DevExpress.XtraBars;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;

namespace AuditaNET.Forms.Dalnolio
{
    public partial class xCHK100010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Shared by the load, the worker and the event handler; UPDATEROW and PROGRESS events
        /// address its rows by position. It stays null until LoadData finds at least one project.
        /// </summary>
        DataTable dtProjects = null;
        /// <summary>
        /// Created in the Load handler; it starts the worker threads and routes the events they
        /// raise to CallBack_GralCallBack.
        /// </summary>
        CLS_BackgroundCallBack CallBack = null;
        CTRL_LoadingSplash Splash = null;

        public xCHK100010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The grid is bound before CallBack and Splash are created, so an exception in LoadData
        /// leaves both null; the exception is rethrown with only its message kept, prefixed by the
        /// method name.
        /// </summary>
        private void xCHK100010_Load(object sender, EventArgs e)
        {
            try
            {
                dtProjects = LoadData();
                ProjectsgridControl.DataSource = this.dtProjects;

                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += CallBack_GralCallBack;

                Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Angular, DevExpress.Utils.HorzAlignment.Center);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("xCHK100010_Load: {0}", ex.Message));
            }
        }

        private void ExecuteBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // The thread is created unstarted and handed to RunMethod; the lambda reads the
                // dtProjects field when it runs, not when the button is clicked.
                CallBack.RunMethod(new System.Threading.Thread(() =>
                {
                    ProcessData(CallBack, dtProjects);
                }));
            }
            catch (Exception ex)
            {
                // Only failures raised while handing the thread over arrive here; failures inside
                // ProcessData are reported through an ERROR event instead.
                MessageBox.Show(String.Format("ExecuteBarButtonItem_ItemClick: {0}", ex.Message));

            }
        }

        private void ProjectsbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // The returned table is discarded, but LoadData replaces the dtProjects field itself
            // when projects exist. The grid keeps its old table until an UPDATEROW event rebinds
            // DataSource to the field.
            CallBack.RunMethod(new System.Threading.Thread(() =>
            {
                LoadData();
            }));
        }

        /// <summary>
        /// Builds four untyped (string) columns and fills only Id and Proyecto; Reporte and Estado
        /// stay empty until processing writes them. Two projects give two rows with blank status
        /// cells. A null or empty list leaves the field as it was, which on first load is null.
        /// </summary>
        private DataTable LoadData()
        {
            try
            {
                List<CLS_ProjectInfo> TempListProyects = new CLS_Project().DeserializeProjects();

                if (TempListProyects != null && TempListProyects.Count > 0)
                {
                    dtProjects = new DataTable();
                    dtProjects.Columns.Add("Id");
                    dtProjects.Columns.Add("Proyecto");
                    dtProjects.Columns.Add("Reporte");
                    dtProjects.Columns.Add("Estado");

                    foreach (var item in TempListProyects)
                    {
                        dtProjects.Rows.Add(item.Id, item.ConfigurationName);
                    }
                }

                return dtProjects;
            }
            catch (Exception ex)
            {

                throw ex;
            }
        }

        /// <summary>
        /// The parameters shadow the fields of the same name, so the worker uses the objects passed
        /// in by the click handler.
        /// </summary>
        private void ProcessData(CLS_BackgroundCallBack CallBack, DataTable dtProjects)
        {
            int intProjectId = 0;
            // Remembers the first row's project Id so the finally block can restore that
            // configuration; 0 means no row was reached.
            int intProjectFirst = 0;

            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWLOADING",
                });

                // Random.Next excludes its upper bound, so the pause is 500 to 999 ms.
                System.Threading.Thread.Sleep(new Random(DateTime.Now.Millisecond).Next(500, 1000));

                for (int i = 0; i < dtProjects.Rows.Count; i++)
                {
                    // The Id column holds strings, so it is parsed here; a non-numeric value
                    // throws, which stops the loop and raises ERROR.
                    intProjectId = Convert.ToInt32(dtProjects.Rows[i]["Id"]);
                    if (i == 0)
                        intProjectFirst = intProjectId;

                    // Marks the row as in progress in Reporte; this event sets no MssgError, and
                    // the handler copies that field into Estado all the same.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "UPDATEROW",
                        StrValue = "Procesando...",
                        IntValue = i
                    });

                    // Sends the zero-based row index; the handler turns it into a percentage.
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "PROGRESS",
                        IntValue = i
                    });

                    // GetConnection yields null for an Id of 0 or less, for a project it cannot
                    // find, or when it fails, and that null is stored as is.
                    GLOBAL.CONFIG = GetConnection(intProjectId);

                    // CreateReports catches its own exceptions, so a failing report does not stop
                    // the loop over projects.
                    CreateReports(CallBack, i);

                    System.Threading.Thread.Sleep(new Random(DateTime.Now.Millisecond).Next(300, 500));
                }

                // Raised only when every row was processed without an exception escaping the loop.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "FINISHED"
                });
            }
            catch (Exception ex)
            {
                // Any exception ends the loop; the rows after it are not processed.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "ERROR",
                    StrValue = String.Format("ProcessData: {0}", ex.Message)
                });
            }
            finally
            {
                // The splash is hidden in every outcome, success or error.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "HIDELOADING",
                });

                // Puts the configuration back to the first project's; if no row was reached it is
                // left as the loop set it.
                if (intProjectFirst > 0)
                    GLOBAL.CONFIG = GetConnection(intProjectFirst);
            }
        }

        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "ERROR":

                        MessageBox.Show(e.Response.StrValue);

                        break;

                    case "SHOWLOADING":

                        // bEnableEvents is cleared while the splash is shown and set back when
                        // HIDELOADING arrives.
                        bEnableEvents = false;

                        Splash.SetProgressValue(0);
                        Splash.Show("Espere un momento", "Procesando...");
                        break;

                    case "HIDELOADING":
                        Splash.Hide();
                        bEnableEvents = true;
                        break;

                    case "UPDATEROW":

                        // IntValue is the row index, StrValue goes to Reporte and MssgError to
                        // Estado; an index out of range throws and is reported by the catch below.
                        dtProjects.Rows[e.Response.IntValue]["Reporte"] = e.Response.StrValue;
                        dtProjects.Rows[e.Response.IntValue]["Estado"] = e.Response.MssgError;

                        // The DataSource is reassigned to the field before the refresh, so the
                        // grid follows the current dtProjects table even if LoadData has replaced
                        // it.
                        this.ProjectsgridControl.DataSource = dtProjects;
                        ProjectsgridControl.RefreshDataSource();

                        break;

                    case "PROGRESS":

                        // Both operands are ints, so the division truncates before it becomes a
                        // double. Index 2 of 3 rows gives 200 / 3 = 66 while the text reads "3/3".
                        // Math.Max prevents division by zero on an empty table.
                        double dProgress = ((100 * e.Response.IntValue) / Math.Max(1, dtProjects.Rows.Count));
                        Splash.SetDescription(string.Format("Procesando {0}/{1}", e.Response.IntValue + 1, dtProjects.Rows.Count));
                        Splash.SetProgressValue(Convert.ToInt32(Math.Round(dProgress)));

                        break;

                    case "FINISHED":

                        // Shows the completion text in the splash.
                        Splash.Show("Proceso", "Proceso finalizado.");

                        break;
                }
            }
            catch (Exception ex)
            {
                // A failure in any branch is shown as a warning instead of escaping the handler.
                MessageBox.Show(String.Format("CallBack_GralCallBack: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }


        }

        /// <summary>
        /// Gets or creates each report in a fixed order for the current project and records the
        /// names of those whose call returned zero or less or threw.
        /// </summary>
        private void CreateReports(CLS_BackgroundCallBack CallBack, int Index)
        {
            try
            {
                // The array index selects both a switch case and the name recorded for it; the
                // names are labels only. Adding a report needs a new name, a higher TotalReports
                // and a matching case.
                const int TotalReports = 15;
                string[] NameReports = new string[TotalReports] {
                    "ReporteFacturasResumen",
                    "ReporteFacturasDetallado",
                    "GetVentasCliente_100",
                    "GetVentasProducto_100",
                    "GetComprasProveedor_100",
                    "GetComprasProducto_100",
                    "FacturasDuplicadas",
                    "HistorialdeSolicitudesXUsuario",
                    "RecibosdeNmina",
                    "RecibosdeNominaDetallado",
                    "ReporteNomina3",
                    "RecibosDuplicados",
                    "NominasImportadas",
                    "NominasImportadasSAT",
                    "ReportePagosDetallado",
                };

                CLS_gMaestraSAT_BAL ReportesBAL = new CLS_gMaestraSAT_BAL();
                // Collects the names of the failed reports for this project, comma-separated. If
                // reports 2 and 6 fail it reads "GetVentasCliente_100, FacturasDuplicadas".
                String ErrorMessage = String.Empty;
                for (int i = 0; i < TotalReports; i++)
                {
                    try
                    {
                        switch (i)
                        {
                            case 0: //"ReporteFacturasResumen":
                                // A return value of zero or less counts as a failure.
                                if (ReportesBAL.GetOrCreateReportReporteFacturaResumen() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[0] : NameReports[0];
                                break;

                            case 1: //"ReporteFacturasDetallado":
                                if (ReportesBAL.GetOrCreateReportReporteFacturaDetallado() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[1] : NameReports[1];
                                break;

                            case 2: //"GetVentasCliente_100":
                                if (ReportesBAL.GetOrCreateReportReporteVentasxCliente() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[2] : NameReports[2];
                                break;

                            case 3: //"GetVentasProducto_100":
                                if (ReportesBAL.GetOrCreateReportReporteVentasxProducto() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[3] : NameReports[3];
                                break;

                            case 4: //"GetComprasProveedor_100":
                                if (ReportesBAL.GetOrCreateReportReporteComprasxProveedor() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[4] : NameReports[4];
                                break;

                            case 5: //"GetComprasProducto_100":
                                if (ReportesBAL.GetOrCreateReportReporteComprasxProducto() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[5] : NameReports[5];
                                break;

                            case 6: //"ReporteFacturasDuplicadas":
                                if (ReportesBAL.GetOrCreateReportReporteFacturasDuplicadas() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[6] : NameReports[6];
                                break;

                            case 7: //"HistorialdeSolicitudesXUsuario":
                                if (ReportesBAL.GetOrCreateReportReporteHistorialdeSolicitudesXUsuario() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[7] : NameReports[7];
                                break;

                            case 8: //"RecibosdeNomina":
                                if (ReportesBAL.GetOrCreateReportReporteRecibosNomina() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[8] : NameReports[8];
                                break;

                            case 9: //"RecibosdeNominaDetallado":
                                if (ReportesBAL.GetOrCreateReportReporteRecibosdeNominaDetallado() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[9] : NameReports[9];
                                break;

                            case 10: //"ReporteNomina3":
                                if (ReportesBAL.GetOrCreateReportReporteNomina3() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[10] : NameReports[10];
                                break;

                            case 11: //"RecibosDuplicados":
                                if (ReportesBAL.GetOrCreateReportReporteRecibosDuplicados() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[11] : NameReports[11];
                                break;

                            case 12: //"NominasImportadas":
                                if (ReportesBAL.GetOrCreateReportReporteNominasImportadas() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[12] : NameReports[12];
                                break;

                            case 13: //"NominasImportadasSAT":
                                if (ReportesBAL.GetOrCreateReportReporteNominasImportadasSAT() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[13] : NameReports[13];
                                break;

                            case 14: //"ReportePagosDetallado":
                                if (ReportesBAL.GetOrCreateReportReportePagosDetallado() <= 0)
                                    ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[14] : NameReports[14];
                                break;
                        }
                    }
                    catch (Exception)
                    {
                        // An exception from one report records that report's name, and the loop
                        // goes on to the next report.
                        ErrorMessage += ErrorMessage.Length > 0 ? ", " + NameReports[i] : NameReports[i];
                    }

                    // An UPDATEROW event is raised after every report, not once per project, so
                    // row Index is rewritten fifteen times and ends with the combined result. If
                    // report 3 fails, Estado reads "Finalizo correctamente " after reports 0 to 2
                    // and "Finalizo con errores: GetVentasProducto_100" from then on.
                    if (string.IsNullOrWhiteSpace(ErrorMessage))
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "UPDATEROW",
                            MssgError = "Finalizo correctamente ",
                            StrValue = "Procesado",
                            IntValue = Index
                        });
                    }
                    else
                    {
                        CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                        {
                            StepCustom = "UPDATEROW",
                            MssgError = "Finalizo con errores: " + ErrorMessage,
                            StrValue = "Procesado",
                            IntValue = Index
                        });
                    }
                }
            }
            catch (Exception ex)
            {
                // Only failures outside the per-report try reach here, such as constructing the
                // BAL object; ProcessData then moves on to the next row.
                MessageBox.Show(String.Format("CreateReports: {0}", ex.Message), "Infomación", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
        }

        /// <summary>
        /// Looks the project up locally first and falls back to the license service, then builds
        /// the connection set from the project's server, user, password and database fields.
        /// CONN_STRING_SIST uses the Estuder fields while SystemConnectionString and
        /// CONN_STRING_BOOK use the Ebook fields.
        /// </summary>
        private CLS_Config99 GetConnection(int ProjectId)
        {
            try
            {
                if (ProjectId > 0)
                {
                    var Service = new CLS_LicenseServiceProxy();
                    Service.LicenseServiceActive();

                    var TempProject = new CLS_Project().GetProjectFromSys(ProjectId);

                    // The service is asked only when the local lookup returns null.
                    if (TempProject == null)
                        TempProject = Service.GetProject(ProjectId);

                    string strLicense = String.Empty;

                    // A project is used only if it was found and has a positive Id.
                    if (TempProject != null && TempProject.Id > 0)
                    {
                        var codificacion = new CLS_Config99()
                        {
                            ProjectName = TempProject.ConfigurationName,

                            LicenseSerial = TempProject.LicenseSerial,
                            LicenseObjectId = TempProject.LicenseObjectId,

                            ProjectCode = String.Format("{0}", TempProject.Id),

                            SystemConnectionString = SqlHelper.BuildSQLConnectionString(TempProject.EbookServer, TempProject.EbookUser, TempProject.EbookPassword, TempProject.EbookDatabase),

                            EstuderConnectionString = SqlHelper.BuildSQLConnectionString(TempProject.EstuderServer, TempProject.EstuderUser, TempProject.EstuderPassword, TempProject.EstuderDatabase),

                            PassConnectionString = SqlHelper.BuildSQLConnectionString(TempProject.PasswordServer, TempProject.PasswordUser, TempProject.PasswordPassword, TempProject.PasswordDatabase),

                            CONN_STRING_SIST = SqlHelper.BuildSQLConnectionString(TempProject.EstuderServer, TempProject.EstuderUser, TempProject.EstuderPassword, TempProject.EstuderDatabase),
                            CONN_STRING_PASS = SqlHelper.BuildSQLConnectionString(TempProject.PasswordServer, TempProject.PasswordUser, TempProject.PasswordPassword, TempProject.PasswordDatabase),
                            CONN_STRING_BOOK = SqlHelper.BuildSQLConnectionString(TempProject.EbookServer, TempProject.EbookUser, TempProject.EbookPassword, TempProject.EbookDatabase),
                        };

                        return codificacion;
                    }
                }

                // An Id of 0 or less, or a project that cannot be found, gives null.
                return null;
            }
            catch (Exception)
            {
                // Any exception during lookup or construction also gives null, so the caller
                // receives null rather than an exception.
                return null;
            }
        }
    }
}
