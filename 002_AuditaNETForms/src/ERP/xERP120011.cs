/*
 * Loads payment layout files into a grid on background threads, bulk-imports the rows into the
 * database, reconciles them, and can export the grid or write text reports of unreconciled
 * payments. Ribbon clicks build a fresh CLS_PagosERP loader and hand a new thread to the shared
 * CLS_BackgroundCallBack. Worker code reports progress by firing step codes such as BEGIN,
 * REFRESHSOURCE, ERROR, FINISHED and FINISHEDALL, which CallBack_GralCallBack turns into splash,
 * grid and message-box updates. The bEnableEvents flag is shared state: the import, export,
 * settings and folder handlers skip their work while it is false, BEGIN clears it, and ERROR,
 * FINISHED and FINISHEDALL set it again. The public flags must be set before the form loads,
 * because the load handler reads them; in automatic mode loading starts at once and the form
 * closes itself when it finishes or fails.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraBars;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP;
using LORVAVEX.EVRERA.BackgroundTask;
using DevExpress.XtraPrinting;
using DevExpress.Export;
using System.Data;

namespace AuditaNET.Forms.ERP
{
    public partial class xERP120011 : LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm
    {
        /// <summary>
        /// Reads the single configuration record; it is loaded in LoadConfig and read again after
        /// the settings dialog closes.
        /// </summary>
        CLS_ConfigERP_BAL ConfigBAL;
        /// <summary>
        /// Current folder configuration, or null when no record exists; it is passed into every new
        /// CLS_PagosERP loader.
        /// </summary>
        LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP.CLS_ConfigERPInfo ConfigInfo;
        LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL CompanyBAL;
        /// <summary>
        /// Company data whose Rfc is compared with the first row's RFCEmisor to choose between tipo
        /// "P" and "C", and which is shown in the header label.
        /// </summary>
        LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompanyInfo;
        /// <summary>
        /// Single callback shared by every background job; its GralCallBack event is wired once in
        /// the load handler, so every job reports through CallBack_GralCallBack.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash LoadingSplash;
        /// <summary>
        /// Loader holding dtLayoutPagos, dtEmpresas and resultInfo between the load step and the
        /// import step. It is replaced on every load click, so an import always works on the most
        /// recent load.
        /// </summary>
        AuditaNET.Classes.CLS_PagosERP LoadPagosERP;
        CLS_PagosERP_BAL PagosERPBAL;
        /// <summary>
        /// When true, the load handler starts loading by itself, confirmation dialogs are skipped,
        /// and the form closes on ERROR or FINISHEDALL.
        /// </summary>
        public bool IsAutomatic = false;
        /// <summary>
        /// When true, FINISHEDALL writes the grid to a timestamped .xls log through SaveLogToFile.
        /// </summary>
        public bool SaveLog = false;
        /// <summary>
        /// Selects the per-company path in LoadFiles and ImportData; it only takes effect when the
        /// loader's dtEmpresas has rows.
        /// </summary>
        public bool Multiempresa = false;
        /// <summary>
        /// Read only by ConciliaAuto, which reconciles clients with type "C" when this is set.
        /// </summary>
        public bool ConciliaClientes = false;
        /// <summary>
        /// Read only by ConciliaAuto, which reconciles providers with type "P" when this is set.
        /// </summary>
        public bool ConciliaProveedores = false;
        /// <summary>
        /// Makes the unissued-payments button visible on load. It is also passed to automatic
        /// reconciliation and triggers the per-company report in the multi-company import.
        /// </summary>
        public bool SavePaymentsNotIssued { get; set; }
        /// <summary>
        /// Document type shared between methods: "P" or "C" from the RFC comparison, or the first
        /// row's upper-cased OrigenComprobante in ImportarDatos.
        /// </summary>
        public string tipo { get; set; }
        /// <summary>
        /// In automatic mode, runs ConciliaAuto after every file in the folder has been imported.
        /// </summary>
        public bool SaveResult { get; set; }

        public xERP120011()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Order matters here. LoadConfig fills the paths and company, and CallBack and
        /// LoadingSplash must exist before PagosERPBAL gets the callback and before the automatic
        /// click fires. If any step throws, the message is shown and the later steps are skipped.
        /// </summary>
        private void xERP120010_Load(object sender, EventArgs e)
        {
            try
            {

                // Puts the form's Name into the inherited status-bar item.
                BarStaticItem barst = (BarStaticItem)FormNameBarStaticItem;
                barst.Caption = this.Name;

                LoadConfig();

                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);

                LoadingSplash = new LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash(this, LORVAVEX.EVRERA.Controls.CTRL_LoadingSplash.eLoadingType.Normal);

                PagosERPBAL = new CLS_PagosERP_BAL();
                PagosERPBAL.CallBack = CallBack;

                // The designer hides this button; it is shown only when the caller asked for
                // unissued-payment reports.
                if (SavePaymentsNotIssued)
                {
                    NoCRPBarButtonItem.Visibility = BarItemVisibility.Always;
                }
                // PerformClick runs the same handler as a user click, so automatic runs take the
                // CargarbarButtonItem path with the folder from the configuration.
                if (IsAutomatic)
                {
                    CargarbarButtonItem.PerformClick();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("xERP120010_Load: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }

        }

        /// <summary>
        /// Loads every file in the input folder. A new loader gets the current flags, configuration
        /// and company, the grid is cleared, and the folder path is read from the editor on the UI
        /// thread before the worker thread starts, so the thread receives a plain string.
        /// </summary>
        private void CargarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            string filesPath;
            try
            {
                LoadPagosERP = new AuditaNET.Classes.CLS_PagosERP()
                {
                    EsMultiempresa = this.Multiempresa,
                    ConfigInfo = this.ConfigInfo,
                    CompanyInfo = this.CompanyInfo,
                    CallBack = this.CallBack
                };
                LayoutGridControl.DataSource = null;
                filesPath = TxtbuttonEdit.Text;
                CallBack.RunMethod(new System.Threading.Thread(() => LoadFiles(filesPath)));
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("CargarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Loads files the user picks instead of a folder. The selected paths are joined with "|",
        /// so picking a.txt and b.xlsx passes "a.txt|b.xlsx" with IsFile true to the loader's own
        /// LoadFiles. Cancelling the dialog, or choosing nothing, leaves the grid empty and starts
        /// no thread.
        /// </summary>
        private void LoadFileBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            string[] FilePath;
            try
            {
                LayoutGridControl.DataSource = null;
                FilePath = LORVAVEX.MINETRA.WinForms.Common.Classes.CLS_FileAccess.PerformOpenFileDialog("Cargar archivos", "Archivo txt (*.txt)|*.txt|Archivo Excel (*.xls,*.xlsx)|*.xls;*.xlsx", ".txt", true);
                if (FilePath != null && FilePath.Length > 0)
                {
                    LoadPagosERP = new AuditaNET.Classes.CLS_PagosERP()
                    {
                        EsMultiempresa = this.Multiempresa,
                        ConfigInfo = this.ConfigInfo,
                        CompanyInfo = this.CompanyInfo,
                        CallBack = this.CallBack
                    };
                    LayoutGridControl.DataSource = null;
                    string filesPath = TxtbuttonEdit.Text;
                    CallBack.RunMethod(new System.Threading.Thread(() => LoadPagosERP.LoadFiles(string.Join("|", FilePath), true)));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ImportarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        private void ImportarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Ignored while a background job is running, because BEGIN clears bEnableEvents
                // until ERROR, FINISHED or FINISHEDALL sets it again.
                if (this.bEnableEvents)
                {
                    CallBack.RunMethod(new System.Threading.Thread(() => ImportData()));
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ImportarbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// Runs the unissued-payments report on a worker thread. Errors raised inside the report
        /// are handled there, so this catch only sees failures that occur while starting the
        /// thread.
        /// </summary>
        private void NoCRPBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                CallBack.RunMethod(new System.Threading.Thread(() => GenerateReportNoCRP()));
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("NoCRPBarButtonItem_ItemClick: {0}", ex.Message));
            }
        }
        private void ExcelBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            bool guardTaken = false;
            try
            {
                // bEnableEvents works as a re-entry guard. The finally block sets it back to true
                // when this handler took it, even when the export fails.
                if (this.bEnableEvents)
                {
                    guardTaken = true;
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;
                    using (var dialog = new SaveFileDialog())
                    {
                        dialog.Filter = "Excel (2010) (.xlsx)|*.xlsx";
                        if (dialog.ShowDialog() != DialogResult.Cancel)
                        {
                            ExportToExceltoPdf(dialog.FileName, LayoutGridView, LayoutGridControl, false);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(String.Format("ExportarbarButtonItem_ItemClick: {0}", ex.Message));
            }
            finally
            {
                if (guardTaken)
                    this.bEnableEvents = true;
                this.Cursor = Cursors.Default;
            }
        }
        /// <summary>
        /// Opens the configuration window modally, then re-reads the configuration so the three
        /// path editors show any saved change. A null record leaves the editors unchanged.
        /// </summary>
        private void SettingbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (this.bEnableEvents)
            {
                try
                {
                    // The guard and wait cursor are restored in finally, even when the dialog or
                    // the reload fails.
                    this.bEnableEvents = false;
                    this.Cursor = Cursors.WaitCursor;

                    xERP110010 Form = new xERP110010();
                    Form.ShowDialog();
                    ConfigInfo = ConfigBAL.GetEntityObjectTopOne();
                    if (ConfigInfo != null)
                    {
                        TxtbuttonEdit.Text = ConfigInfo.TxtPath;
                        CorrectosbuttonEdit.Text = ConfigInfo.ExitososPath;
                        ErrorbuttonEdit.Text = ConfigInfo.ErroresPath;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("SettingbarButtonItem_ItemClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Lets the user choose the input folder. The guard stops a second dialog from opening
        /// while one is already open, and cancelling keeps the current text.
        /// </summary>
        private void TxtbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {

                    if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                    {
                        this.TxtbuttonEdit.Text = folderBrowserDialog1.SelectedPath;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("TxtbuttonEdit_ButtonClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Same pattern as the input-folder picker, for the folder of files imported correctly; it
        /// shares the one FolderBrowserDialog, so its last selected path carries over between
        /// editors.
        /// </summary>
        private void CorrectosbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {

                    if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                    {
                        CorrectosbuttonEdit.Text = folderBrowserDialog1.SelectedPath;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("CorrectosbuttonEdit_ButtonClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Same pattern for the folder that receives files imported with errors.
        /// </summary>
        private void ErrorbuttonEdit_ButtonClick(object sender, DevExpress.XtraEditors.Controls.ButtonPressedEventArgs e)
        {
            if (this.bEnableEvents)
            {
                this.bEnableEvents = false;
                this.Cursor = Cursors.WaitCursor;

                try
                {

                    if (folderBrowserDialog1.ShowDialog() == DialogResult.OK)
                    {
                        this.ErrorbuttonEdit.Text = folderBrowserDialog1.SelectedPath;
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(String.Format("ErrorbuttonEdit_ButtonClick: {0}", ex.Message), "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                finally
                {
                    this.bEnableEvents = true;
                    this.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Colours rows from two fields of the bound table. HasError reads a data field that has no
        /// grid column; a null value converts to false, so such rows keep the default style.
        /// </summary>
        private void gridView1_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {

            Boolean HasError = Convert.ToBoolean(LayoutGridView.GetRowCellValue(e.RowHandle, "HasError"));
            String Observaciones = Convert.ToString(LayoutGridView.GetRowCellValue(e.RowHandle, "Observaciones"));
            if (HasError)
            {
                // The match is exact and case-sensitive: rows whose Observaciones is exactly
                // "Valores incompletos" turn red, and every other error row turns yellow.
                if (Observaciones == "Valores incompletos")
                {
                    e.Appearance.BackColor = System.Drawing.Color.Red;
                }
                else
                {
                    e.Appearance.BackColor = System.Drawing.Color.Yellow;
                }

            }
            // HighPriority lets this row colour take precedence over the focused and selected row
            // appearances.
            e.HighPriority = true;
            e.HighPriority = true;
        }
     

        /// <summary>
        /// Fills the editors from the first configuration record when one exists, then loads the
        /// company and shows "RFC - project name" in the header. Any failure is rethrown with a
        /// "LoadConfig:" prefix for the load handler to report.
        /// </summary>
        private void LoadConfig()
        {
            try
            {
                this.ConfigBAL = new CLS_ConfigERP_BAL();
                this.ConfigInfo = ConfigBAL.GetEntityObjectTopOne();
                if (ConfigInfo != null)
                {
                    TxtbuttonEdit.Text = ConfigInfo.TxtPath;
                    CorrectosbuttonEdit.Text = ConfigInfo.ExitososPath;
                    ErrorbuttonEdit.Text = ConfigInfo.ErroresPath;
                }
                CompanyBAL = new LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                CompanyInfo = CompanyBAL.GetCompaniaInfo();
                CompanyLabelControl.Text = String.Format("{0} - {1}", CompanyInfo.Rfc, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName);
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("LoadConfig: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Single-company import. Only the first row decides the type for the whole table, and an
        /// empty table throws at Rows[0], which reaches ImportData's error step with both method
        /// prefixes. Files are moved right after the bulk insert. Reconciliation, the count message
        /// and the report prompt run only in interactive mode.
        /// </summary>
        private void ImportarDatos()
        {
            try
            {

                // For example, " p " in OrigenComprobante becomes "P" after Trim and ToUpper.
                tipo = LoadPagosERP.dtLayoutPagos.Rows[0]["OrigenComprobante"].ToString().Trim().ToUpper();
                int Importados = PagosERPBAL.ImportBulkERP(LoadPagosERP.dtLayoutPagos, tipo);
                LoadPagosERP.MoverArchivos();
                if (!IsAutomatic)
                {
                    LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL PagoConciliadoBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
                    PagoConciliadoBAL.CallBack = CallBack;
                    PagoConciliadoBAL.ConciliarPagos("", "", tipo, "", "0",false);
                    MessageBox.Show(String.Format("Proceso finalizado {0}Importados: {1}", Environment.NewLine, Importados), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    generateReport();
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ImportarDatos: {0}", ex.Message));
            }
        }
        /// <summary>
        /// Reconciles all pending payments in automatic mode. It runs providers with "P" and then
        /// clients with "C", each only when its flag is set, although both splash captions are sent
        /// either way. SavePaymentsNotIssued is forwarded to each reconciliation.
        /// </summary>
        private void ConciliaAuto()
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL PagoConciliadoSP_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
                PagoConciliadoSP_BAL.CallBack = CallBack;

                PagosERPBAL = new CLS_PagosERP_BAL();
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Verificando Pagos", MssgDet = "Conciliando Proveedores" });
                if (ConciliaProveedores == true)
                {
                    PagoConciliadoSP_BAL.ConciliarPagos("", "", "P", "", "0", SavePaymentsNotIssued);
                }
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Verificando Pagos", MssgDet = "Conciliando Clientes" });
                if (ConciliaClientes == true)
                {
                    PagoConciliadoSP_BAL.ConciliarPagos("", "", "C", "", "0", SavePaymentsNotIssued);
                }

            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ImportarDatos: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Splits the loaded table by issuer RFC and imports each company's rows into that
        /// company's project. The global project code is saved first and restored in finally, so a
        /// failure part-way through still returns to the starting project.
        /// </summary>
        private void ImportarDatosMultiempresa()
        {
            string currentProject = LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode;
            try
            {

                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere..." });

                // The type is chosen once from the first row and applied to every company. If the
                // company's Rfc is "AAA010101AAA" and the row holds " aaa010101aaa ", both become
                // "AAA010101AAA" after trimming and upper-casing, so tipo is "P".
                if (CompanyInfo.Rfc.ToUpper().Trim() == LoadPagosERP.dtLayoutPagos.Rows[0]["RFCEmisor"].ToString().Trim().ToUpper())
                {
                    tipo = "P";
                }
                else
                {
                    tipo = "C";
                }

                int ImportadosTotal = 0;
                string Result;
                foreach (DataRow drPryData in LoadPagosERP.dtEmpresas.Rows)
                {
                    // Company rows with a null or empty RFC are skipped, and so is the project
                    // switch for them.
                    if (drPryData["RFC"] != System.DBNull.Value && !string.IsNullOrEmpty(drPryData["RFC"].ToString()))
                    {
                        LoadPagosERP.VerifySelectProject(drPryData["Proyecto"].ToString());
                        CLS_PagosERP_BAL EmpresaPagosERPBAL = new CLS_PagosERP_BAL();
                        // Single quotes are doubled because the RFC is placed inside a quoted
                        // DataTable.Select literal; an RFC of O'X becomes the filter RFCEMISOR =
                        // 'O''X'.
                        DataRow[] drPagos = LoadPagosERP.dtLayoutPagos.Select("RFCEMISOR = '" + drPryData["RFC"].ToString().Replace("'", "''") + "'");
                        // Companies with no matching rows get no import and no reconciliation. For
                        // companies that do, counts add up: 5 rows for one company and 2 for
                        // another give ImportadosTotal 7.
                        if (drPagos != null && drPagos.Length > 0)
                        {
                            int Importados = EmpresaPagosERPBAL.ImportBulkERP(drPagos.CopyToDataTable(), tipo);
                            ImportadosTotal = ImportadosTotal + Importados;
                            LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL PagoConciliadoBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
                            PagoConciliadoBAL.CallBack = CallBack;
                            PagoConciliadoBAL.ConciliarPagos("", "", tipo, "", "0",false);
                            if (SavePaymentsNotIssued)
                            {
                                GenerateReportNoCRP();
                            }
                        }
                    }
                }
                // Files are moved once, after every company has been handled, so an exception
                // inside the loop leaves them in place.
                LoadPagosERP.MoverArchivos();
                Result = String.Format("Proceso finalizado {0}Importados: {1}", Environment.NewLine, ImportadosTotal);
                if (!IsAutomatic)
                {
                    MessageBox.Show(Result, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = Result });
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("ImportarDatosMultiempresa: {0}", ex.Message));
            }
            finally
            {
                LoadPagosERP.VerifySelectProject(currentProject);
            }
        }

        /// <summary>
        /// Entry point for importing whatever the last load produced. A null table ends with a
        /// FINISHED message asking the user to load first. Any exception becomes an ERROR step, or
        /// a PROGRAMMESSAGE step in automatic mode so the run is reported without a dialog.
        /// </summary>
        private void ImportData()
        {
            try
            {
                if (LoadPagosERP.dtLayoutPagos != null)
                {
                    // With load errors, interactive users can cancel with No; automatic runs
                    // always continue.
                    if (LoadPagosERP.resultInfo.ErrorLoad)
                    {
                        string ErrorMessage = String.Format("Se Detectaron errores en el archivo los cuales se importarán,{0}pero no se visualizarán en el reporte hasta corregirlos.{0}¿Desea Continuar?", Environment.NewLine);
                        if (!IsAutomatic)
                        {
                            if (MessageBox.Show(ErrorMessage, "Errores Detectados", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.No)
                            {
                                return;
                            }
                        }
                    }
                    // The multi-company path needs both the flag and a non-empty company table;
                    // otherwise the single-company path runs.
                    if (LoadPagosERP.dtEmpresas != null && LoadPagosERP.dtEmpresas.Rows.Count > 0 && this.Multiempresa)
                        ImportarDatosMultiempresa();
                    else
                        ImportarDatos();
                }
                else
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "FINISHED",
                        MssgGral = "Tabla sin registros favor de cargar primero los datos"
                    });
                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = IsAutomatic ? "PROGRAMMESSAGE" : "ERROR", MssgGral = String.Format("ImportData: {0}", ex.Message), MssgError = String.Format("ImportData: {0}", ex.Message) });
            }
        }

        /// <summary>
        /// Runs on the worker thread and chooses one of three paths: multi-company loading, an
        /// unattended folder sweep, or a plain load of a folder or of "|"-joined files. The finally
        /// block always fires FINISHEDALL, which re-enables events, may save the log, hides the
        /// splash and, in automatic mode, closes the form.
        /// </summary>
        public void LoadFiles(string filesPath, bool IsFile = false)
        {
            try
            {
                if (Multiempresa)
                {
                    // When the company table is null or empty, nothing is loaded and only
                    // FINISHEDALL follows.
                    if (LoadPagosERP.dtEmpresas != null && LoadPagosERP.dtEmpresas.Rows.Count > 0)
                    {
                        LoadPagosERP.CargarDatosMultiempresa(filesPath, IsFile);
                    }
                }
                else if (IsAutomatic)
                {
                    // A missing folder skips the sweep, but reconciliation and the FINISHED
                    // message still run.
                    if (Directory.Exists(filesPath))
                    {
                        System.IO.DirectoryInfo di = new DirectoryInfo(filesPath);
                        // Files are handled oldest first by last write time, and each one is
                        // loaded and imported before the next. Empty files are skipped.
                        var files = di.GetFiles("*.txt").OrderBy(f => f.LastWriteTime);
                        foreach (FileInfo Fi in files)
                        {
                            FileInfo I = new FileInfo(Fi.FullName);
                            if (I.Length > 0)
                            {
                                LoadPagosERP.CargarDatosAuto(Fi.FullName, Fi.Name);
                                ImportData();
                            }

                        }
                        // A three-character extension pattern such as *.xls also matches files
                        // whose extension starts with .xls, so .xlsx files are swept here too.
                        files = di.GetFiles("*.xls").OrderBy(f => f.LastWriteTime);
                        foreach (FileInfo Fi in files)
                        {
                            FileInfo I = new FileInfo(Fi.FullName);
                            if (I.Length > 0)
                            {
                                LoadPagosERP.CargarDatosAuto(Fi.FullName, Fi.Name);
                                ImportData();
                            }

                        }

                    }
                    if (SaveResult)
                    {
                        ConciliaAuto();
                    }
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "Archivo(s) cargados(s) correctamente." });
                }
                else
                {
                    LoadPagosERP.CargarDatos(filesPath, IsFile);
                }
            }
            catch (Exception ex)
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("LoadFiles: {0}", ex.Message) });
            }
            finally
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "FINISHEDALL" });
            }
        }
        /// <summary>
        /// Asks whether to build a report and creates a report form in either RFC case. Any
        /// exception here is swallowed, so the import flow is never interrupted.
        /// </summary>
        private void generateReport()
        {
            try
            {


                if (DialogResult.Yes == MessageBox.Show("¿Generar Reporte?", "Informacion", MessageBoxButtons.YesNo, MessageBoxIcon.Information))
                {
                    if (CompanyInfo.Rfc.ToUpper().Trim() == LoadPagosERP.dtLayoutPagos.Rows[0]["RFCEmisor"].ToString().Trim().ToUpper())
                    {
                        xERP140011 Form = new xERP140011();
                    }
                    else
                    {
                        xERP140011 Form = new xERP140011();

                    }
                }

            }
            catch (Exception ex)
            {

            }
        }
        /// <summary>
        /// Builds the unissued-payments text files. With nothing loaded, tipo defaults to "P";
        /// otherwise the first row's RFCEmisor is compared with the company Rfc. A loader is
        /// created when none exists because the text writers are members of CLS_PagosERP.
        /// </summary>
        private void GenerateReportNoCRP()
        {
            try
            {
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Por favor espere...", MssgDet = "Obteniendo pagos no emitidos" });
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo Pagos No Emitidos" });

                CLS_PagosERP_BAL NoCRPPagosERPBAL = new CLS_PagosERP_BAL();

                if (LoadPagosERP == null || LoadPagosERP.dtLayoutPagos == null || LoadPagosERP.dtLayoutPagos.Rows.Count == 0)
                {
                    tipo = "P";
                }
                else
                {
                    if (CompanyInfo.Rfc.ToUpper().Trim() == LoadPagosERP.dtLayoutPagos.Rows[0]["RFCEmisor"].ToString().Trim().ToUpper())
                    {
                        tipo = "P";
                    }
                    else
                    {
                        tipo = "C";
                    }
                }
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL PagoConciliadoSP_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
                DataTable dt = PagoConciliadoSP_BAL.GetReportPagosERPNoEmitidos("", "", tipo);
                if (LoadPagosERP == null)
                {
                    LoadPagosERP = new AuditaNET.Classes.CLS_PagosERP()
                    {
                        EsMultiempresa = this.Multiempresa,
                        ConfigInfo = this.ConfigInfo,
                        CompanyInfo = this.CompanyInfo,
                        CallBack = this.CallBack
                    };
                }
                LoadPagosERP.CreateTXTPagosERPNoEmitidos(dt);

                // The complementary invoice report runs only when the configured license serial
                // equals this exact literal.
                if (LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial == "XXXX-XXXX-XXXX-0000")
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "PROGRAMMESSAGE", MssgGral = "Obteniendo Facturas no emitidas complementarias" });
                    GenerateReportNoCRPComplementario(tipo);
                }
                CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "FINISHED", MssgGral = "Generado correctamente" });

            }
            catch (Exception ex)
            {
                // When the window runs interactively, the error is shown through the callback.
                // When it runs unattended, the error is rethrown so the caller's handler reports
                // it.
                if (!IsAutomatic)
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("GenerateReportNoCRP: {0}", ex.Message) });
                }
                else
                {
                    throw new Exception(String.Format("GenerateReportNoCRP: {0}", ex.Message));
                }
            }
        }

        /// <summary>
        /// The parameter shadows the tipo property, so the value chosen by the caller is used.
        /// Errors follow the same split: an ERROR step when interactive, rethrown in automatic
        /// mode.
        /// </summary>
        private void GenerateReportNoCRPComplementario(string tipo)
        {
            try
            {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL PagoConciliadoSP_BAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.ERP.CLS_PagoConciliado_BAL();
                DataTable dt = PagoConciliadoSP_BAL.GetReportFacturasERPNoEmitidos(tipo);
                LoadPagosERP.CreateTXTFacturasERPNoEmitidos(dt);
            }
            catch (Exception ex)
            {
                if (!IsAutomatic)
                {
                    CallBack.FireEvent(new LORVAVEX.EVRERA.BackgroundTask.CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgError = String.Format("GenerateReportNoCRPComplementario: {0}", ex.Message) });
                }
                else
                {
                    throw new Exception(String.Format("GenerateReportNoCRPComplementario: {0}", ex.Message));
                }
            }
        }

        /// <summary>
        /// Exports the grid as a log. The folder is relative to the current working directory, and
        /// the name is a yyyyMMddHHmmss stamp with ".xls" appended. Any existing file of that name
        /// is deleted first, and every exception is ignored so logging never blocks the FINISHEDALL
        /// handling.
        /// </summary>
        private void SaveLogToFile()
        {
            try
            {
                string Folder = "Pagos ERP\\Log";
                string File = String.Format("{0}.xls", Path.Combine(Folder, DateTime.Now.ToString("yyyyMMddHHmmss")));
                if (!Directory.Exists(Folder))
                {
                    Directory.CreateDirectory(Folder);
                }
                if (System.IO.File.Exists(File))
                {
                    System.IO.File.Delete(File);
                }
                LayoutGridView.OptionsPrint.PrintFooter = false;
                LayoutGridView.OptionsPrint.UsePrintStyles = false;
                LayoutGridView.OptionsPrint.AutoWidth = AutoSize;

                LayoutGridView.OptionsPrint.ExpandAllDetails = true;
                LayoutGridView.OptionsPrint.ExpandAllGroups = true;
                LayoutGridView.OptionsBehavior.AutoPopulateColumns = true;
                LayoutGridView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;
                LayoutGridControl.ExportToXls(File, new DevExpress.XtraPrinting.XlsExportOptionsEx()
                {
                    ExportType = DevExpress.Export.ExportType.WYSIWYG
                });
            }
            catch (Exception ex)
            {
            }
        }

        //ME EXPORTA LA INFORMACION A EXCEL
        private void ExportToExceltoPdf(string FileName, DevExpress.XtraGrid.Views.Grid.GridView DataView, DevExpress.XtraGrid.GridControl GridC, bool AutoSize)
        {
            // Format is chosen from the file extension: .xls, .xlsx and .pdf are handled. The
            // match is case-sensitive, so any other extension exports nothing, and the "could not
            // save" message follows unless that file already existed.
            FileInfo File = new System.IO.FileInfo(FileName);
            string type = File.Extension;
            DataView.OptionsPrint.PrintFooter = false;
            DataView.OptionsPrint.PrintPreview = true;
            DataView.OptionsPrint.PrintDetails = true;
            DataView.OptionsPrint.UsePrintStyles = false;
            DataView.OptionsPrint.AutoWidth = AutoSize;
            DataView.OptionsPrint.ExpandAllDetails = true;
            DataView.OptionsPrint.ExpandAllGroups = true;
            DataView.OptionsBehavior.AutoPopulateColumns = true;
            DataView.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Flat;

            // Sizes all columns to their content before export; ColumnAutoWidth is off in the
            // designer, so the widths carry into the file.
            DataView.BestFitColumns(); //for all columns

            var xlsxOptions = new XlsxExportOptions(TextExportMode.Text);
            xlsxOptions.ExportMode = XlsxExportMode.SingleFile;

            // Observaciones is shown only for the export and hidden again afterwards, so on screen
            // it appears only as the preview line under each row.
            DataView.Columns["Observaciones"].Visible = true;

            switch (type)
            {
                case ".xls":
                    GridC.ExportToXls(FileName);
                    break;
                case ".xlsx":

                    GridC.ExportToXlsx(FileName);
                    break;
                case ".pdf":
                    GridC.ExportToPdf(FileName);
                    break;
            }
            DataView.Columns["Observaciones"].Visible = false;


            if (System.IO.File.Exists(FileName))
            {
                try
                {
                    // Opens the saved file with the application registered for its extension; a
                    // failure only shows a message, and the completion notice still appears.
                    System.Diagnostics.Process.Start(FileName);
                }
                catch
                {
                    MessageBox.Show("El archivo no se pudo abrir." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            else
            {
                MessageBox.Show("El archivo no se pudo guardar." + Environment.NewLine + Environment.NewLine + "Path: " + FileName, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }


            MessageBox.Show("Exportación Terminada", "Exportación", MessageBoxButtons.OK);
        }
        /// <summary>
        /// Applies each step code sent by background jobs to the window. BEGIN and the three ending
        /// steps toggle bEnableEvents and the splash; REFRESHSOURCE binds the table from the
        /// response to the grid; ASKFORREPORT prompts for a report; PROGRAMMESSAGE writes to the
        /// inherited message area. Unknown codes are ignored.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {

                    case "BEGIN":
                        this.bEnableEvents = false;
                        LoadingSplash.Show();
                        break;
                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;
                    case "REFRESHSOURCE":
                        LayoutGridControl.DataSource = e.Response.TableValue;
                        LayoutGridControl.Refresh();
                        break;
                    case "ERROR":
                        // Events are re-enabled before the message, so the window is usable again
                        // even if showing the dialog fails.
                        this.bEnableEvents = true;
                        LoadingSplash.Hide();
                        if (!IsAutomatic)
                        {
                            MessageBox.Show(string.Format("El proceso termino con errores: {0}", e.Response.MssgError), "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        }
                        else
                        {
                            this.Close();
                        }
                        break;
                    case "FINISHED":
                        this.bEnableEvents = true;
                        LoadingSplash.Hide();
                        if (!IsAutomatic)
                        {
                            // Interactive runs show the message only when it is non-empty, so a
                            // job can end quietly by leaving MssgGral empty.
                            if (!string.IsNullOrEmpty(e.Response.MssgGral))
                            {
                                MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                        break;
                    case "ASKFORREPORT":
                        generateReport();
                        break;
                    case "FINISHEDALL":
                        this.bEnableEvents = true;
                        // The log is written before the splash hides and before an automatic run
                        // closes the form, so it captures the grid as it stands at the end.
                        if (SaveLog == true)
                        {
                            SaveLogToFile();
                        }
                        LoadingSplash.Hide();
                        if (!IsAutomatic)
                        {
                            if (!string.IsNullOrEmpty(e.Response.MssgGral))
                            {
                                MessageBox.Show(e.Response.MssgGral, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                        }
                        else
                        {
                            this.Close();
                        }
                        break;
                    case "PROGRAMMESSAGE":
                        base.SetProgramMessage(e.Response.MssgGral);
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", ex.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
            }
        }
    }
}
