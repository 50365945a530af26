/*
 * A month-based spreadsheet export form. On load it runs the report query once only to learn its
 * output columns and lists them in a check-mark grid. The export button starts ExportToExcel on a
 * worker thread through CallBack. ExportToExcel calls CargaReporte, which runs two stored
 * procedures and joins their results in getdtResult. It drops the unchecked columns and writes one
 * or more worksheets with ClosedXML. The worker reports its progress by firing StepCustom strings,
 * and EventCallBackGral turns those into splash, cursor and message changes. The same form also
 * holds handlers that print, save XML or save PDF for the rows checked in
 * TempGridCheckMarkSelection, plus two routines that copy a project's database settings into the
 * shared CONFIG object and build its connection strings.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.WinForms.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using System.Data;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer;
using LORVAVEX.EVRERA.Controls;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.EVRERA.BusinessLayer;
using ClosedXML.Excel;
using LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects;
using System.Linq;
using LORVAVEX.MINETRA.CoreFoundation.Common.BusinessLayer;
using DevExpress.XtraEditors.Controls;

namespace AuditaNET.Forms.Talvatec.Utilerias
{
    public class xANU400010 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        #region "Main Code"

        #region Objects

        /// <summary>
        /// Created only on the SatelliteType.Guardata path of ExportToExcel; nothing in this form
        /// reads it afterwards.
        /// </summary>
        LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL m_gMaestraBAL;
        /// <summary>
        /// Channel between the worker thread and the form: RunMethod starts the thread, and each
        /// FireEvent raises GralCallBack, which is wired in the Load handler to EventCallBackGral.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Splash is the general busy overlay, and ProgressSplash is the one that shows a
        /// percentage bar. Both are created in the Load handler, so no callback step may be fired
        /// before the form has loaded.
        /// </summary>
        CTRL_LoadingSplash Splash;
        CTRL_LoadingSplash ProgressSplash;
        GridCheckBoxRowSelector TempGridCheckMarkSelection;
        GridCheckMarksSelection TempGridCheckMarkSelection2;
        /// <summary>
        /// Started by the STARTTIMER step and cleared by STOPTIMER; timer1_Tick reads its elapsed
        /// time for the splash text.
        /// </summary>
        System.Diagnostics.Stopwatch sTpW = new System.Diagnostics.Stopwatch();


        int TotalRows = 1000;

        /// <summary>
        /// Chooses the stored procedures and output file names. It must be set before the form
        /// loads, because the Load handler already runs CargaReporte with it.
        /// </summary>
        public SatelliteType CurrentSatellite { get; set; }
        /// <summary>
        /// Picks between the two stored-procedure pairs in CargaReporte and the suffix used in the
        /// window title and the file name.
        /// </summary>
        public invoiceType tipodocumentopago { get; set; } = invoiceType.Emitidos;

        #endregion
        #region Variables
        System.Data.DataTable Datos = new System.Data.DataTable();
        /// <summary>
        /// Report names looked up through CLS_ReportBAL.GetReport. The receipt report is used when
        /// a row's Origen equals "Recibos de Nómina", and the comprobante report is used for every
        /// other origin.
        /// </summary>
        string ReportNamegComprobante = "GetComprobantesSAT";
        string ReportNamegRecibos = "GetRecibosSAT";

        public enum SatelliteType
        {
            Guardata,
            AuditaNET
        }
        public enum invoiceType
        {
            Emitidos,
            Recibidos
        }

        #endregion
        public xANU400010()
        {
            InitializeComponent();
        }

        #region Events


        private void barButtonItem2_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // bEnableEvents acts as the form-wide busy gate. It is cleared just before the worker
            // starts and is set again by the FINISHED or FINALLY callback step, so a second click
            // during an export does nothing.
            if (bEnableEvents)
            {
                try
                {

                    // The year must be at least 2000. The year field starts at 0 in the designer,
                    // but the Load handler sets it to the current year.
                    if (System.Convert.ToInt32(AniospinEdit.EditValue) < 2000) { System.Windows.Forms.MessageBox.Show("Debe establecer un año superior al 2000.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); bEnableEvents = true; return; }
                    if (string.IsNullOrEmpty(MescomboBoxEdit.SelectedItem.ToString())) { System.Windows.Forms.MessageBox.Show("Debe establecer un mes.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk); bEnableEvents = true; return; }
                    // If every column in the selection grid is unchecked, nothing would be left to
                    // export, so at least one checked row is required.
                    if (!(TempGridCheckMarkSelection2.SelectedCount > 0)) { System.Windows.Forms.MessageBox.Show($"Es necesario tener al menos una columna seleccionada", "Información"); return; }
                    if (!(FormIsValid())) return;

                    // The company RFC is read here but nothing below uses it.
                    CLS_CompaniaBAL compaBll = new CLS_CompaniaBAL();
                    CLS_CompaniaInfo comp = new CLS_CompaniaInfo();
                    comp = compaBll.GetCompaniaInfo();
                    string RfcEmisor = comp.Rfc;

                    System.Windows.Forms.FolderBrowserDialog SelectedFolder = new System.Windows.Forms.FolderBrowserDialog();
                    SelectedFolder.ShowDialog();
                    string FinalFileName = SelectedFolder.SelectedPath;
                    // An empty path, as when the folder dialog is cancelled, ends the handler
                    // silently with no export and no message.
                    if (!string.IsNullOrWhiteSpace(FinalFileName))
                    {
                        if (!System.IO.Directory.Exists(FinalFileName))
                        {
                            try { System.IO.Directory.CreateDirectory(FinalFileName); } catch (Exception ex) { throw ex; }
                        }
                        // The month combo is zero-based and lists Enero to Diciembre in order, so
                        // SelectedIndex 0 becomes mes 1 and index 11 becomes mes 12.
                        int mesCon = MescomboBoxEdit.SelectedIndex + 1;
                        int anioCon = System.Convert.ToInt32(AniospinEdit.EditValue);
                        bool byFechaPago = byFechaPagocheckEdit.Checked;
                        bool showCancelados = showCanceledcheckEdit.Checked;
                        bEnableEvents = false;
                        // Every control value is read here on the UI thread and captured as a
                        // plain local, so the worker gets fixed arguments and does not read the
                        // editors itself.
                        CallBack.RunMethod(new Thread(() => ExportToExcel(FinalFileName, anioCon, mesCon, byFechaPago, showCancelados)));
                    }
                }
                catch (Exception f)
                {
                    // This catch covers only validation and setup on the UI thread. Failures
                    // inside ExportToExcel are reported through the ERROR callback step instead.
                    System.Windows.Forms.MessageBox.Show(f.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    SetProgramMessage("");
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        private void exportTodosTiposComprobantes(string FinalFileName, DateTime Fecha_inicial, DateTime fecha_final, string origen,
            string RFCEmisor, string RFCReceptor, string RFC)
        {

        }

        /// <summary>
        /// Loads the settings for ProjectId from the local project store and copies them into the
        /// global CONFIG. If the project is not found locally, it asks the license web service for
        /// it. It then derives the three connection strings and throws if the system database
        /// cannot be reached. Because CONFIG is shared, every later SqlHelper call in the process
        /// uses the project chosen here.
        /// </summary>
        public void VerifySelectProject(string ProjectId)
        {
            CLS_Project Project = new CLS_Project();

            LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo = Project.GetProjectFromSys(System.Convert.ToInt32(ProjectId));
            if (ProjectInfo == null)
            {
                // Fallback lookup through the SOAP service. It sends an auth header built from the
                // stored credential strings and fills a local ProjectInfo from the reply, with
                // IdSerial fixed at 0 and LicenseSerial empty.
                using (LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service Service = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service())
                {
                    Service.AuthSoapHdValue = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd();
                    Service.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USERNAME"));
                    Service.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD"));

                    LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo TempInfo = Service.GetProject(System.Convert.ToInt32(ProjectId));
                    if (TempInfo == null)
                    {
                        throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                    }
                    else
                    {
                        ProjectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();

                        ProjectInfo.EstuderDatabase = TempInfo.EstuderDatabsase;
                        ProjectInfo.PasswordDatabase = TempInfo.PasswordDatabase;
                        ProjectInfo.EbookDatabase = TempInfo.EbookDatabase;
                        ProjectInfo.PasswordPassword = TempInfo.PasswordPassword;
                        ProjectInfo.ConfigurationName = TempInfo.ConfigurationName;
                        ProjectInfo.PasswordServer = TempInfo.PasswordServer;
                        ProjectInfo.PasswordUser = TempInfo.PasswordUser;
                        ProjectInfo.IdSerial = 0;
                        ProjectInfo.Id = TempInfo.Id;
                        ProjectInfo.LicenseObjectId = TempInfo.LicenseObjectId;
                        ProjectInfo.LicenseSerial = string.Empty;
                    }
                }
            }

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

            // A non-empty Username gives SQL logins (server, uid, pwd, database) in all three
            // strings. An empty one gives Windows integrated security with only catalog and
            // server.
            if (!string.IsNullOrEmpty(CONFIG.Username))
            {
                CONFIG.SystemConnectionString = string.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                CONFIG.PassConnectionString = string.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                CONFIG.EstuderConnectionString = string.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
            }
            else
            {
                CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
            }
            // The older CONN_STRING_ names are mapped in a crossed way: SIST receives the Estuder
            // string and BOOK receives the System string, so code reading either name gets those
            // databases.
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
            CONFIG.CLAVE_SISTEMA = AuditaNET.Properties.Resources.ProgramName;

            if (!(SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString)))
            {
                throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
            }
        }
        #endregion
        #endregion
        #region "Form Code"

        #region Events

        private void xANU400010_Load(object sender, EventArgs e)
        {
            // Both overlays and the callback object are built here before anything else, because
            // EventCallBackGral and ExportToExcel dereference them.
            Splash = new CTRL_LoadingSplash(this);
            ProgressSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.Progress, DevExpress.Utils.HorzAlignment.Center);
            CallBack = new CLS_BackgroundCallBack();
            CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(EventCallBackGral);

            AniospinEdit.EditValue = DateTime.Now.Year;
            // DateTime.Month is 1 to 12 and the combo index is 0 to 11, hence the minus one.
            MescomboBoxEdit.SelectedIndex = DateTime.Now.Month-1;


            string SatelliteName = string.Empty;
            // The title is built in two steps, for example SatelliteType.AuditaNET with Emitidos
            // gives "AuditaNET_COMPLEMENTOSPAGOSEMITIDOS". If neither satellite matches, only the
            // suffix remains.
            if (CurrentSatellite == SatelliteType.AuditaNET) { SatelliteName = "AuditaNET"; }
            if (CurrentSatellite == SatelliteType.Guardata) { SatelliteName = "Guardata"; }
            if (tipodocumentopago==invoiceType.Recibidos) { SatelliteName = string.Format("{0}_COMPLEMENTOSPAGOSRECIBIDOS", SatelliteName); }
            if (tipodocumentopago == invoiceType.Emitidos) { SatelliteName = string.Format("{0}_COMPLEMENTOSPAGOSEMITIDOS", SatelliteName); }

            FormNameBarStaticItem.Caption = this.Name;
            this.Text = SatelliteName;
            try
            {
                System.Data.DataTable Datos = new System.Data.DataTable();
                // This query is run only for its column layout. getdtResult adds every P_ and F_
                // column even when no rows come back, so a fixed early period still yields the
                // full column list.
                Datos = CargaReporte(1999, 1, true,true);
                if (Datos != null)
                {
                    System.Data.DataTable tabla = new System.Data.DataTable();
                    tabla.Columns.Add("Columna");
                    DataColumnCollection Dtcolumns = Datos.Columns;
                    // Each result column becomes one row of a one-column table named "Columna".
                    // getColumnsRemove later reads that cell to know which names to drop.
                    foreach (DataColumn columna in Dtcolumns)
                    {
                        System.Data.DataRow fila = tabla.NewRow();
                        fila["Columna"] = columna.ColumnName;
                        tabla.Rows.Add(fila);
                    }
                    gridControl2.DataSource = tabla;
                    TempGridCheckMarkSelection2 = new GridCheckMarksSelection(gridView2);
                    // Every column starts checked, so by default the export keeps every column.
                    TempGridCheckMarkSelection2.SelectAll();
                }
            }
            catch (Exception) { }
        }
        #region Call Back

        /// <summary>
        /// Maps each StepCustom string fired by background code to a UI action. A string with no
        /// case, such as SETTOTALPAG from Paginado, falls through the switch and does nothing, and
        /// a null Response is ignored.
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
                    // LOADGRID carries a table in TableValue, but this case takes no action with
                    // it.
                    case "LOADGRID":
                        break;
                    case "WAITGRID":
                        bEnableEvents = false;
                        Splash.Show("Espere un momento", e.Response.StrValue);
                        break;
                    case "NOWAITGRID":
                        Splash.Hide();
                        break;
                    case "SHOWMSSG":
                        SetProgramMessage(e.Response.MssgGral);
                        System.Windows.Forms.MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "SHOWSPLASH":
                        Splash.Show(e.Response.MssgGral, e.Response.MssgDet);
                        break;
                    case "HIDESPLASH":
                        Splash.Hide();
                        break;
                    case "SHOWLOADING":
                        this.Cursor = System.Windows.Forms.Cursors.WaitCursor;
                        bEnableEvents = false;
                        // SHOWLOADING resets the bar on Splash, not ProgressSplash, and locks the
                        // form until FINISHED or FINALLY clears the gate.
                        Splash.SetProgressValue(0);
                        Splash.Show("Espere un momento", "Procesando...");
                        break;
                    case "PROGRESS":
                        Splash.SetDescription(string.Format("{0}", e.Response.StrValue));
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        Splash.Hide();
                        System.Windows.Forms.MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "MSSGBX":
                        System.Windows.Forms.MessageBox.Show(e.Response.StrValue, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        break;
                    case "SHOWPROGRESS":
                        bEnableEvents = false;
                        ProgressSplash.SetProgressValue(0);
                        ProgressSplash.Show("Exportando Informacion", "Espere un momento...");
                        break;
                    case "HIDEPROGRESS":
                        ProgressSplash.Hide();
                        break;
                    case "PROGRESSEXPORT":
                        ProgressSplash.SetDescription(string.Format("{0}", e.Response.StrValue));
                        // DictionaryList[0] is read as the current count and [1] as the total, and
                        // the percentage uses integer math. For example, 25 of 200 gives 2500 /
                        // 200 = 12. A total of 0 would throw DivideByZeroException.
                        ProgressSplash.SetProgressValue((Convert.ToInt32(e.Response.DictionaryList[0].Value) * 100) / Convert.ToInt32(e.Response.DictionaryList[1].Value));
                        break;
                    case "FINISHED":
                        // FINISHED restores the gate and cursor and hides only Splash. FINALLY
                        // also hides ProgressSplash and clears the status message.
                        bEnableEvents = true;
                        this.Cursor = System.Windows.Forms.Cursors.Default;
                        Splash.Hide();
                        break;
                    case "STARTTIMER":
                        sTpW.Start();
                        this.timer1.Enabled = true;
                        break;
                    case "STOPTIMER":
                        sTpW.Reset();
                        this.timer1.Enabled = false;
                        break;
                    case "FINALLY":
                        bEnableEvents = true;
                        this.Cursor = System.Windows.Forms.Cursors.Default;
                        Splash.Hide();
                        ProgressSplash.Hide();
                        SetProgramMessage("");
                        break;

                    case "PROGRESS2":
                        Splash.SetDescription(string.Format("{0}", e.Response.StrValue));
                        break;

                }
            }
        }
        #endregion Call Back

        #endregion Events

        /// <summary>
        /// Runs on the worker thread started by the export button. It builds the file path from the
        /// satellite, document type, Spanish month name and year, queries the data, and removes the
        /// unchecked columns. It writes sheets of at most 100000 rows and saves the workbook, then
        /// offers to open the file. Only the callback steps and the Invoke call reach the UI
        /// thread; the MessageBox calls run on the worker.
        /// </summary>
        public void ExportToExcel(string FinalFileName, int anio, int mes, bool byFechaPago, bool showCancelados)
        {
            string ArchivoExportado = null;
            try
            {
                // contador counts the rows in the sheet being filled, filaReco is the 1-based
                // position in the whole table, parte numbers the sheets, and contadorHojas tells
                // the later code whether anything was written.
                int contadorHojas = 0;
                int contador = 0;
                int filaReco = 1;
                int parte = 1;
                CLS_gMaestraSAT_BAL Maestra = new CLS_gMaestraSAT_BAL();
                XLWorkbook workbook = null;

                string NombreArchivo = string.Empty;
                if (CurrentSatellite == SatelliteType.AuditaNET) { NombreArchivo = "AuditaNET"; }
                if (CurrentSatellite == SatelliteType.Guardata) { NombreArchivo = "Guardata"; }
                // Example: Recibidos, mes 3 and the year give
                // "<satellite>_COMPLEMENTOSPAGOSRECIBIDOS_Marzo-<year>.xlsx" inside the chosen
                // folder. A mes outside 1 to 12 makes GetMonthName return null, which leaves an
                // empty month part.
                if (tipodocumentopago == invoiceType.Recibidos) { NombreArchivo = string.Format("{0}_COMPLEMENTOSPAGOSRECIBIDOS_{1}-{2}", NombreArchivo, GetMonthName(mes), anio); }
                if (tipodocumentopago == invoiceType.Emitidos) { NombreArchivo = string.Format("{0}_COMPLEMENTOSPAGOSEMITIDOS_{1}-{2}", NombreArchivo, GetMonthName(mes), anio); }

                FinalFileName = System.IO.Path.Combine(FinalFileName, $"{NombreArchivo}.xlsx");
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SHOWLOADING" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = "Consultando Información" });

                DataTable Datos = null;
                DataTable dtRecibosNomina = new DataTable();

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    Datos = CargaReporte(anio, mes, byFechaPago, showCancelados);
                }
                // With SatelliteType.Guardata no query runs and Datos stays null. No sheet is
                // created, so the "no information" message is shown.
                if (CurrentSatellite == SatelliteType.Guardata)
                {
                    m_gMaestraBAL = new LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_gMaestraBAL();
                }

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS", StrValue = "Exportando Información" });

                if (Datos != null && Datos.Rows.Count > 0)
                {
                    workbook = new XLWorkbook();
                    // getColumnsRemove reads the grid, so it is marshalled to the UI thread with
                    // Invoke. It returns the names of the unchecked columns.
                    string[] ColumnasRemover = (string[])this.Invoke(new Func<string[]>(getColumnsRemove));
                    // RemoveColumnByName changes Datos in place and returns that same table, so
                    // dtRecibosNomina and Datos then refer to one object.
                    dtRecibosNomina = RemoveColumnByName(ColumnasRemover, Datos);
                    int limite = 100000;
                    // Pads the month to two digits for the sheet name, for example 3 becomes "03"
                    // and 11 stays "11".
                    string MesTexto = mes.ToString().Length < 2 ? $"0{mes.ToString()}" : mes.ToString();

                    if (dtRecibosNomina.Rows.Count > limite)
                    {
                        // se reparte la informacion en hojas de a lo mas "limite" filas
                        DataTable auxDt = dtRecibosNomina.Clone();
                        // Rows are copied one by one into a clone. The clone is flushed as a new
                        // sheet when it reaches limite rows or when the last row is reached. For
                        // example, 250000 rows give Parte1 and Parte2 with 100000 rows each and
                        // Parte3 with 50000. Exactly 200000 rows flush once at row 200000, because
                        // both conditions hold together.
                        dtRecibosNomina.AsEnumerable().ToList().ForEach(dtrow =>
                        {
                            auxDt.ImportRow(dtrow);
                            contador++;
                            if (contador == limite || filaReco == dtRecibosNomina.Rows.Count)
                            {
                                auxDt.TableName = $"Periodo {anio}-{MesTexto}_-Parte{parte}";
                                workbook.Worksheets.Add(auxDt);
                                // A new clone is needed after each flush because the old table now
                                // belongs to the worksheet just added.
                                auxDt = dtRecibosNomina.Clone();
                                contador = 0;
                                parte++;
                                contadorHojas++;
                            }
                            filaReco++;
                        });
                    }
                    else
                    {
                        dtRecibosNomina.TableName = $"Periodo {anio}-{MesTexto}";
                        workbook.Worksheets.Add(dtRecibosNomina);
                        contadorHojas++;
                        dtRecibosNomina = new DataTable();
                    }
                }

                // With no sheet the path is set to null. ShowFileExport then finds no file and
                // asks nothing, because File.Exists returns false for null.
                if (contadorHojas == 0)
                {
                    System.Windows.Forms.MessageBox.Show("No se encontró información en el periodo seleccionado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    FinalFileName = null;
                }
                if (contadorHojas != 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRESS2", StrValue = "Guardando información en disco" });
                    workbook.SaveAs(FinalFileName);
                    ArchivoExportado = FinalFileName;
                }

                // The "Proceso Finalizado" message below is shown in both cases, after the "no
                // information" message as well as after a save.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                System.Windows.Forms.MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            catch (Exception ex)
            {
                // Errors reach the user through the ERROR step, which restores the gate, hides
                // Splash and shows StrValue.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = $"ExportToExcel: {ex.Message}" });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "FINISHED" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "HIDESPLASH" });
                // Runs after success or failure. ArchivoExportado is set only after SaveAs
                // returns, so a failed save passes null and no open prompt appears.
                ShowFileExport(ArchivoExportado);
            }
        }

        /// <summary>
        /// Left outer join of payment rows (dtPag) with invoice rows (dtFact) on dtFact.UUIDP =
        /// dtPag.UUID. The result has every dtPag column prefixed "P_" and every dtFact column
        /// except UUIDP prefixed "F_". All values become strings, and DBNull becomes "". On any
        /// exception it shows a message and returns null.
        /// </summary>
        DataTable getdtResult(DataTable dtPag, DataTable dtFact)
        {
            try
            {
                DataTable dtResulset = new DataTable();

                //se carga la estructura en el DataTable
                DataColumnCollection columPag = dtPag.Columns;
                foreach (DataColumn item in columPag)
                {
                    // Columns are added without a type, so they are string columns. This is why
                    // every value below is converted with ToString.
                    dtResulset.Columns.Add($"P_{item.ColumnName}");
                }
                DataColumnCollection columFact = dtFact.Columns;
                foreach (DataColumn item in columFact)
                {
                    if (!String.Equals(item.ColumnName, "UUIDP"))
                    {
                        dtResulset.Columns.Add($"F_{item.ColumnName}");
                    }
                }

                if (dtPag != null && dtPag.Rows.Count > 0)
                {
                    foreach (DataRow row in dtPag.Rows)
                    {
                        // The UUID is placed inside single quotes in a DataTable.Select filter. A
                        // payment with three invoice rows sharing its UUID produces three output
                        // rows, each repeating the payment's P_ values.
                        DataRow[] filasDtFact = dtFact.Select($"UUIDP='{row["UUID"].ToString()}'");
                        // carga de pagos sin facturas
                        if (filasDtFact == null || (filasDtFact != null && filasDtFact.Count() == 0))
                        {
                            // A payment with no matching invoice still gets exactly one row, with
                            // every F_ column set to "".
                            DataRow rowADD = dtResulset.NewRow();
                            foreach (DataColumn col in columPag)
                            {
                                rowADD[$"P_{col.ColumnName}"] = row[col.ColumnName] != DBNull.Value ? row[col.ColumnName].ToString() : "";
                            }
                            foreach (DataColumn colFc in columFact)
                            {
                                if (!String.Equals(colFc.ColumnName, "UUIDP"))
                                {
                                    rowADD[$"F_{colFc.ColumnName}"] = "";
                                }
                            }
                            dtResulset.Rows.Add(rowADD);
                        }
                        // carga de pagos con facturas
                        else if (filasDtFact != null && filasDtFact.Count() >= 1)
                        {
                            // One output row for each matching invoice, so the payment data is
                            // duplicated once per invoice.
                            foreach (DataRow filaFactura in filasDtFact)
                            {
                                DataRow rowADD = dtResulset.NewRow();
                                foreach (DataColumn col in columPag)
                                {
                                    rowADD[$"P_{col.ColumnName}"] = row[col.ColumnName] != DBNull.Value ? row[col.ColumnName].ToString() : "";
                                }
                                foreach (DataColumn colFc in columFact)
                                {
                                    if (!String.Equals(colFc.ColumnName, "UUIDP"))
                                    {
                                        rowADD[$"F_{colFc.ColumnName}"] = filaFactura[colFc.ColumnName] != DBNull.Value ? filaFactura[colFc.ColumnName].ToString() : "";
                                    }
                                }
                                dtResulset.Rows.Add(rowADD);
                            }
                        }
                    }
                }

                return dtResulset;
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message + " No se actualizo información.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            return null;
        }

        /// <summary>
        /// Removes each named column that exists and that CanRemove allows, so unknown names and
        /// duplicate names are skipped. The same table is returned after the change, or null after
        /// an error.
        /// </summary>
        DataTable RemoveColumnByName(string[] columnNames, DataTable DtToRemove)
        {
            try
            {
                DataColumnCollection Collumns = DtToRemove.Columns;
                foreach (string column in columnNames)
                {
                    if (Collumns.Contains(column))
                        if (Collumns.CanRemove(Collumns[column]))
                            Collumns.Remove(column);
                }
                return DtToRemove;

            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message + " No se actualizo información.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            return null;
        }
        /// <summary>
        /// Walks the selection grid by visible row index and collects the "Columna" value of every
        /// unchecked row. These are the columns to delete. If every row is checked, the array is
        /// empty.
        /// </summary>
        string[] getColumnsRemove()
        {
            try
            {
                List<string> devolver = new List<string>();
                for (int i = 0; i < this.gridView2.DataRowCount; i++)
                {
                    if (!TempGridCheckMarkSelection2.IsRowSelected(i))
                    {
                        devolver.Add(this.gridView2.GetRowCellValue(i, this.gridView2.Columns["Columna"]).ToString());
                    }
                }
                return devolver.ToArray();
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message + " No se actualizo información.", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            return null;
            
        }
        /// <summary>
        /// Maps 1 to 12 to the Spanish month names used in file names and returns null for any
        /// other number.
        /// </summary>
        private string GetMonthName(int MonthNum)
        {
            switch (MonthNum)
            {
                case 1: return "Enero";
                case 2: return "Febrero";
                case 3: return "Marzo";
                case 4: return "Abril";
                case 5: return "Mayo";
                case 6: return "Junio";
                case 7: return "Julio";
                case 8: return "Agosto";
                case 9: return "Septiembre";
                case 10: return "Octubre";
                case 11: return "Noviembre";
                case 12: return "Diciembre";
                default: return null;
            }
        }
        /// <summary>
        /// Loads an XML file into a new DataSet. On any read error the partly filled set is
        /// disposed and null is returned.
        /// </summary>
        System.Data.DataSet get_xml_data(string File)
        {
            System.Data.DataSet Dataset = null;
            try
            {
                Dataset = new System.Data.DataSet();
                Dataset.ReadXml(File);
            }
            catch (Exception) { Dataset.Dispose(); Dataset = null; }
            finally { }
            return Dataset;
        }
        /// <summary>
        /// Overload that first resolves a project id from the company table for the RFC and the
        /// semester of mes and anio. When the id is positive it fills CONFIG like the other
        /// overload and returns the new system connection string. An id of 0 leaves CONFIG
        /// untouched and returns an empty string.
        /// </summary>
        string VerifySelectProject(int mes, int anio, string RFC, System.Data.DataSet dsCompanies)
        {
            int ProjectId;
            string Opciones_conexion = string.Empty;
            ProjectId = getProjectID(mes, anio, RFC, dsCompanies);
            if (ProjectId > 0)
            {
                CLS_Project Project = new CLS_Project();

                LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo = Project.GetProjectFromSys(System.Convert.ToInt32(ProjectId));
                if (ProjectInfo == null)
                {
                    using (LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service Service = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.Service())
                    {
                        Service.AuthSoapHdValue = new LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.AuthSoapHd();
                        Service.AuthSoapHdValue.UserName = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_USERNAME"));
                        Service.AuthSoapHdValue.Password = CLS_Encryption.Encrypt(CLS_Encryption.AES256_Decrypt("ENCRYPTED_SERVICE_PASSWORD"));

                        LORVAVEX.MINETRA.CoreFoundation.MinetraLicenseService.CLS_ProjectInfo TempInfo = Service.GetProject(System.Convert.ToInt32(ProjectId));
                        if (TempInfo == null)
                        {
                            throw new Exception(string.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", ProjectId));
                        }
                        else
                        {
                            ProjectInfo = new LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo();

                            ProjectInfo.EstuderDatabase = TempInfo.EstuderDatabsase;
                            ProjectInfo.PasswordDatabase = TempInfo.PasswordDatabase;
                            ProjectInfo.EbookDatabase = TempInfo.EbookDatabase;
                            ProjectInfo.PasswordPassword = TempInfo.PasswordPassword;
                            ProjectInfo.ConfigurationName = TempInfo.ConfigurationName;
                            ProjectInfo.PasswordServer = TempInfo.PasswordServer;
                            ProjectInfo.PasswordUser = TempInfo.PasswordUser;
                            ProjectInfo.IdSerial = 0;
                            ProjectInfo.Id = TempInfo.Id;
                            ProjectInfo.LicenseObjectId = TempInfo.LicenseObjectId;
                            ProjectInfo.LicenseSerial = string.Empty;
                        }
                    }
                }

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

                if (!string.IsNullOrEmpty(CONFIG.Username))
                {
                    CONFIG.SystemConnectionString = string.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                    CONFIG.PassConnectionString = string.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                    CONFIG.EstuderConnectionString = string.Format(@"server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
                }
                else
                {
                    CONFIG.SystemConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbSystem.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.PassConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbPass.ToString().Trim(), CONFIG.Server.ToString().Trim());
                    CONFIG.EstuderConnectionString = string.Format("Persist Security Info=False; Integrated Security=True; Initial Catalog={0}; Server={1}", CONFIG.DbEstuder.ToString().Trim(), CONFIG.Server.ToString().Trim());
                }
                CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString;
                CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString;
                CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString;
                CONFIG.CLAVE_SISTEMA = AuditaNET.Properties.Resources.ProgramName;
                Opciones_conexion = CONFIG.SystemConnectionString;
                if (!(SqlHelper.VerifyDatabaseConnection(CONFIG.SystemConnectionString)))
                {
                    throw new Exception(string.Format("No fue posible contectarse al proyecto especificado: {0}", ProjectId));
                }
            }
            return Opciones_conexion;
        }
        /// <summary>
        /// Looks up the first "COMPANIES" row whose RFC matches and reads the project id from a
        /// per-semester column. Months 1 to 6 use "Semestre1_&lt;anio&gt;" and 7 to 12 use
        /// "Semestre2_&lt;anio&gt;", so mes 8 reads Semestre2_ followed by the year. It returns 0
        /// if the table, the row or the column is missing, or if mes is outside 1 to 12.
        /// </summary>
        int getProjectID(int mes, int anio, string RFC, System.Data.DataSet dsCompanies)
        {
            int ProjectId = 0;
            if (dsCompanies != null && dsCompanies.Tables.Count > 0)
            {
                if (dsCompanies.Tables.Contains("COMPANIES"))
                {
                    System.Data.DataRow[] BusqRFC = dsCompanies.Tables["COMPANIES"].Select(string.Format("RFC='{0}'", RFC));
                    if (BusqRFC != null && BusqRFC.Count() > 0)
                    {
                        string columns = string.Empty;
                        switch (mes)
                        {
                            case 1:
                            case 2:
                            case 3:
                            case 4:
                            case 5:
                            case 6:
                                columns = string.Format("Semestre1_{0}", anio);
                                break;
                            case 7:
                            case 8:
                            case 9:
                            case 10:
                            case 11:
                            case 12:
                                columns = string.Format("Semestre2_{0}", anio);
                                break;
                        }

                        if (BusqRFC[0].Table.Columns.Contains(columns))
                        {
                            ProjectId = Convert.ToInt32(BusqRFC[0][columns]);
                        }
                    }
                }
            }
            return ProjectId;
        }
        
        /// <summary>
        /// Resolves a help definition by name and runs it against the given control. It throws if
        /// the id is not positive or if the definition is not found.
        /// </summary>
        void CargaAyuda(object ControlTextBox, string HelpName)
        {
            CLS_HELP Help = new CLS_HELP();
            int HelpId = Help.GetHelpId(HelpName);
            if (HelpId <= 0) throw new Exception(string.Format("No existe la ayuda [{0}] en el proyecto.", HelpName));
            LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo TabEstInfo = Help.GetHelp(HelpId);
            if (TabEstInfo == null)
                throw new Exception(string.Format("No fue posible encontrar la ayuda [{0}].", HelpName));
            CLS_PERFORMHELP Personalized = new CLS_PERFORMHELP(ControlTextBox, TabEstInfo, false, "", 0);
            Personalized.PerformHelp();
        }
        public string CreateNameAndSelectPathFile()
        {
            SaveFileDialog SaveFileLocation = new SaveFileDialog();
            SaveFileLocation.Filter = "Documentos de Excel(*.xlsx)|*.xlsx";
            SaveFileLocation.FilterIndex = 1;
            SaveFileLocation.RestoreDirectory = true;
            SaveFileLocation.Title = "Ingrese el nombre del archivo";
            SaveFileLocation.ShowDialog();
            // Returns the chosen path, or an empty string if the dialog is cancelled.
            return SaveFileLocation.FileName;
        }
        public void ShowFileExport(string FinalFileName)
        {
            // Asks only when the file really exists. Open errors are rethrown as a new exception
            // that carries only the message.
            if (System.IO.File.Exists(FinalFileName))
            {
                if (MessageBox.Show(string.Format("Información exportada, ¿Desea abrir el archivo Excel?"), "Seleccione una opción", System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    try
                    {
                        CLS_Excel.OpenExcelFile(FinalFileName);
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(ex.Message);
                    }

                }
            }
        }

        #region Funciones internas

        private void ExecsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                try
                {
                    if (!(FormIsValid())) return;
                }
                catch (Exception f)
                {
                    MessageBox.Show(f.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
            }
        }
        /// <summary>
        /// Always returns true as written, so the FormIsValid checks in the click handlers never
        /// stop anything.
        /// </summary>
        bool FormIsValid()
        {
            return true;
        }
        /// <summary>
        /// Runs one stored procedure, chosen by satellite, over a date range. It brackets the query
        /// with WAITGRID and STARTTIMER so the splash shows the elapsed time while it runs. It then
        /// fires LOADGRID, NOWAITGRID and STOPTIMER, and always clears the status message in
        /// finally.
        /// </summary>
        private void LoadNomiExcel(DateTime F_Inicial, DateTime F_Final)
        {
            try
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo los datos de comprobantes..." });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = null });

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "WAITGRID", StrValue = "Obteniendo Información..." });
                CLS_MAESTRA Maestra = new CLS_MAESTRA();
                string StoredProcedure = CurrentSatellite == SatelliteType.AuditaNET ? "usp_RPT_AUDITANET_NOMIEXCEL" : "usp_RPT_GUARDATA_NOMIEXCEL";
                System.Collections.Hashtable Parameters = new System.Collections.Hashtable();
                Parameters.Add("@FECHA_I", F_Inicial);
                Parameters.Add("@FECHA_F", F_Final);
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STARTTIMER" });
                // This and CargaReporte pass the same timeout argument of 900 to SqlHelper and
                // connect with CONFIG.SystemConnectionString.
                DataTable Datos = SqlHelper.GetTableFromStoredProcedure(StoredProcedure, Parameters, CONFIG.SystemConnectionString, 900);

                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "LOADGRID", TableValue = Datos });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "NOWAITGRID" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "STOPTIMER" });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", MssgGral = ex.Message });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "PROGRAMMESSAGE", MssgGral = string.Empty });
            }
        }

        void LoadInfo(DateTime Fecha_inicial, DateTime fecha_final, string origen,
            string TDocumento, string RFCEmisor, string RFCReceptor)
        {

        }
        /// <summary>
        /// Counts the days in the range including both ends, for example day 1 to day 10 gives 9 +
        /// 1 = 10. It fires the count as SETTOTALPAG.
        /// </summary>
        private void Paginado(DateTime Fecha_inicial, DateTime fecha_final)
        {
            try
            {
                DateTime fecha_inicial = Fecha_inicial;
                DateTime fecha_fin = fecha_final;
                TimeSpan elapsed = fecha_fin - fecha_inicial;
                int dias = elapsed.Days;
                dias = dias + 1;
                string diasTotales = dias.ToString();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "SETTOTALPAG", StrValue = diasTotales });
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo { StepCustom = "ERROR", StrValue = ex.Message });
            }
        }

        /// <summary>
        /// Runs the payment procedure and the matching invoice procedure with the same four
        /// parameters and joins them through getdtResult. Only SatelliteType.AuditaNET sets
        /// procedure names; for any other value both names stay empty. Failures are rethrown with a
        /// "CargaReporte:" prefix.
        /// </summary>
        DataTable CargaReporte(int anio, int mes, bool byFechaPago, bool showCancelados)
        {
            DataTable dtResulset = null;

            try
            {
                DataTable Datos = new DataTable();
                DataTable DatosFact = new DataTable();

                Datos = null;
                DatosFact = null;

                string StoredProcedure = string.Empty;
                string StoredProcedureFact = string.Empty;

                if (CurrentSatellite == SatelliteType.AuditaNET)
                {
                    if (tipodocumentopago == invoiceType.Recibidos)
                    {
                        StoredProcedure = "usp_RPT_AUDITANET_COMPLEMENTOSPAGOSRECIBIDOS";
                        StoredProcedureFact = "usp_RPT_AUDITANET_FACTURAS_COMPLEMENTOSPAGOSRECIBIDOS";
                    }
                    if (tipodocumentopago == invoiceType.Emitidos)
                    {
                        StoredProcedure = "usp_RPT_AUDITANET_COMPLEMENTOSPAGOSEMITIDOS";
                        StoredProcedureFact = "usp_RPT_AUDITANET_FACTURAS_COMPLEMENTOSPAGOSEMITIDOS";
                    }
                }
                CLS_gMaestraSAT_BAL Maestra = new CLS_gMaestraSAT_BAL();

                System.Collections.Hashtable Parameters = new System.Collections.Hashtable();
                Parameters.Add("@AN_ACT", anio);
                Parameters.Add("@MES", mes);
                // The two flags are sent as "S" or "N" strings, not as bits.
                Parameters.Add("@PORFECHAPAGO", byFechaPago ? "S" : "N");
                Parameters.Add("@VERCANCELADOS", showCancelados ? "S" : "N");

                Datos = SqlHelper.GetTableFromStoredProcedure(StoredProcedure, Parameters, CONFIG.SystemConnectionString, 900);
                DatosFact = SqlHelper.GetTableFromStoredProcedure(StoredProcedureFact, Parameters, CONFIG.SystemConnectionString, 900);

                dtResulset = getdtResult(Datos,DatosFact);

            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("CargaReporte:{0}", ex.Message));
            }

            return dtResulset;
        }

        void LoadInfoPN(DateTime Fecha_inicial, DateTime fecha_final, string origen,
    string TDocumento, string RFCEmisor, string RFCReceptor, string Numero_pagina)
        {

        }

        #endregion Funciones internas

        #region Actions
        /// <summary>
        /// Shows the stopwatch time as zero-padded hh:mm:ss, for example 3725000 ms gives 01:02:05.
        /// DoEvents lets the splash repaint while the tick runs.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            TimeSpan ts = new TimeSpan(0, 0, 0, 0, (int)sTpW.ElapsedMilliseconds);

            string Hour = ts.Hours.ToString().Length < 2 ? $"0{ts.Hours.ToString()}" : ts.Hours.ToString();
            string Minute = ts.Minutes.ToString().Length < 2 ? $"0{ts.Minutes.ToString()}" : ts.Minutes.ToString();
            string Second = ts.Seconds.ToString().Length < 2 ? $"0{ts.Seconds.ToString()}" : ts.Seconds.ToString();

            Splash.SetDescription(string.Format("Tiempo transcurrido: {0}:{1}:{2} -Consultando...", Hour, Minute, Second));
            Application.DoEvents();
        }
        #endregion Actions
        #endregion "Form Code"

        private void PrevsimpleButton_Click(object sender, EventArgs e)
        {

        }

        private void NextsimpleButton_Click(object sender, EventArgs e)
        {

        }

        private void TipoDocumentobuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    CargaAyuda(sender, "AYUDA-TipoComprobante");
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void OrigenbuttonEdit_ButtonClick(object sender, ButtonPressedEventArgs e)
        {

        }

        private void ViewXMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {

        }

        /// <summary>
        /// Prints the checked rows through one report. The first checked row decides between the
        /// receipt and comprobante reports by its Origen, and only that row gets a QR code. All
        /// checked IDs go to the report as one comma-separated string, such as "12,15,20". The
        /// selection is cleared afterwards whether the print worked or not.
        /// </summary>
        private void ViewRPTbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        CLS_ReportBAL bal = new CLS_ReportBAL();
                        CLS_ReportInfo repoInfo;

                        DataRowView Row = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(0);
                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo EntityObject = null;

                        var Bll = new CLS_gMaestraSAT_BAL();
                        EntityObject = Bll.GetEntityObjects(Convert.ToInt32(Row["ID"]));

                        if (string.Equals(EntityObject.Origen.Trim(), "Recibos de Nómina".Trim()))
                            repoInfo = bal.GetReport(this.ReportNamegRecibos);
                        else
                            repoInfo = bal.GetReport(this.ReportNamegComprobante);

                        if (repoInfo == null)
                            throw new Exception("No se ha encontrado el reporte.");


                        System.Collections.ArrayList Parameters = new System.Collections.ArrayList();
                        string comprobantes = string.Empty;

                            for (int i = 0; i < this.TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                DataRowView rowy = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);
                                comprobantes = string.IsNullOrEmpty(comprobantes) ? rowy["ID"].ToString() : $"{comprobantes},{rowy["ID"].ToString()}";
                            }

                        

                        Parameters.Add(comprobantes);

                        LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL qrcode = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL();

                        LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo InfoComprobante = new LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo();
                        CLS_gComproanteSAT_BAL BallComp = new CLS_gComproanteSAT_BAL();
                        InfoComprobante = BallComp.GetEntityObject(EntityObject.ID);
                        if (InfoComprobante != null)
                        {
                            // The QR code is stored under the key pair (99, ID) and removed with
                            // the same pair after PerformReport. An exception in between skips
                            // DeleteQRCode and leaves it stored.
                            qrcode.BuildAndInsertQRCode(99, EntityObject.ID, EntityObject.Total, EntityObject.TipoDeCambio, EntityObject.VersionCFDI, InfoComprobante.SelloCFD, EntityObject.RFCEmisor, EntityObject.RFCReceptor, EntityObject.uuid, 2);
                        }

                        
                        CLS_Report Report = new CLS_Report();
                        Report.PerformReport(repoInfo.Id, Parameters, 0);
                        qrcode.DeleteQRCode(99, EntityObject.ID);
                    }
                }
                catch (Exception ex)
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    this.TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Writes one "&lt;uuid&gt;.xml" file per checked row into the chosen folder and logs each
        /// download.
        /// </summary>
        private void XMLbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog SelectedFolder = new FolderBrowserDialog();
                        SelectedFolder.ShowDialog();
                        string FinalFileName = SelectedFolder.SelectedPath;
                        if (!string.IsNullOrEmpty(FinalFileName))
                        {


                                for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                                {
                                    CLS_gMaestraInfo EntityObject = null;
                                    DataRowView Row = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);
                                    CLS_gMaestraSAT_BAL Bll = new CLS_gMaestraSAT_BAL();
                                    EntityObject = Bll.GetEntityObjects(Convert.ToInt32(Row["ID"]));

                                // A uuid longer than 36 characters makes the XML come from
                                // GetGenericXML instead of the stored field.
                                if (EntityObject.uuid.Length > 36)
                                {
                                    EntityObject.XML = Bll.GetGenericXML(EntityObject.uuid);
                                }

                                if (EntityObject != null)
                                    {
                                        string SelectedXML = EntityObject.XML.Trim();
                                        // Removes whitespace between tags, so "</a>\n  <b>"
                                        // becomes "</a><b>". Text inside elements is left
                                        // unchanged.
                                        SelectedXML = Regex.Replace(SelectedXML, @">\s+<", @"><");
                                        System.IO.StreamWriter Writer = new System.IO.StreamWriter(System.IO.Path.Combine(FinalFileName, string.Format("{0}.xml", EntityObject.uuid)));
                                        Writer.Write(SelectedXML);
                                        Writer.Close();
                                        CLS_Bitacora_BAL.pushBitacoraSAT("Descargas de XML", string.Format("{0}-{1}.xml", EntityObject.Serie, EntityObject.Folio), "", 0, "Descarga OK", EntityObject.Origen,"");
                                    }
                                }

                        }

                        MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                }
                catch (Exception ex)
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                }
                finally
                {
                    TempGridCheckMarkSelection.ClearSelection();
                    bEnableEvents = true;
                    this.Cursor = Cursors.Default;

                }
            }
        }

        private void DownloadPDFBarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;
                try
                {
                    if (TempGridCheckMarkSelection.SelectedCount > 0)
                    {
                        FolderBrowserDialog SelectedFolder = new FolderBrowserDialog();
                        SelectedFolder.ShowDialog();
                        string FinalFileName = SelectedFolder.SelectedPath;
                        if (!string.IsNullOrEmpty(FinalFileName))
                        {
                            Splash.Show("Espere un momento", "Exportando PDF");
                            CLS_ReportBAL bal = new CLS_ReportBAL();
                            CLS_ReportInfo repoCompInfo = bal.GetReport(this.ReportNamegComprobante);
                            CLS_ReportInfo repoReciboInfo = bal.GetReport(this.ReportNamegRecibos);
                            string reportPathRecibo = bal.GetRPTFilePath(System.IO.Path.Combine(Application.StartupPath, "RPT"), repoReciboInfo.Id);
                            string reportPathComp = bal.GetRPTFilePath(System.IO.Path.Combine(Application.StartupPath, "RPT"), repoCompInfo.Id);

                            
                            // Both reports are loaded even if every row uses only one of them.
                            // GetReport must find both names, because their Id values are read
                            // above.
                            CrystalDecisions.CrystalReports.Engine.ReportDocument rdRecibo = CLS_Report.LoadRPT(reportPathRecibo, null);
                            CrystalDecisions.CrystalReports.Engine.ReportDocument rdComp = CLS_Report.LoadRPT(reportPathComp, null);
                            


                            for (int i = 0; i < TempGridCheckMarkSelection.SelectedCount; i++)
                            {
                                Splash.SetDescription(string.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                DataRowView Row = (DataRowView)this.TempGridCheckMarkSelection.GetSelectedRow(i);
                                var Bll = new CLS_gMaestraSAT_BAL();

                                Splash.SetDescription(string.Format("{0} de {1}", i + 1, TempGridCheckMarkSelection.SelectedCount));
                                
                                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo EntityObject = Bll.GetEntityObjects(Convert.ToInt32(Row["ID"]));

                                    string fileName = $"{EntityObject.uuid}.PDF";
                                    string ptah = System.IO.Path.Combine(SelectedFolder.SelectedPath, fileName);

                                    LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL qrcode = new LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_QRCodeBAL();

                                    CLS_gComproanteSAT_BAL BallComp = new CLS_gComproanteSAT_BAL();
                                    LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo InfoComprobante = BallComp.GetEntityObject(EntityObject.ID);
                                    if (InfoComprobante != null)
                                    {
                                        qrcode.BuildAndInsertQRCode(99, EntityObject.ID, EntityObject.Total, EntityObject.TipoDeCambio, EntityObject.VersionCFDI, InfoComprobante.SelloCFD, EntityObject.RFCEmisor, EntityObject.RFCReceptor, EntityObject.uuid, 2);
                                    }

                                    if (EntityObject.IdPDF > 0)
                                    {
                                        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo FileAttachments = new LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_FileAttachInfo();
                                        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach Folder = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_FileAttach();
                                        FileAttachments = Folder.GetFileAttach(EntityObject.IdPDF, true);
                                        if (FileAttachments != null && FileAttachments.Id > 0)
                                        {
                                            LORVAVEX.EVRERA.BusinessLayer.CLS_FileAccess.WriteFile(ptah, FileAttachments.FileData);
                                            LORVAVEX.MINETRA.Satelites.Facturak.Business.CLS_BitacoraBAL.PushBitacora("Descargas de PDF", string.Format("{0}{1}.pdf", EntityObject.Serie, EntityObject.Folio), "", 0, "Descarga OK", EntityObject.Origen, "");
                                        }
                                    }
                                    else
                                    {
                                        CrystalDecisions.CrystalReports.Engine.ReportDocument rd = null;

                                        if (string.Equals(EntityObject.Origen.Trim(), "Recibos de Nómina".Trim()))
                                            rd = rdRecibo;
                                        else
                                            rd = rdComp;

                                        rd.SetParameterValue("@gMaestraIds", EntityObject.ID.ToString());
                                        rd.ExportToDisk(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, ptah);
                                    }

                                    // Removes the QR code inserted for this row. It runs on both
                                    // the attachment path and the rendering path.
                                    qrcode.DeleteQRCode(99, EntityObject.ID);

                            }


                            // The reports are closed only on the success path; the catch block
                            // hides the splash and shows the error.
                            rdRecibo.Close();
                            rdRecibo.Dispose();
                            rdRecibo = null;


                            rdComp.Close();
                            rdComp.Dispose();
                            rdComp = null;

                            Splash.Hide();

                            MessageBox.Show("Archivos descargados.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Splash.Hide();
                    MessageBox.Show($"DownloadPDFbarButtonItem_ItemClick: {ex.Message}", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    this.Cursor = Cursors.Default;
                    bEnableEvents = true;
                }
            }


        }

        private void SearchByUUIDbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            // Opens the search form as a modal dialog fixed to its AuditaNET satellite value,
            // disposed when it closes.
            using (xANC730010 Form = new xANC730010())
            {
                Form.CurrentSatellite = xANC730010.SatelliteType.AuditaNET;
                Form.ShowDialog();
            }
        }

        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components = null;
        private DevExpress.XtraBars.BarButtonItem barButtonItem1;
        private DevExpress.XtraBars.Ribbon.RibbonPage ribbonPage1;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup2;
        private DevExpress.XtraBars.Ribbon.RibbonPageGroup ribbonPageGroup1;
        private DevExpress.XtraBars.BarButtonItem barButtonItem2;
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup Root;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem2;
        private System.Windows.Forms.Timer timer1;
        private DevExpress.XtraGrid.GridControl gridControl2;
        private DevExpress.XtraGrid.Views.Grid.GridView gridView2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem12;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem13;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpaceItem3;
        private DevExpress.XtraEditors.SpinEdit AniospinEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem3;
        private DevExpress.XtraEditors.ComboBoxEdit MescomboBoxEdit;
        private DevExpress.XtraEditors.CheckEdit byFechaPagocheckEdit;
        private DevExpress.XtraEditors.CheckEdit showCanceledcheckEdit;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem2;
        private DevExpress.XtraLayout.LayoutControlItem layoutControlItem4;

        /// <summary>
        /// Disposes the designer's component container, which holds timer1, then lets the base form
        /// release the rest.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout code. It adds the single "Exportar a Excel" ribbon button, wired to
        /// barButtonItem2_ItemClick. It also lays out the year, month, two check boxes and the
        /// column grid, and wires timer1_Tick and the Load handler.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(xANU400010));
            this.ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage();
            this.ribbonPageGroup2 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.barButtonItem2 = new DevExpress.XtraBars.BarButtonItem();
            this.barButtonItem1 = new DevExpress.XtraBars.BarButtonItem();
            this.ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup();
            this.layoutControl1 = new DevExpress.XtraLayout.LayoutControl();
            this.labelControl1 = new DevExpress.XtraEditors.LabelControl();
            this.gridControl2 = new DevExpress.XtraGrid.GridControl();
            this.gridView2 = new DevExpress.XtraGrid.Views.Grid.GridView();
            this.AniospinEdit = new DevExpress.XtraEditors.SpinEdit();
            this.MescomboBoxEdit = new DevExpress.XtraEditors.ComboBoxEdit();
            this.byFechaPagocheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.showCanceledcheckEdit = new DevExpress.XtraEditors.CheckEdit();
            this.Root = new DevExpress.XtraLayout.LayoutControlGroup();
            this.layoutControlItem12 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem13 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem3 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem3 = new DevExpress.XtraLayout.LayoutControlItem();
            this.emptySpaceItem2 = new DevExpress.XtraLayout.EmptySpaceItem();
            this.layoutControlItem1 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem2 = new DevExpress.XtraLayout.LayoutControlItem();
            this.layoutControlItem4 = new DevExpress.XtraLayout.LayoutControlItem();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).BeginInit();
            this.ClientPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).BeginInit();
            this.layoutControl1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridControl2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniospinEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.byFechaPagocheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.showCanceledcheckEdit.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).BeginInit();
            this.SuspendLayout();
            // 
            // RibbonControl
            // 
            this.RibbonControl.ApplicationButtonImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("RibbonControl.ApplicationButtonImageOptions.Image")));
            this.RibbonControl.ExpandCollapseItem.Id = 0;
            this.RibbonControl.Items.AddRange(new DevExpress.XtraBars.BarItem[] {
            this.barButtonItem1,
            this.barButtonItem2});
            this.RibbonControl.MaxItemId = 16;
            this.RibbonControl.Pages.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPage[] {
            this.ribbonPage1});
            this.RibbonControl.SearchEditItem.Alignment = DevExpress.XtraBars.BarItemLinkAlignment.Right;
            this.RibbonControl.SearchEditItem.EditWidth = 150;
            this.RibbonControl.SearchEditItem.Id = -5000;
            this.RibbonControl.SearchEditItem.ImageOptions.AllowGlyphSkinning = DevExpress.Utils.DefaultBoolean.True;
            this.RibbonControl.Size = new System.Drawing.Size(437, 130);
            this.RibbonControl.Toolbar.ShowCustomizeItem = false;
            // 
            // ClientPanel
            // 
            this.ClientPanel.Controls.Add(this.layoutControl1);
            this.ClientPanel.Location = new System.Drawing.Point(0, 130);
            this.ClientPanel.Size = new System.Drawing.Size(437, 291);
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
            // ribbonPage1
            // 
            this.ribbonPage1.Groups.AddRange(new DevExpress.XtraBars.Ribbon.RibbonPageGroup[] {
            this.ribbonPageGroup2});
            this.ribbonPage1.Name = "ribbonPage1";
            this.ribbonPage1.Text = "General";
            // 
            // ribbonPageGroup2
            // 
            this.ribbonPageGroup2.ItemLinks.Add(this.barButtonItem2);
            this.ribbonPageGroup2.Name = "ribbonPageGroup2";
            this.ribbonPageGroup2.Text = "Herramientas";
            // 
            // barButtonItem2
            // 
            this.barButtonItem2.Caption = "Exportar a Excel";
            this.barButtonItem2.Id = 10;
            this.barButtonItem2.ImageOptions.Image = ((System.Drawing.Image)(resources.GetObject("barButtonItem2.ImageOptions.Image")));
            this.barButtonItem2.ImageOptions.LargeImage = ((System.Drawing.Image)(resources.GetObject("barButtonItem2.ImageOptions.LargeImage")));
            this.barButtonItem2.Name = "barButtonItem2";
            this.barButtonItem2.ItemClick += new DevExpress.XtraBars.ItemClickEventHandler(this.barButtonItem2_ItemClick);
            // 
            // barButtonItem1
            // 
            this.barButtonItem1.Caption = "barButtonItem1";
            this.barButtonItem1.Id = 9;
            this.barButtonItem1.Name = "barButtonItem1";
            // 
            // ribbonPageGroup1
            // 
            this.ribbonPageGroup1.ItemLinks.Add(this.barButtonItem1);
            this.ribbonPageGroup1.Name = "ribbonPageGroup1";
            this.ribbonPageGroup1.Text = "ribbonPageGroup1";
            // 
            // layoutControl1
            // 
            this.layoutControl1.Controls.Add(this.labelControl1);
            this.layoutControl1.Controls.Add(this.gridControl2);
            this.layoutControl1.Controls.Add(this.AniospinEdit);
            this.layoutControl1.Controls.Add(this.MescomboBoxEdit);
            this.layoutControl1.Controls.Add(this.byFechaPagocheckEdit);
            this.layoutControl1.Controls.Add(this.showCanceledcheckEdit);
            this.layoutControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.layoutControl1.Location = new System.Drawing.Point(0, 0);
            this.layoutControl1.Name = "layoutControl1";
            this.layoutControl1.Root = this.Root;
            this.layoutControl1.Size = new System.Drawing.Size(437, 291);
            this.layoutControl1.TabIndex = 24;
            this.layoutControl1.Text = "layoutControl1";
            // 
            // labelControl1
            // 
            this.labelControl1.Location = new System.Drawing.Point(12, 127);
            this.labelControl1.Name = "labelControl1";
            this.labelControl1.Size = new System.Drawing.Size(201, 13);
            this.labelControl1.StyleController = this.layoutControl1;
            this.labelControl1.TabIndex = 35;
            this.labelControl1.Text = "Selección de columnas a exportar a Excel.";
            // 
            // gridControl2
            // 
            this.gridControl2.Location = new System.Drawing.Point(12, 144);
            this.gridControl2.MainView = this.gridView2;
            this.gridControl2.MenuManager = this.RibbonControl;
            this.gridControl2.Name = "gridControl2";
            this.gridControl2.Size = new System.Drawing.Size(413, 135);
            this.gridControl2.TabIndex = 34;
            this.gridControl2.ViewCollection.AddRange(new DevExpress.XtraGrid.Views.Base.BaseView[] {
            this.gridView2});
            // 
            // gridView2
            // 
            this.gridView2.GridControl = this.gridControl2;
            this.gridView2.Name = "gridView2";
            this.gridView2.OptionsBehavior.Editable = false;
            this.gridView2.OptionsBehavior.ReadOnly = true;
            this.gridView2.OptionsCustomization.AllowFilter = false;
            this.gridView2.OptionsFilter.AllowFilterEditor = false;
            this.gridView2.OptionsView.ShowGroupPanel = false;
            // 
            // AniospinEdit
            // 
            this.AniospinEdit.EditValue = new decimal(new int[] {
            0,
            0,
            0,
            0});
            this.AniospinEdit.Location = new System.Drawing.Point(34, 12);
            this.AniospinEdit.MenuManager = this.RibbonControl;
            this.AniospinEdit.Name = "AniospinEdit";
            this.AniospinEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.AniospinEdit.Properties.Mask.EditMask = "F00";
            this.AniospinEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.AniospinEdit.Size = new System.Drawing.Size(291, 20);
            this.AniospinEdit.StyleController = this.layoutControl1;
            this.AniospinEdit.TabIndex = 36;
            // 
            // MescomboBoxEdit
            // 
            this.MescomboBoxEdit.Location = new System.Drawing.Point(34, 36);
            this.MescomboBoxEdit.MenuManager = this.RibbonControl;
            this.MescomboBoxEdit.Name = "MescomboBoxEdit";
            this.MescomboBoxEdit.Properties.Buttons.AddRange(new DevExpress.XtraEditors.Controls.EditorButton[] {
            new DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)});
            this.MescomboBoxEdit.Properties.Items.AddRange(new object[] {
            "Enero",
            "Febrero",
            "Marzo",
            "Abril",
            "Mayo",
            "Junio",
            "Julio",
            "Agosto",
            "Septiembre",
            "Octubre",
            "Noviembre",
            "Diciembre"});
            this.MescomboBoxEdit.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor;
            this.MescomboBoxEdit.Size = new System.Drawing.Size(291, 20);
            this.MescomboBoxEdit.StyleController = this.layoutControl1;
            this.MescomboBoxEdit.TabIndex = 37;
            // 
            // byFechaPagocheckEdit
            // 
            this.byFechaPagocheckEdit.Location = new System.Drawing.Point(12, 60);
            this.byFechaPagocheckEdit.MenuManager = this.RibbonControl;
            this.byFechaPagocheckEdit.Name = "byFechaPagocheckEdit";
            this.byFechaPagocheckEdit.Properties.Caption = "Busqueda por Fecha Pago";
            this.byFechaPagocheckEdit.Size = new System.Drawing.Size(313, 19);
            this.byFechaPagocheckEdit.StyleController = this.layoutControl1;
            this.byFechaPagocheckEdit.TabIndex = 38;
            // 
            // showCanceledcheckEdit
            // 
            this.showCanceledcheckEdit.EditValue = true;
            this.showCanceledcheckEdit.Location = new System.Drawing.Point(12, 83);
            this.showCanceledcheckEdit.MenuManager = this.RibbonControl;
            this.showCanceledcheckEdit.Name = "showCanceledcheckEdit";
            this.showCanceledcheckEdit.Properties.Caption = "Mostrar Cancelados";
            this.showCanceledcheckEdit.Size = new System.Drawing.Size(313, 19);
            this.showCanceledcheckEdit.StyleController = this.layoutControl1;
            this.showCanceledcheckEdit.TabIndex = 39;
            // 
            // Root
            // 
            this.Root.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.True;
            this.Root.GroupBordersVisible = false;
            this.Root.Items.AddRange(new DevExpress.XtraLayout.BaseLayoutItem[] {
            this.layoutControlItem12,
            this.layoutControlItem13,
            this.emptySpaceItem3,
            this.layoutControlItem3,
            this.emptySpaceItem2,
            this.layoutControlItem1,
            this.layoutControlItem2,
            this.layoutControlItem4});
            this.Root.Name = "Root";
            this.Root.Size = new System.Drawing.Size(437, 291);
            this.Root.TextVisible = false;
            // 
            // layoutControlItem12
            // 
            this.layoutControlItem12.Control = this.gridControl2;
            this.layoutControlItem12.Location = new System.Drawing.Point(0, 132);
            this.layoutControlItem12.MinSize = new System.Drawing.Size(104, 24);
            this.layoutControlItem12.Name = "layoutControlItem12";
            this.layoutControlItem12.Size = new System.Drawing.Size(417, 139);
            this.layoutControlItem12.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom;
            this.layoutControlItem12.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem12.TextVisible = false;
            // 
            // layoutControlItem13
            // 
            this.layoutControlItem13.Control = this.labelControl1;
            this.layoutControlItem13.Location = new System.Drawing.Point(0, 115);
            this.layoutControlItem13.Name = "layoutControlItem13";
            this.layoutControlItem13.Size = new System.Drawing.Size(417, 17);
            this.layoutControlItem13.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem13.TextVisible = false;
            // 
            // emptySpaceItem3
            // 
            this.emptySpaceItem3.AllowHotTrack = false;
            this.emptySpaceItem3.Location = new System.Drawing.Point(0, 94);
            this.emptySpaceItem3.Name = "emptySpaceItem3";
            this.emptySpaceItem3.Size = new System.Drawing.Size(417, 21);
            this.emptySpaceItem3.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem3
            // 
            this.layoutControlItem3.Control = this.AniospinEdit;
            this.layoutControlItem3.Location = new System.Drawing.Point(0, 0);
            this.layoutControlItem3.Name = "layoutControlItem3";
            this.layoutControlItem3.Size = new System.Drawing.Size(317, 24);
            this.layoutControlItem3.Text = "Año";
            this.layoutControlItem3.TextSize = new System.Drawing.Size(19, 13);
            // 
            // emptySpaceItem2
            // 
            this.emptySpaceItem2.AllowHotTrack = false;
            this.emptySpaceItem2.Location = new System.Drawing.Point(317, 0);
            this.emptySpaceItem2.Name = "emptySpaceItem2";
            this.emptySpaceItem2.Size = new System.Drawing.Size(100, 94);
            this.emptySpaceItem2.TextSize = new System.Drawing.Size(0, 0);
            // 
            // layoutControlItem1
            // 
            this.layoutControlItem1.Control = this.MescomboBoxEdit;
            this.layoutControlItem1.Location = new System.Drawing.Point(0, 24);
            this.layoutControlItem1.Name = "layoutControlItem1";
            this.layoutControlItem1.Size = new System.Drawing.Size(317, 24);
            this.layoutControlItem1.Text = "Mes";
            this.layoutControlItem1.TextSize = new System.Drawing.Size(19, 13);
            // 
            // layoutControlItem2
            // 
            this.layoutControlItem2.Control = this.byFechaPagocheckEdit;
            this.layoutControlItem2.Location = new System.Drawing.Point(0, 48);
            this.layoutControlItem2.Name = "layoutControlItem2";
            this.layoutControlItem2.Size = new System.Drawing.Size(317, 23);
            this.layoutControlItem2.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem2.TextVisible = false;
            // 
            // layoutControlItem4
            // 
            this.layoutControlItem4.Control = this.showCanceledcheckEdit;
            this.layoutControlItem4.Location = new System.Drawing.Point(0, 71);
            this.layoutControlItem4.Name = "layoutControlItem4";
            this.layoutControlItem4.Size = new System.Drawing.Size(317, 23);
            this.layoutControlItem4.TextSize = new System.Drawing.Size(0, 0);
            this.layoutControlItem4.TextVisible = false;
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // xANU400010
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(437, 452);
            this.IconOptions.Icon = ((System.Drawing.Icon)(resources.GetObject("xANU400010.IconOptions.Icon")));
            this.Name = "xANU400010";
            this.Text = "xANU400010";
            this.Load += new System.EventHandler(this.xANU400010_Load);
            ((System.ComponentModel.ISupportInitialize)(this.RibbonControl)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ClientPanel)).EndInit();
            this.ClientPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.GeneralSmallImageCollection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RepositoryItemProgressBar1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControl1)).EndInit();
            this.layoutControl1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gridControl2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gridView2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AniospinEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MescomboBoxEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.byFechaPagocheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.showCanceledcheckEdit.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.Root)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem12)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem13)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem3)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.emptySpaceItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.layoutControlItem4)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
