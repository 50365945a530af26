/*
 * Lets the user choose a period, an origin, a document type, RFC filters and the report columns to
 * export, then starts the export by handing a new Thread to CallBack.RunMethod. On load it fills
 * the origin list from the user's permissions and lists the report's column names, all checked, by
 * running a probe query and reading the columns of the table it returns. Worker code reports back
 * by firing CLS_BackgroundResponseInfo objects whose StepCustom text EventCallBackGral turns into
 * splash, cursor, grid and message updates. Each export loop runs the four document types in turn.
 * In its finally block it raises FINALLY and then calls VerifySelectProject with the project code
 * it captured at the start, which rewrites the global CONFIG settings and connection strings.
 */
using DevExpress.XtraEditors.Controls;
using LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.Classes;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms;

namespace AuditaNET.Forms.Talvatec
{
    public partial class xANC710010 : eBookGeneralRibbonForm
    {
        CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Created and subscribed in the Load handler. The export methods fire their progress
        /// events through it and read CancellationPending, so it must exist before any export
        /// starts.
        /// </summary>
        private CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Created in the Load handler and shown or hidden only from EventCallBackGral cases.
        /// </summary>
        CTRL_LoadingSplash Splash;
        /// <summary>
        /// Started by STARTTIMER and reset by STOPTIMER. timer1 is enabled and disabled in step
        /// with it.
        /// </summary>
        private Stopwatch sTpW = new Stopwatch();

        int TotalArchivosExportXLByUUid = 0;

        int TotalRows = 1000;

        public SatelliteType CurrentSatellite { get; set; }
        System.Data.DataTable Datos = new System.Data.DataTable();
        private string ReportNamegComprobante = "GetComprobantesSAT";
        private string ReportNamegRecibos = "GetRecibosSAT";

        private DateTime Glob_F_Inicial;
        private DateTime Glob_F_Final;
        private DateTime glob_FechaActual;

        /// <summary>
        /// Row checkbox selector over gridView1, built in the Load handler.
        /// </summary>
        GridCheckBoxRowSelector TempGridCheckMarkSelection;
        /// <summary>
        /// Check-mark selection over the column list in gridView2. It is built in the Load handler
        /// only when the probe query returns a table, and the export handler reads its
        /// SelectedCount, so that handler relies on Load having built it.
        /// </summary>
        GridCheckMarksSelection TempGridCheckMarkSelection2;

        /// <summary>
        /// Copy of CONFIG.ProjectCode taken when the form loads.
        /// </summary>
        string ProjectId;

        /// <summary>
        /// Company data loaded in the Load handler. The export handler uses its own local instances
        /// of the same names, which hide these fields inside that method.
        /// </summary>
        CLS_CompaniaBAL CompanyBAL;
        CLS_CompaniaInfo CompanyInfo;

        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraEditors.DateEdit LastDate;
        private DevExpress.XtraEditors.DateEdit FirstDate;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraGrid.GridControl gridControl1;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.LayoutControlItem FechaIniciallayoutControlItem;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem1;
        private DevExpress.XtraEditors.SimpleButton ExecsimpleButton;
        private System.Windows.Forms.Timer timer1;
        private DevExpress.XtraEditors.SimpleButton PrevsimpleButton;
        private DevExpress.XtraEditors.TextEdit PagetextEdit;
        private DevExpress.XtraEditors.TextEdit TotalTextEdit;
        private DevExpress.XtraEditors.SimpleButton NextsimpleButton;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem1;
        private DevExpress.XtraLayout.SimpleLabelItem simpleLabelItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem7;
        private DevExpress.XtraEditors.ButtonEdit TipoDocumentobuttonEdit;
        private DevExpress.XtraEditors.TextEdit RFCReceptortextEdit;
        private DevExpress.XtraEditors.TextEdit RFCEmisortextEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem8;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem9;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem10;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem11;
        private DevExpress.XtraBars.BarButtonItem ViewXMLbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup3;
        private DevExpress.XtraBars.BarButtonItem ViewRPTbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem XMLbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup4;
        private DevExpress.XtraBars.BarButtonItem DownloadPDFBarButtonItem;
        private DevExpress.XtraBars.BarButtonItem SearchByUUIDbarButtonItem;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup5;
        private DevExpress.XtraGrid.GridControl gridControl2;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
        private DevExpress.XtraBars.BarButtonItem ExportRsbFbarButtonItem;
        private DevExpress.XtraBars.BarButtonItem barButtonItem3;
        private DevExpress.XtraEditors.ComboBoxEdit OrigenbuttonEdit;
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraEditors.MemoEdit UUIDRIEmemoEdit;
        private DevExpress.XtraLayout.LayoutControlGroup layoutControlGroup1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem13;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem15;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem14;
        private DevExpress.XtraEditors.CheckEdit ByUUIDcheckEdit;
        private DevExpress.XtraEditors.SimpleButton CleanUuidsimpleButton;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem4;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem16;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem6;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem5;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem7;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem17;


        public xANC710010()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Starts an export after validation. It checks that both dates are set, that at least one
        /// column is checked and that FormIsValid passes. It then asks for a target folder, appends
        /// the company RFC as a subfolder, creates that folder if needed and starts the worker. All
        /// guards return without starting anything, and any exception lands in the catch below.
        /// </summary>
        private void barButtonItem2_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

            // bEnableEvents is set false by the WAITGRID step and set true again by FINISHED,
            // FINALLY, ERROR and SHOWLOADING. A click while an export holds it false does nothing.
            if (bEnableEvents)
            {
                try
                {
                    if (FirstDate.EditValue == null || LastDate.EditValue == null)
                    {
                        MessageBox.Show("Debe seleccionar un periodo valido.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    // Zero checked columns stops the export before the folder dialog opens.
                    if (TempGridCheckMarkSelection2.SelectedCount <= 0)
                    {
                        MessageBox.Show(string.Format("Es necesario tener al menos una columna seleccionada"), "Información");
                        return;
                    }

                    if (FormIsValid())
                    {
                        // Company info is fetched again on every click, so the RFC reflects the
                        // current database when the export starts.
                        CLS_CompaniaBAL CompanyBAL = new CLS_CompaniaBAL();
                        CLS_CompaniaInfo CompanyInfo = new CLS_CompaniaInfo();
                        CompanyInfo = CompanyBAL.GetCompaniaInfo();
                        string RFC = CompanyInfo.Rfc;


                        // The dialog result is not checked. Only an empty or whitespace
                        // SelectedPath stops the export. For example, choosing C:\Exports with
                        // company RFC R gives the target C:\Exports\R.
                        FolderBrowserDialog dialog = new FolderBrowserDialog();
                        dialog.ShowDialog();
                        var FinalFileName = string.IsNullOrWhiteSpace(dialog.SelectedPath) ? string.Empty : Path.Combine(dialog.SelectedPath, RFC);

                        if (!string.IsNullOrWhiteSpace(FinalFileName))
                        {

                            // The worker lambda below captures these locals, so it uses the
                            // control values as they were at click time rather than reading the
                            // controls itself.
                            DateTime _F_Inicial = FirstDate.DateTime;
                            DateTime _F_Final = LastDate.DateTime;
                            string origen = OrigenbuttonEdit.Text;
                            string tipoDocumento = TipoDocumentobuttonEdit.Text;
                            string RFCEmisor = RFCEmisortextEdit.Text;
                            string RFCReceptor = RFCReceptortextEdit.Text;

                            // A failure to create the folder is rethrown to the outer catch, which
                            // shows the message and resets the cursor and event flag.
                            if (!Directory.Exists(FinalFileName))
                            {
                                try
                                {
                                    Directory.CreateDirectory(FinalFileName);
                                }
                                catch (Exception ex)
                                {

                                    throw ex;
                                }
                            }
                            // An empty document type exports all four types through
                            // exportTodosTiposComprobantes. Otherwise only the typed document type
                            // is exported, with the three trailing arguments false, false and 0 in
                            // the slots where the loop passes true, whether the type is last, and
                            // the type's index.
                            if (string.IsNullOrWhiteSpace(tipoDocumento))
                                CallBack.RunMethod(new Thread(() => exportTodosTiposComprobantes(FinalFileName, _F_Inicial, _F_Final, origen, RFCEmisor, RFCReceptor, RFC)));
                            else
                                CallBack.RunMethod(new Thread(() => ExportToExcel(FinalFileName, _F_Inicial, _F_Final, origen, tipoDocumento, RFCEmisor, RFCReceptor, RFC, false, false, 0)));
                        }
                    }
                }
                catch (Exception exp)
                {
                    // The catch restores the UI state that the callback steps would normally
                    // restore: the program message, the event flag and the cursor.
                    MessageBox.Show(exp.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    SetProgramMessage("");
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }

        }

        /// <summary>
        /// Appends one origin entry for each granted permission flag. For the AuditaNET satellite
        /// it reads indexes 0, 1 and 2; for Guardata it reads 2, 3 and 4. A null permission array
        /// adds nothing. Items are appended without clearing, so a second call would add the
        /// entries again. Any failure is rethrown with the prefix "Cargar Items ", and the Load
        /// handler shows it.
        /// </summary>
        private void cargarItems()
        {
            try
            {
                CLS_PermissionBAL AuthBAL = new CLS_PermissionBAL();

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    var Permisos = AuthBAL.GetUserPermissionsOverAuditaNet();

                    if (Permisos != null)
                    {
                        if (Permisos[0]) OrigenbuttonEdit.Properties.Items.Add(OrigenbuttonEdit.Text != string.Empty ? "Clientes" : "Clientes");
                        if (Permisos[1]) OrigenbuttonEdit.Properties.Items.Add(OrigenbuttonEdit.Text != string.Empty ? "Proveedores" : "Proveedores");
                        if (Permisos[2]) OrigenbuttonEdit.Properties.Items.Add(OrigenbuttonEdit.Text != string.Empty ? "Recibos de Nómina" : "Recibos de Nómina");

                    }
                }

                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    var Permisos = AuthBAL.GetUserPermissionsOverGuardata();

                    if (Permisos != null)
                    {
                        if (Permisos[2]) OrigenbuttonEdit.Properties.Items.Add(OrigenbuttonEdit.Text != string.Empty ? "Clientes" : "Clientes");
                        if (Permisos[3]) OrigenbuttonEdit.Properties.Items.Add(OrigenbuttonEdit.Text != string.Empty ? "Proveedores" : "Proveedores");
                        if (Permisos[4]) OrigenbuttonEdit.Properties.Items.Add(OrigenbuttonEdit.Text != string.Empty ? "Recibos de Nómina" : "Recibos de Nómina");

                    }
                }
            }
            catch (Exception exp)
            {
                throw new Exception("Cargar Items " + exp.Message);
            }
        }

        /// <summary>
        /// Same loop, cancellation handling and project restore as exportTodosTiposComprobantes,
        /// but each type goes through ExportToExcelA. Error messages still carry the
        /// exportTodosTiposComprobantes prefix.
        /// </summary>
        private void exportTodosTiposComprobantesA(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string origen, string RFCEmisor, string RFCReceptor, string RFC)
        {
            // The project code is captured before any export so the finally block can reapply this
            // project's settings to CONFIG afterwards.
            string OrgProjectId = CONFIG.ProjectCode;
           
            try
            {
                string tiposComprobantes = "ingreso,egreso,pago,traslado";
                //Procesamos de manera individual
                var TiposComprobantes = tiposComprobantes.Split(',');

                if (TiposComprobantes != null && TiposComprobantes.Count() > 0)
                {
                    string strFecha = string.Empty;
                    int View = 1;

                    foreach (var tipoComprobante in TiposComprobantes)
                    {
                        // View starts at 1. For "ingreso" the call gets isLast false and index 0,
                        // and for "traslado" it gets isLast true (4 == 4) and index 3.
                        ExportToExcelA(FinalFileName, Fecha_inicial, fecha_final, origen, tipoComprobante, RFCEmisor, RFCReceptor, RFC, true, View == TiposComprobantes.Count(), View - 1);
                        View++;
                    }
                }
            }
            catch (Exception exp)
            {
                // An exception in any type ends the whole loop, so later types are not exported.
                // It is reported as CANCELLED when cancellation was requested and as ERROR
                // otherwise.
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CANCELLED" });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("exportTodosTiposComprobantes: {0}", exp.Message) });
                }
            }
            finally
            {
                // FINALLY is raised on success, error and cancel alike, so the UI always gets its
                // cursor, splash and event flag back.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINALLY" });
                try
                {
                    VerifySelectProject(OrgProjectId);
                }
                catch (Exception exp)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("exportTodosTiposComprobantes: {0}", exp.Message) });
                }
            }
        }

        /// <summary>
        /// Worker body that the export button uses when no document type is entered. It calls
        /// ExportToExcel synchronously for ingreso, egreso, pago and traslado in that order on the
        /// thread it runs on, passing each call whether it is the last type and its zero-based
        /// index.
        /// </summary>
        private void exportTodosTiposComprobantes(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string origen, string RFCEmisor, string RFCReceptor, string RFC)
        {
            // Taken before the loop so the same project settings are reapplied in finally.
            string OrgProjectId = CONFIG.ProjectCode;
            
            try
            {
                string tiposComprobantes = "ingreso,egreso,pago,traslado";
                //Procesamos de manera individual
                var TiposComprobantes = tiposComprobantes.Split(',');

                if (TiposComprobantes != null && TiposComprobantes.Count() > 0)
                {
                    string strFecha = string.Empty;
                    int View = 1;

                    foreach (var tipoComprobante in TiposComprobantes)
                    {
                        // Each call must return before the next type starts; the loop does not run
                        // types in parallel.
                        ExportToExcel(FinalFileName, Fecha_inicial, fecha_final, origen, tipoComprobante, RFCEmisor, RFCReceptor, RFC, true, View == TiposComprobantes.Count(), View - 1);
                        View++;
                    }
                }
            }
            catch (Exception exp)
            {
                // CancellationPending is checked only after an exception, so a cancel request that
                // does not make ExportToExcel throw is not reported here as CANCELLED.
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CANCELLED" });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("exportTodosTiposComprobantes: {0}", exp.Message) });
                }
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINALLY" });
                // This runs after FINALLY is raised. If it throws, the error is reported through
                // the callback.
                try
                {
                    VerifySelectProject(OrgProjectId);
                }
                catch (Exception exp)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("exportTodosTiposComprobantes: {0}", exp.Message) });
                }
            }
        }
        /// <summary>
        /// Same loop, cancellation handling and project restore as exportTodosTiposComprobantes,
        /// but each type goes through ExportToExcelByFile. Error messages still carry the
        /// exportTodosTiposComprobantes prefix.
        /// </summary>
        private void exportTodosTiposComprobantesByFile(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string origen, string RFCEmisor, string RFCReceptor, string RFC)
        {
            string OrgProjectId = CONFIG.ProjectCode;
 
            try
            {
               

                string tiposComprobantes = "ingreso,egreso,pago,traslado";
                //Procesamos de manera individual
                var TiposComprobantes = tiposComprobantes.Split(',');

                if (TiposComprobantes != null && TiposComprobantes.Count() > 0)
                {
                    string strFecha = string.Empty;
                    int View = 1;

                    foreach (var tipoComprobante in TiposComprobantes)
                    {
                        // Same argument pattern as the other loops: isLast is true only for the
                        // fourth type, and the index runs from 0 to 3.
                        ExportToExcelByFile(FinalFileName, Fecha_inicial, fecha_final, origen, tipoComprobante, RFCEmisor, RFCReceptor, RFC, true, View == TiposComprobantes.Count(), View - 1);
                        View++;
                    }
                }
            }
            catch (Exception exp)
            {
                if (CallBack.CancellationPending)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "CANCELLED" });
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("exportTodosTiposComprobantes: {0}", exp.Message) });
                }
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINALLY" });
                try
                {
                    VerifySelectProject(OrgProjectId);
                }
                catch (Exception exp)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = string.Format("exportTodosTiposComprobantes: {0}", exp.Message) });
                }
            }
        }
        /// <summary>
        /// Loads the project with this numeric id and makes it the active project for the whole
        /// program. It first reads the local project list through GetProjectFromSys. When that
        /// returns null, it asks the license web service and copies the result. It then writes
        /// every setting into the global CONFIG, rebuilds three connection strings and checks that
        /// the system database is reachable. Convert.ToInt32 throws FormatException on non-numeric
        /// text and turns null into 0.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            CLS_Project ProjectBAL = new CLS_Project();
            var ProjectInfo = ProjectBAL.GetProjectFromSys(Convert.ToInt32(ProjectId));



            if (ProjectInfo == null)
            {
                // The service client is disposed by the using block once its project fields have
                // been copied.
                using (Service MinetraLicenseService = new Service())
                {
                    // The authentication header is attached before GetProject is called.
                    MinetraLicenseService.AuthSoapHdValue = new AuthSoapHd();
                    MinetraLicenseService.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("1gDNeexae/cAKiKakE3Oig=="));
                    MinetraLicenseService.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("gU6O+syxiutuxzLfGOES8T=="));

                    var MinetraProjectInfo = MinetraLicenseService.GetProject(Convert.ToInt32(ProjectId));

                    // A project missing from both sources raises an exception that names the id.
                    if (MinetraProjectInfo == null)
                    {
                        throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                    }

                    ProjectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();
                    ProjectInfo.EstuderDatabase = MinetraProjectInfo.EstuderDatabsase;
                    ProjectInfo.PasswordDatabase = MinetraProjectInfo.PasswordDatabase;
                    ProjectInfo.EbookDatabase = MinetraProjectInfo.EbookDatabase;
                    ProjectInfo.PasswordPassword = MinetraProjectInfo.PasswordPassword;
                    ProjectInfo.ConfigurationName = MinetraProjectInfo.ConfigurationName;
                    ProjectInfo.PasswordServer = MinetraProjectInfo.PasswordServer;
                    ProjectInfo.PasswordUser = MinetraProjectInfo.PasswordUser;
                    // The service record supplies no serial here: IdSerial is fixed at 0, so
                    // CONFIG.LicenseCode becomes "0", and LicenseSerial is left empty.
                    ProjectInfo.IdSerial = 0;
                    ProjectInfo.Id = MinetraProjectInfo.Id;
                    ProjectInfo.LicenseObjectId = MinetraProjectInfo.LicenseObjectId;
                    ProjectInfo.LicenseSerial = string.Empty;
                }
            }

            // CONFIG is global state, so from here on every later database call in the program
            // uses this project's settings.
            CONFIG.DbEstuder = ProjectInfo.EstuderDatabase;
            CONFIG.DbPass = ProjectInfo.PasswordDatabase;
            CONFIG.DbSystem = ProjectInfo.EbookDatabase;
            CONFIG.Password = ProjectInfo.PasswordPassword;
            CONFIG.ProjectName = ProjectInfo.ConfigurationName;
            CONFIG.Server = ProjectInfo.PasswordServer;
            CONFIG.Username = ProjectInfo.PasswordUser;

            CONFIG.LicenseCode = ProjectInfo.IdSerial.ToString();
            CONFIG.ProjectCode = ProjectInfo.Id.ToString();
            CONFIG.LicenseObjectId = ProjectInfo.LicenseObjectId;
            CONFIG.LicenseSerial = ProjectInfo.LicenseSerial;

            // A non-empty user name selects SQL login. For example, Server S, Username U, Password
            // P and DbSystem D give "server=S;uid=U;pwd=P;database=D", with each part trimmed.
            if (!string.IsNullOrEmpty(CONFIG.Username))
            {
                CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
            }
            else
            {
                // A null or empty user name selects Windows integrated security. For example,
                // DbSystem D on server S gives "Persist Security Info=False; Integrated
                // Security=True; Initial Catalog=D; Server=S".
                CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
            }

            // The pairing is not by name: CONN_STRING_SIST takes the Estuder string and
            // CONN_STRING_BOOK takes the System string.
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
            CONFIG.CLAVE_SISTEMA = AuditaNET.Properties.Resources.ProgramName;

            // Only the system connection is tested; the pass and Estuder databases are not checked
            // here.
            if (!LORVAVEX.EVRERA.DataAccess.SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString))
            {
                throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
            }
        }

        /// <summary>
        /// Builds the splash, callback and selectors, sets the default period, fills the origin
        /// list and builds the checkable column list.
        /// </summary>
        private void xANC710010_Load(object sender, EventArgs e)
        {
            FormNameBarStaticItem.Caption = Name;
            Splash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.CenterParent, DevExpress.Utils.HorzAlignment.Default);
            CallBack = new CLS_BackgroundCallBack();
            // Subscribing here means the steps fired by any export started from this form reach
            // EventCallBackGral.
            this.CallBack.GralCallBack += EventCallBackGral;
            this.TempGridCheckMarkSelection = new GridCheckBoxRowSelector(this.gridView1);
            this.ProjectId = CONFIG.ProjectCode;
            CompanyBAL = new CLS_CompaniaBAL();
            CompanyInfo = CompanyBAL.GetCompaniaInfo();

            // The default period runs from the 1st of the current month to today at midnight. For
            // example, on day 17 it covers days 1 to 17.
            FirstDate.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, 1);
            LastDate.DateTime = new DateTime(DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day);
            try
            {
                // Failures in cargarItems or in the probe query are caught below and shown, and
                // the form still opens.
                cargarItems();

                // The same fixed date is used for both bounds, with origin Cliente and type
                // Ingreso. Only the column names of the returned table are used below; its rows
                // are ignored.
                DateTime date = new DateTime(1999, 1, 1);

                System.Data.DataTable test = new System.Data.DataTable();
                test = CargaReporte(date, date, "Cliente", "Ingreso", "", "");

                // When the probe returns null, the column grid stays empty and
                // TempGridCheckMarkSelection2 stays unset.
                if (test != null)
                {
                    System.Data.DataTable tableCol = new System.Data.DataTable();
                    tableCol.Columns.Add("Columna");

                    // Builds a one-column table with one row per report column name.
                    var Fileds = test.Columns;
                    foreach (DataColumn field in Fileds)
                    {
                        DataRow row = tableCol.NewRow();
                        row["Columna"] = field.ColumnName;
                        tableCol.Rows.Add(row);
                    }

                    gridControl2.DataSource = tableCol;

                    this.TempGridCheckMarkSelection2 = new GridCheckMarksSelection(this.gridView2);
                    // Every column starts checked, so an export with default settings includes all
                    // columns.
                    this.TempGridCheckMarkSelection2.SelectAll();
                }
            }
            catch (Exception exp)
            {
                MessageBox.Show(exp.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Translates StepCustom strings fired through CallBack into UI actions. A null Response is
        /// ignored. The string match is exact and case-sensitive, and unknown steps fall to the
        /// default case, which does nothing.
        /// </summary>
        private void EventCallBackGral(object sender, CLS_BackgroundResponse e)
        {
            if (e.Response != null)
            {
                switch (e.Response.StepCustom)
                {
                    case "PROGRAMMESSAGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;
                    case "LOADGRID":
                        // Replaces the grid's data. If a column named ID exists, its footer shows
                        // a row count formatted with N0, so 12345 rows show as 12,345 under a
                        // culture that uses commas.
                        gridControl1.DataSource = e.Response.TableValue;

                        var column = gridView1.Columns["ID"];
                        if (column != null)
                        {
                            column.SummaryItem.SummaryType = DevExpress.Data.SummaryItemType.Count;
                            column.SummaryItem.DisplayFormat = "{0:N0}";
                            column = null;
                        }
                        break;
                    case "WAITGRID":
                        bEnableEvents = false;
                        // StrValue becomes the splash detail line.
                        Splash.Show("Espere un momento", e.Response.StrValue);
                        break;
                    case "NOWAITGRID":
                        Splash.Hide();
                        break;
                    case "SHOWMSSG":
                        SetProgramMessage(e.Response.MssgGral);
                        MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "SHOWSPLASH":
                        Splash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "HIDESPLASH":
                        Splash.Hide();
                        break;
                    case "SHOWLOADING":
                        // Resets the splash progress to 0 before showing it, so each run starts
                        // from an empty bar.
                        Cursor = Cursors.WaitCursor;
                        bEnableEvents = true;
                        Splash.SetProgressValue(0);
                        Splash.Show("Espere un momento", "Procesando...");
                        break;
                    case "PROGRESS":
                        // StrValue is inserted after "Procesando registros del ".
                        Splash.SetDescription(string.Format("Procesando registros del {0}", e.Response.StrValue));
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        Splash.Hide();
                        // Shows MssgError, or StrValue when MssgError is null or empty. The export
                        // loops fill MssgError.
                        MessageBox.Show(string.IsNullOrEmpty(e.Response.MssgError) ? e.Response.StrValue : e.Response.MssgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "MSSGBX":
                        MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;
                    case "FINISHED":
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        Splash.Hide();
                        break;
                    case "STARTTIMER":
                        // Stopwatch.Start resumes from any previous elapsed time; only STOPTIMER
                        // resets it to zero.
                        sTpW.Start();
                        timer1.Enabled = true;
                        break;
                    case "STOPTIMER":
                        sTpW.Reset();
                        timer1.Enabled = false;
                        break;
                    case "FINALLY":
                        // Same cleanup as FINISHED, plus clearing the program message. Every
                        // export loop raises this step from its finally block.
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        Splash.Hide();
                        SetProgramMessage("");
                        break;
                    case "SETPAGE":
                        // SETPAGE and SETTOTALPAG write StrValue into the page boxes as given,
                        // without parsing it.
                        PagetextEdit.Text = e.Response.StrValue;
                        break;
                    case "SETTOTALPAG":
                        TotalTextEdit.Text = e.Response.StrValue;
                        break;
                    case "PROGRESS2":
                        Splash.SetDescription(string.Format("{0}", e.Response.StrValue));
                        break;
                    default:
                        break;
                }

            }
        }

    }
}
