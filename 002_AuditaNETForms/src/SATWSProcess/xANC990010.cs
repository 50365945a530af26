/*
 * Compares, per project, daily "SAT" and "BD" counts over a chosen year and month range, shows the
 * merged rows in a summary grid, and can export one Excel sheet per project. The click handler
 * validates the range and stores it in the anioinicio/aniofin/mesinicial/mesfinal fields, then
 * gives a Thread running Consultar to CallBack.RunMethod. Consultar fills dsRes, which
 * ExportarExcel later reads, and ExportarExcel sets ExcelFileName, which SendEmail reads. Work
 * running off the click handler reports back only through FireEvent step strings such as "BEGIN",
 * "SHOWFORM", "ERROR" and "FINISHED", and the three CallBack_* handlers switch on these strings.
 * When IsAuto is set, Load fills the range from CLS_SATProcess.CurrentSettings, selects the
 * projects listed in MetadatosVsDescargadosAutoConf.xml and clicks Consultar; Consultar then
 * exports, and the export mails the workbook and closes the form.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using DevExpress.XtraBars;
using DevExpress.XtraSplashScreen;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.EVRERA.Controls;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.WinForms.Common;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using System.IO;
using System.Net.Mail;
using System.Net;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.WinForms;
using System.Xml;
using System.Globalization;
using System.Data;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC990010 : eBookGeneralRibbonForm
    {
        /// <summary>
        /// Builds only the designer controls. The callbacks, splash objects and project list are
        /// created in the Load handler, so those members stay null until Load has run.
        /// </summary>
        public xANC990010()
        {
            // Must run first because every control referenced by the Load handler is created here.
            InitializeComponent();
        }

        #region Variables Globales
        CLS_GeneralConfig_Info gGeneralConfig;
        CLS_GeneralConfig_BAL generalConfigBAL = new CLS_GeneralConfig_BAL();
        /// <summary>
        /// Progress channel for Consultar, ExportarExcel, CrearXML and CargarProyectosConfigurados.
        /// Its handler CallBack_GralCallBack drives LoadingSplash, the cursor and the summary grid
        /// by step name.
        /// </summary>
        CLS_BackgroundCallBack CallBack;
        /// <summary>
        /// Progress channel for ExportToExcelMultiSheet and SendEmail. Its handler drives
        /// LoadingSplash_ExcelMultiSheet rather than LoadingSplash.
        /// </summary>
        CLS_BackgroundCallBack CallBack_ExcelMultiSheet;
        CLS_BackgroundCallBack CallBack_Email;
        CTRL_LoadingSplash LoadingSplash;
        CTRL_LoadingSplash LoadingSplash_ExcelMultiSheet;
        /// <summary>
        /// Runs the per-project query GetRelacionCFDIMultiEmp for Consultar, which passes CallBack
        /// along with the range and connection.
        /// </summary>
        CLS_SatCfdiDiario_BAL CfdiDiario;
        /// <summary>
        /// Filled by Consultar at index i, which counts only projects whose gMaestraSAT has rows. A
        /// 101st such project in one query would throw IndexOutOfRangeException inside Consultar's
        /// try.
        /// </summary>
        public string[] RFCS = new string[100];
        /// <summary>
        /// Created lazily by MessageToSplash; closed and disposed by CloseSplash.
        /// </summary>
        SplashScreenManager splash;
        DataTable detalles;
        DataTable Encabezado;
        DataTable dtProjects;
        DataTable dtConcentrado;
        DataTable dtFACTURAS;
        /// <summary>
        /// One table per project that returned data, named after its ConfigurationName. It is
        /// replaced at the start of every Consultar and stays null until the first query, which
        /// ExportarExcel depends on.
        /// </summary>
        DataSet dsRes;
        /// <summary>
        /// Id of the project Consultar is working on. It appears in the title of error boxes from
        /// CallBack_GralCallBack.
        /// </summary>
        int IdProjectExc;
        int FilaActual = 1;
        /// <summary>
        /// Set only during the single automatic retry of Consultar, so a second failure is reported
        /// instead of retried again.
        /// </summary>
        bool ReintentoConsultar;
        int ContadorHojas;
        int anioini_MultiSheet;
        int aniofin_MultiSheet;
        /// <summary>
        /// The range fields are written by the click handler on the UI thread before Consultar
        /// starts. Consultar passes them to the query, and ExportarExcel builds the file name from
        /// the year pair.
        /// </summary>
        int anioinicio;
        int aniofin;
        int mesinicial;
        int mesfinal;
        int puerto;
        /// <summary>
        /// Holds the bare file name without a folder. ExportToExcelMultiSheet writes it under
        /// RPTMetadatosvsDescargados, and SendEmail copies it from there.
        /// </summary>
        string ExcelFileName;
        string emisor;
        string receptor;
        string asunto;
        string contraseña;
        string cuerpo;
        string servidor;
        /// <summary>
        /// Separator for the Destinatario list read by SendEmail, so one setting can hold several
        /// recipients.
        /// </summary>
        char[] delimitador_receptor = new char[] { ',' };

        /// <summary>
        /// Checkbox selection over ProjectsGridView, created in Load. Because it is static, it
        /// holds the selection of the most recently loaded instance of this form.
        /// </summary>
        public static GridCheckMarksSelection TempGridCheckMarkSelection { get; set; }
        public static GridCheckMarksSelection GridCheckMarkSelection { get; set; }
        /// <summary>
        /// Set by the caller before the form loads. It turns on the unattended path in Load,
        /// suppresses per-project message boxes in Consultar, enables the single retry, and chains
        /// export and mail.
        /// </summary>
        public bool IsAuto { get; set; }
        /// <summary>
        /// Only read when IsAuto is set: the range then ends at today's month instead of at
        /// CurrentSettings.FinalDate.
        /// </summary>
        public bool IsToDate { get; set; }
        #endregion

        #region Eventos del Form
        /// <summary>
        /// Fills the year lists, loads the licensed projects, wires the three callbacks and both
        /// splashes, ensures the XML settings file exists, and in auto mode starts the query. Any
        /// exception is reported in a message box and leaves the form partly initialised.
        /// </summary>
        private void xANC520010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;
                // Number of years after 2014. For example, iRest = 3 gives four items, 2014
                // through 2014+3, and SelectedIndex 3 selects the last one, the current year.
                int iRest = System.DateTime.Now.Year - 2014;

                for (int i = 0; i <= iRest; i++)
                {
                    AnioIniciocomboBoxEdit.Properties.Items.Add(2014 + i);
                }
                for (int i = 0; i <= iRest; i++)
                {
                    AnioFincomboBoxEdit.Properties.Items.Add(2014 + i);
                }
                AnioIniciocomboBoxEdit.SelectedIndex = iRest;
                AnioFincomboBoxEdit.SelectedIndex = iRest;

                // The proxy is activated before GetProjects. Consultar repeats this activation for
                // every selected project.
                CLS_LicenseServiceProxy LicenseServiceProxy = new CLS_LicenseServiceProxy();
                LicenseServiceProxy.LicenseServiceActive();

                #region Obtener Proyectos
                var projects = LicenseServiceProxy.GetProjects(CONFIG.LicenseSerial);
                // Each bound row is read back later as CLS_ProjectInfo by Consultar and
                // CargarProyectosConfigurados.
                ProjectsGridControl.DataSource = projects;
                 
                // Created after the grid has its data source. Consultar and
                // CargarProyectosConfigurados both work through this selection, not through the
                // grid's own selection.
                TempGridCheckMarkSelection = new GridCheckMarksSelection(ProjectsGridView);
                #endregion

                ///  ----   Metodos Callback ---- ///
                CfdiDiario = new CLS_SatCfdiDiario_BAL();
                // CallBack must exist before CrearXML below, because CrearXML reports ERROR and
                // FINISHED through it.
                CallBack = new CLS_BackgroundCallBack();
                CallBack.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack);
                LoadingSplash = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.WaitForm, DevExpress.Utils.HorzAlignment.Default);
                LoadingSplash_ExcelMultiSheet = new CTRL_LoadingSplash(this, CTRL_LoadingSplash.eLoadingType.WaitForm, DevExpress.Utils.HorzAlignment.Default);
                CallBack_ExcelMultiSheet = new CLS_BackgroundCallBack();
                CallBack_ExcelMultiSheet.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack_ExcelMultiSheet);
                CallBack_Email = new CLS_BackgroundCallBack();
                CallBack_Email.GralCallBack += new EventHandler<CLS_BackgroundResponse>(CallBack_GralCallBack_Email);

                #region Conexion a Xml de Configuracion para correos
                // Relative path, so the file is looked for in the current working directory.
                // CargarProyectosConfigurados and SendEmail load the same relative path.
                if (!File.Exists("MetadatosVsDescargadosAutoConf.xml"))
                {
                    CrearXML();
                }
                #endregion

                if (IsAuto)
                {
                    // Shows the form inside Load so it is visible while the unattended query runs.
                    this.Show();
                    AnioIniciocomboBoxEdit.Text = CLS_SATProcess.CurrentSettings.InitialDate.Year.ToString();
                    // The month lists hold names at indexes 0 to 11, so month 3 is stored as index
                    // 2. The click handler adds 1 back when it reads the index.
                    MesIniciocomboBoxEdit.SelectedIndex = (Convert.ToInt32(CLS_SATProcess.CurrentSettings.InitialDate.Month) - 1);
                    if (IsToDate)
                    {
                        AnioFincomboBoxEdit.Text = DateTime.Today.Year.ToString();
                        MesFinalcomboBoxEdit.SelectedIndex = (DateTime.Today.Month - 1);
                    }
                    else
                    {
                        AnioFincomboBoxEdit.Text = CLS_SATProcess.CurrentSettings.FinalDate.Year.ToString();
                        MesFinalcomboBoxEdit.SelectedIndex = (Convert.ToInt32(CLS_SATProcess.CurrentSettings.FinalDate.Month) - 1);
                    }

                    // Projects are narrowed to those listed in the XML first, because the click
                    // handler refuses to run with nothing selected.
                    CargarProyectosConfigurados();
                    // Raises ConsultarsimpleButton_Click, the same path as a manual click, so the
                    // same validation applies.
                    ConsultarsimpleButton.PerformClick();
                }
            }
            catch (Exception mi_excepcion)
            {
                MessageBox.Show(("xANC520010_Load: " + mi_excepcion.Message));
            }
        }
        #endregion

        #region Eventos Click
        /// <summary>
        /// Validates the chosen range, stores it in fields, and starts Consultar through CallBack.
        /// Nothing runs unless at least one project is checked.
        /// </summary>
        private void ConsultarsimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                ExportarExcelbarButtonItem.Enabled = false;
                if (TempGridCheckMarkSelection != null && TempGridCheckMarkSelection.SelectedCount > 0)
                {
                    SetProgramMessage("Procesando...");
                    // Lets the form repaint the status message before the query is started.
                    Application.DoEvents();

                    // SelectedItem holds the int years added in Load, so Convert.ToInt32 reads
                    // them directly.
                    anioinicio = Convert.ToInt32(AnioIniciocomboBoxEdit.SelectedItem);
                    aniofin = Convert.ToInt32(AnioFincomboBoxEdit.SelectedItem);
                    // An empty start month means the range starts in month 1, and an empty end
                    // month means it ends in month 12. For example, years A to B with both months
                    // blank cover month 1 of A through month 12 of B.
                    if (MesIniciocomboBoxEdit.Text == "")
                    {
                        mesinicial = 1;
                    }
                    else
                    {
                        mesinicial = Convert.ToInt32(MesIniciocomboBoxEdit.SelectedIndex) + 1;
                    }
                    if (MesFinalcomboBoxEdit.Text == "")
                    {
                        mesfinal = 12;
                    }
                    else
                    {
                        mesfinal = Convert.ToInt32(MesFinalcomboBoxEdit.SelectedIndex) + 1;
                    }

                    // Months are compared only when the years are equal. A start in month 11 of
                    // one year and an end in month 2 of the next year is therefore accepted.
                    if (anioinicio > aniofin)
                    {
                        MessageBox.Show("El año de inicio debe ser menor o igual al año final", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    if (anioinicio == aniofin)
                    {
                        if (mesinicial > mesfinal)
                        {
                            MessageBox.Show("El mes de inicio debe ser menor o igual al mes final", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                    }
                    
                    Cursor = Cursors.WaitCursor;
                    // The range fields were set above, before this thread is created, because
                    // Consultar reads them rather than the combo boxes.
                    CallBack.RunMethod(new Thread(() =>
                    {
                        Consultar();
                    }));
                }
                else
                {
                    MessageBox.Show("Debe seleccionar algun proyecto de la lista", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                ExportarExcelbarButtonItem.Enabled = true;
            }
            catch (Exception mi_excepcion)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("ConsultarsimpleButton_Click: {0}", mi_excepcion.Message) });
            }
            finally
            {
                Cursor = Cursors.Default;
                // Affects only the manager created by MessageToSplash; LoadingSplash is hidden by
                // the FINISHED step.
                CloseSplash();
            }
        }
        #endregion

        #region Eventos RibbonControl
        /// <summary>
        /// Exports whatever the last Consultar left in dsRes. Failures are reported through
        /// CallBack's ERROR step.
        /// </summary>
        private void ExportarExcelbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                ExportarExcel();
            }
            catch (Exception mi_excepcion)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("ExportarExcelbarButtonItem_ItemClick: {0}", mi_excepcion.Message) });
            }
        }

        private void SettingSendButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Opens the form modally. If opening it throws, this form shows the message and
                // closes.
                xANC980011 xANC980011 = new xANC980011();
                xANC980011.ShowDialog();
            }
            catch (Exception mi_excepcion)
            {
                MessageBox.Show(string.Format("SettingsBarButtonItem_ItemClick: {0}", mi_excepcion.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }

        private void SettingsBarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
        }

        private void SettingsBarButtonItem_ItemClick_1(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Opens the form modally. If opening it throws, this form shows the message and
                // closes.
                xANC980010 xANC980010 = new xANC980010();
                xANC980010.ShowDialog();
            }
            catch (Exception mi_excepcion)
            {
                MessageBox.Show(string.Format("SettingsBarButtonItem_ItemClick: {0}", mi_excepcion.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                this.Close();
            }
            finally
            {
                Cursor = Cursors.Default;
            }
        }
        #endregion

        #region Funciones y Metodos
        /// <summary>
        /// For each checked project it resolves the project's ebook connection and skips projects
        /// without the SATBrowserConfig book or with no gMaestraSAT rows. It then queries the range
        /// and collects the rows twice: merged into one table for the grid, and per project in
        /// dsRes for export.
        /// </summary>
        private void Consultar()
        {
            try
            {
                // A fresh DataSet on every run, so an export after this query only contains this
                // query's projects.
                dsRes = new DataSet();
                // Accumulates every project's rows. This is the table bound to the grid through
                // the SHOWFORM step.
                DataTable dtMerge = new DataTable();
                int i = 0;
                string connectionString = string.Empty;

                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWSPLASH", MssgGral = "Cargando", MssgDet = "Por favor espere..." });

                // x indexes the checked rows in selection order, not grid row handles.
                for (int x = 0; x < TempGridCheckMarkSelection.SelectedCount; x++)
                {
                    #region Obtener proyecto seleccionado
                    var LicenseServiceProxy = new CLS_LicenseServiceProxy();
                    var projParams = TempGridCheckMarkSelection.GetSelectedRow(x) as CLS_ProjectInfo;
                    IdProjectExc = projParams.Id;
                    LicenseServiceProxy.LicenseServiceActive();
                    // The grid row only supplies the Id; GetProject returns the ebook server,
                    // user, password and database used to build the connection below.
                    var projInfo = LicenseServiceProxy.GetProject(projParams.Id);
                    connectionString = SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase);
                    #endregion
                    var ebookBusinessLayer = new CLS_Book()
                    {
                        ConnectionString = connectionString
                    };

                    // Only projects whose ebook has this book are queried. The others get a
                    // message, or are skipped silently when IsAuto.
                    if (ebookBusinessLayer.ChkifBookExists("SATBrowserConfig"))
                    {
                        var generalBAL = new CLS_CompaniaBAL();
                        generalBAL.ConnectionString = connectionString;
                        // Returns a single cell holding the count. It is compared as text with
                        // "0", so any non-zero count marks the project as having data.
                        DataTable DT_GMaestraSAT = SqlHelper.ExecuteDatatable(string.Format("select count(num_doc) from gMaestraSAT where num_doc >0"), connectionString);
                        bool existe_registro = Convert.ToString(DT_GMaestraSAT.Rows[0][0].ToString()) != "0" ? true : false;

                        if (!existe_registro)
                        {
                            if (!IsAuto)
                            {
                                MessageBox.Show(string.Format("La tabla gMaestraSAT del proyecto {0} esta vacía", projInfo.ConfigurationName));
                            }
                        }
                        else
                        {
                            var generalInfo = generalBAL.GetCompaniaInfo();
                            RFCS[i] = generalInfo.Rfc;
                            // The final false is passed as-is to the query. Only the first table
                            // of the result is used.
                            var dtResult = CfdiDiario.GetRelacionCFDIMultiEmp(mesinicial, mesfinal, anioinicio, aniofin, CallBack, generalInfo.Rfc.ToString(), connectionString, projInfo.ConfigurationName.ToString(),false);
                            DataTable dt = dtResult.Tables[0];
                            // The rows are merged into the grid table before the rename. The
                            // renamed copy then becomes the project's sheet, named after
                            // ConfigurationName.
                            dtMerge.Merge(dt, true);
                            dt.TableName = projInfo.ConfigurationName;
                            // Table names in a DataSet must be unique, so two selected projects
                            // with the same ConfigurationName make Add throw, which lands in the
                            // catch below.
                            dsRes.Tables.Add(dt.Copy());
                            ++i;
                        }
                    }
                    else
                    {
                        if (!IsAuto)
                        {
                            MessageBox.Show(string.Format("El proyecto {0} no pertenece a Auditanet", projInfo.ConfigurationName));
                        }
                    }
                }
                // The grid is only rebound when at least one project returned data; otherwise it
                // keeps its previous contents.
                if (dsRes.Tables.Count > 0)
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SHOWFORM", Obj = dtMerge });
                    if (IsAuto)
                    {
                        // In auto mode the export starts from this same thread, right after the
                        // grid is fed.
                        ExportarExcel();
                    }
                }
            }
            catch (Exception mi_excepcion)
            {
                // In auto mode the first exception reruns the whole query from the start, with a
                // new dsRes. If the rerun also fails, the flag is still set, so the failure is
                // reported as ERROR. The inner call's finally also sends FINISHED.
                if (IsAuto && !ReintentoConsultar)
                {
                    ReintentoConsultar = true;
                    Consultar();
                    ReintentoConsultar = false;
                }
                else
                {
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("Consultar: {0}", mi_excepcion.Message) });
                }
            }
            finally
            {
                // Sent on success and failure alike, so the cursor, events and LoadingSplash are
                // always restored.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }

        /// <summary>
        /// Builds a time-stamped file name in the RPTMetadatosvsDescargados folder under the
        /// working directory, then writes the workbook on a thread given to
        /// CallBack_ExcelMultiSheet.
        /// </summary>
        private void ExportarExcel()
        {
            string dirstartUppath;
            try
            {
                // Before any query has run, dsRes is null. This line then throws
                // NullReferenceException, which the catch turns into an ERROR message.
                if (dsRes.Tables.Count > 0)
                {
                    LoadingSplash.SetDescription("Exportando registros a excel...");

                    // Equal years give "2019_"; years 2019 to 2021 give "2019-2021_".
                    string anios = Convert.ToString(anioinicio) == Convert.ToString(aniofin) ? string.Format("{0}_", anioinicio) : string.Format("{0}-{1}_", anioinicio, aniofin);
                    
                    dirstartUppath = Path.Combine(Environment.CurrentDirectory, @"RPTMetadatosvsDescargados");
                    
                    if (!Directory.Exists(dirstartUppath))
                    {
                        Directory.CreateDirectory(dirstartUppath);
                    }
                    // The date parts are not zero-padded, so month 1 day 12 and month 11 day 2
                    // both produce "112" in the name. Path.Combine with one argument returns it
                    // unchanged.
                    ExcelFileName = Path.Combine(string.Format("MetaDatosVsDescargas{0}{1}{2}{3}{4}{5}{6}.xlsx", anios, DateTime.Now.Year, DateTime.Now.Month, DateTime.Now.Day, DateTime.Now.Hour, DateTime.Now.Minute, DateTime.Now.Second));

                    if (dsRes != null)
                    {
                        CallBack_ExcelMultiSheet.RunMethod(new Thread(() =>
                        {
                            // Passes true for EnviarCorreo. Mail still depends on IsAuto inside
                            // ExportToExcelMultiSheet, so a manual export never sends mail.
                            ExportToExcelMultiSheet(dsRes, dirstartUppath + "\\" + ExcelFileName, true);
                        }));
                    }
                }
                else
                {
                    MessageBox.Show("No hay información para exportar a Excel", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
            }
            catch (Exception mi_excepcion)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("ExportarExcel: {0}", mi_excepcion.Message) });
            }
            finally
            {
                // Fires on CallBack, not on the export channel, so LoadingSplash is hidden even
                // while the export thread may still be writing.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }
        /// <summary>
        /// Writes each table of the query (one per project) to its own sheet of the workbook, named after the table,
        /// on the export thread. In unattended runs with EnviarCorreo the workbook is then mailed (SendEmail, which
        /// reads it from the report folder and closes the window).
        /// </summary>
        private void ExportToExcelMultiSheet(DataSet Tablas, string NombreArchivo, bool EnviarCorreo)
        {
            try
            {
                CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                // The workbook is disposed right after SaveAs. SendEmail runs after this block,
                // once the file is complete on disk.
                using (var libro = new ClosedXML.Excel.XLWorkbook())
                {
                    // Case-insensitive because Excel treats sheet names that differ only in case
                    // as equal.
                    var nombres = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                    foreach (DataTable tabla in Tablas.Tables)
                    {
                        CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETSPLASH", MssgGral = "Exportando registros a excel...", MssgDet = tabla.TableName });
                        // Removes the characters Excel rejects in sheet names, then trims the
                        // result.
                        string hoja = new string(tabla.TableName.Where(c => ":\\/?*[]".IndexOf(c) < 0).ToArray()).Trim();
                        if (hoja.Length == 0) hoja = "Hoja";
                        // Cut to 28 so a suffix such as "_2" still fits Excel's 31-character
                        // limit; a 30-character name becomes 28, then 30 with "_2".
                        if (hoja.Length > 28) hoja = hoja.Substring(0, 28);
                        string unica = hoja;
                        // Add returns false for a name already used, so tables "Norte" and "norte"
                        // become sheets "Norte" and "norte_2".
                        for (int i = 2; !nombres.Add(unica); i++) unica = hoja + "_" + i;
                        libro.Worksheets.Add(tabla, unica);
                    }
                    libro.SaveAs(NombreArchivo);
                }
                if (EnviarCorreo && IsAuto)
                    SendEmail();
            }
            catch (Exception mi_excepcion)
            {
                CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("ExportToExcelMultiSheet: {0}", mi_excepcion.Message) });
            }
            finally
            {
                CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }

        /// <summary>
        /// Shows the WaitForm1 splash, creating the manager on first use and showing it only when
        /// hidden, then sets its caption and description.
        /// </summary>
        private void MessageToSplash(string _caption, string _description)
        {
            if (splash == null)
            {
                splash = new SplashScreenManager(this, typeof(WaitForm1), false, false);
            }
            if (!splash.IsSplashFormVisible) splash.ShowWaitForm();
            splash.SetWaitFormCaption(_caption);
            splash.SetWaitFormDescription(_description);
        }

        /// <summary>
        /// Does nothing if MessageToSplash was never called. Otherwise it closes a visible wait
        /// form and disposes the manager.
        /// </summary>
        private void CloseSplash()
        {
            if (splash != null)
            {
                if (splash.IsSplashFormVisible) splash.CloseWaitForm();
                splash.Dispose();
            }
        }
        /// <summary>
        /// One column per public property of TSource, typed by the property, and one row per item
        /// with values in the same property order. DataColumn rejects Nullable&lt;T&gt; property
        /// types with NotSupportedException.
        /// </summary>
        private DataTable ConvertToDataTable<TSource>(IEnumerable<TSource> source)
        {
            var props = typeof(TSource).GetProperties();
            var dt = new DataTable();
            dt.Columns.AddRange(props.Select(p => new DataColumn(p.Name, p.PropertyType)).ToArray());
            source.ToList().ForEach(
                i => dt.Rows.Add(props.Select(p => p.GetValue(i, null)).ToArray()));
            return dt;
        }
        /// <summary>
        /// Returns the rounded-up larger of two values: the SAT total and the BD total over eleven
        /// months, each integer-divided by 12. For AnioIniTemp 2014 it returns 0. The incoming Prom
        /// is overwritten, and any failure becomes Exception("GetAverage").
        /// </summary>
        private decimal GetPromedio(DataTable table, decimal Prom, int Mes, int AnioIni, int AnioIniTemp)
        {
            try
            {
                int b;
                int DatosBDtotal = 0;
                int DatosSATtotal = 0;
                // With Mes = 5, the passes read months 6 to 12 of AnioIniTemp-1, then months 1 to
                // 4 of AnioIniTemp. That is eleven sums, so a total of 25 gives 25 / 12 = 2.
                int DiasTotMes = Mes, YearSAT = AnioIniTemp, YearBD = AnioIniTemp, DiasTotMesBD = Mes;
                if (AnioIniTemp != 2014)
                {
                    int j;
                    for (j = 0; j < 11; j++)
                    {
                        // Once month 12 has been read, the counter resets to 0 and the year
                        // advances, so this pass compares month 1 of the following year.
                        if (DiasTotMes == 12)
                        {
                            DiasTotMes = 0;
                            YearSAT = YearSAT + 1;
                        }
                        b = (from r in table.AsEnumerable()
                             where r.Field<DateTime>("Fecha").Month == DiasTotMes + 1
                             where r.Field<DateTime>("Fecha").Year == YearSAT - 1
                             select r.Field<int>("SAT")).Sum();
                        DiasTotMes = DiasTotMes + 1;
                        DatosSATtotal = DatosSATtotal + b;
                    }
                    DatosSATtotal = DatosSATtotal / 12;
                    for (j = 0; j < 11; j++)
                    {
                        if (DiasTotMesBD == 12)
                        {
                            DiasTotMesBD = 0;
                            YearBD = YearBD + 1;
                        }
                        // The same month walk as the SAT loop, summing the BD column. It keeps its
                        // own counters, so both walks cover identical months.
                        b = (from r in table.AsEnumerable()
                             where r.Field<DateTime>("Fecha").Month == DiasTotMesBD + 1
                             where r.Field<DateTime>("Fecha").Year == YearBD - 1
                             select r.Field<int>("BD")).Sum();
                        DiasTotMesBD = DiasTotMesBD + 1;
                        DatosBDtotal = DatosBDtotal + b;

                    }
                    DatosBDtotal = DatosBDtotal / 12;
                    if (DatosBDtotal > DatosSATtotal)
                    {
                        Prom = (decimal)DatosBDtotal;
                    }
                    else
                    {
                        Prom = (decimal)DatosSATtotal;
                    }
                }
                else
                {
                    Prom = (decimal)0;
                }
                // Both averages are already whole numbers after integer division, so Ceiling only
                // converts the chosen decimal.
                return Math.Ceiling(Prom);
            }
            catch (Exception)
            {
                throw new Exception("GetAverage");
            }
        }
        /// <summary>
        /// Month name in the current culture, title-cased. Values outside 1 to 12 give an empty
        /// string.
        /// </summary>
        private string ObtenNomMes(int Option)
        {
            string MonthName = string.Empty;

            try
            {
                if (Option >= 1 && Option <= 12)
                    MonthName = CultureInfo.CurrentCulture.DateTimeFormat.GetMonthName(Option);
            }
            catch (Exception) { /* Ignore" */ }

            return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(MonthName);
        }

        /// <summary>
        /// Writes the settings skeleton: a declaration plus a Configuración root holding empty
        /// Correos and Empresas elements. CargarProyectosConfigurados reads Empresas entries and
        /// SendEmail reads Correos entries from it.
        /// </summary>
        private void CrearXML()
        {
            try
            {
                XmlDocument doc = new XmlDocument();
                XmlDeclaration xmldecl;
                xmldecl = doc.CreateXmlDeclaration("1.0", "UTF-8", null);
                XmlElement root = doc.DocumentElement;
                // DocumentElement is still null here. Inserting before null appends, so the
                // declaration becomes the document's first node.
                doc.InsertBefore(xmldecl, root);
                XmlElement Configuracion = doc.CreateElement(string.Empty, "Configuración", string.Empty);
                doc.AppendChild(Configuracion);
                XmlElement Correos = doc.CreateElement(string.Empty, "Correos", string.Empty);
                Configuracion.AppendChild(Correos);
                XmlElement Empresas = doc.CreateElement(string.Empty, "Empresas", string.Empty);
                Configuracion.AppendChild(Empresas);
                doc.Save("MetadatosVsDescargadosAutoConf.xml");
            }
            catch (Exception mi_excepcion)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("CrearXML: {0}", mi_excepcion.Message) });
            }
            finally
            {
                // Also sent on success. When this runs during Load, it hides LoadingSplash and
                // resets the cursor.
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }

        /// <summary>
        /// Leaves checked only the projects whose Id appears as the first child's text of some
        /// entry under Empresas. It selects every row first, then unchecks the rest.
        /// </summary>
        private void CargarProyectosConfigurados()
        {
            try
            {
                #region Compara los proyectos con los Id del XML, los proyectos configurados se quedaran seleccionados
                #region SeleccionaTodasLasEmpresas
                int rows = ProjectsGridView.RowCount;
                for (int i = 0; i < rows; i++)
                {
                    #region VariableGUI_ProjectSelection
                    // Selecting every row in order makes selection index i match row i for the
                    // pass below.
                    TempGridCheckMarkSelection.SelectRow(i, true);
                    #endregion
                }
                #endregion
                #region DeseleccionaAutomaticamenteConBaseEnXML
                int rowsSel = TempGridCheckMarkSelection.SelectedCount;
                // Walks from the last index down, so unchecking entry i leaves entries 0 to i-1
                // where they were.
                for (int i = rowsSel - 1; i >= 0; i--)
                {
                    bool estado = false;
                    var proj = TempGridCheckMarkSelection.GetSelectedRow(i) as CLS_ProjectInfo;
                    XmlDocument doc = new XmlDocument();
                    // The file is reloaded for every selected project. An edit to the file between
                    // iterations would therefore be seen.
                    doc.Load("MetadatosVsDescargadosAutoConf.xml");
                    XmlNodeList nodeList = doc.DocumentElement.ChildNodes;

                    foreach (XmlNode node in nodeList)
                    {
                        switch (node.Name.ToString())
                        {
                            case "Empresas":
                                foreach (XmlNode childnode in node.ChildNodes)
                                {
                                    // An Empresas entry with no child nodes makes ChildNodes[0]
                                    // null here. The resulting exception ends the loop and is
                                    // reported as ERROR.
                                    if (proj.Id.ToString() == childnode.ChildNodes[0].InnerText.ToString())
                                    {
                                        estado = true;
                                    }
                                }
                                break;
                            default:
                                break;
                        }
                    }
                    // true re-affirms the existing selection; false removes the project from the
                    // query.
                    TempGridCheckMarkSelection.SelectRow(i, estado);
                }
                #endregion
                #endregion
            }
            catch (Exception mi_excepcion)
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "ERROR", MssgGral = string.Format("VerificarEmpresaConfigurada: {0}", mi_excepcion.Message) });
            }
            finally
            {
                CallBack.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }
        /// <summary>
        /// Reads the mail settings from the Correos section, sends the exported workbook as an
        /// attachment over SMTP with SSL, deletes the temporary copy, and closes the form. If any
        /// of the five required values is empty, no mail is sent but the form still closes.
        /// </summary>
        private void SendEmail()
        {
            
            try
            {
                CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "BEGIN" });
                CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETSPLASH", MssgGral = "Buscando documento", MssgDet = "Buscando documento Excel..." });
                CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "SETSPLASH", MssgGral = "Documento encontrado", MssgDet = "Obteniendo documento Excel..." });

                #region Obtener datos del XML
                XmlDocument doc = new XmlDocument();
                doc.Load("MetadatosVsDescargadosAutoConf.xml");
                XmlNodeList nodeList = doc.DocumentElement.ChildNodes;

                foreach (XmlNode node in nodeList)
                {
                    switch (node.Name.ToString())
                    {
                        case "Correos":
                            // Each Correos entry assigns the same fields, so with several entries
                            // the last value of each element wins. Values also persist in the
                            // fields from earlier calls.
                            foreach (XmlNode Correos in node.ChildNodes)
                            {
                                foreach (XmlNode Datos in Correos.ChildNodes)
                                {
                                    switch (Datos.Name.ToString())
                                    {
                                        case "Emisor":
                                            emisor = Datos.InnerText.ToString();
                                            break;
                                        case "Destinatario":
                                            receptor = Datos.InnerText.ToString();
                                            break;
                                        case "Asunto":
                                            asunto = Datos.InnerText.ToString();
                                            break;
                                        case "Contraseña":
                                            contraseña = Datos.InnerText.ToString();
                                            break;
                                        case "Cuerpo":
                                            cuerpo = Datos.InnerText.ToString();
                                            break;
                                        case "Servidor":
                                            servidor = Datos.InnerText.ToString();
                                            break;
                                        case "Puerto":
                                            // A non-numeric Puerto throws FormatException. The
                                            // catch shows it, and the form stays open.
                                            puerto = Convert.ToInt32(Datos.InnerText.ToString());
                                            break;
                                        default:
                                            break;
                                    }
                                }
                            }
                            break;
                        default:
                            break;
                    }
                }
                #endregion

                // Servidor and Puerto are not checked here. A missing Servidor leaves Host null,
                // and Send then throws.
                if (!string.IsNullOrEmpty(emisor) && !string.IsNullOrEmpty(receptor) && !string.IsNullOrEmpty(asunto) && !string.IsNullOrEmpty(contraseña) && !string.IsNullOrEmpty(cuerpo))
                {
                    #region Envia Correo
                    // Copies the workbook to the working directory under its bare name for the
                    // attachment. Copy does not overwrite, so an existing file with that name
                    // makes this throw.
                    File.Copy("RPTMetadatosvsDescargados/" + ExcelFileName, ExcelFileName);
                    MailMessage mail = new MailMessage();
                    mail.From = new MailAddress(emisor);
                    // A list of two addresses joined by a comma yields two recipients, each
                    // trimmed. An empty segment, such as one after a trailing comma, makes Add
                    // throw.
                    foreach(string r in receptor.Split(delimitador_receptor))
                    {
                        mail.To.Add(r.Trim());
                    }
                    mail.Subject = asunto.ToString();
                    mail.Body = cuerpo.ToString();
                    Attachment attachment = new Attachment(ExcelFileName);
                    mail.Attachments.Add(attachment);

                    SmtpClient smtp = new SmtpClient();
                    smtp.Host = servidor;
                    smtp.Port = puerto;
                    smtp.EnableSsl = false;
                    smtp.UseDefaultCredentials = false;
                    // Authenticates as the sender address, using the Contraseña value from the
                    // settings file.
                    smtp.Credentials = new NetworkCredential(emisor, contraseña);
                    smtp.EnableSsl = true;
                    try
                    {
                        smtp.Send(mail);
                    }
                    finally
                    {
                        // The attachment keeps the copied file open, so it is disposed before
                        // File.Delete removes the copy, whether or not Send succeeded.
                        attachment.Dispose();
                        mail.Attachments.Clear();
                        mail.Dispose();
                        smtp.Dispose();
                        File.Delete(ExcelFileName);
                    }
                    #endregion
                }
                // Reached whether or not mail was sent, ending the unattended run.
                this.Close();
            }
            catch (Exception mi_excepcion)
            {
                MessageBox.Show(string.Format("SendEmail:{0}", mi_excepcion.Message));
            }
            finally
            {
                CallBack_ExcelMultiSheet.FireEvent(new CLS_BackgroundResponseInfo() { StepCustom = "FINISHED" });
            }
        }
        #endregion
        
        #region Callbacks
        /// <summary>
        /// UI side of CallBack. It switches on the step string with exact matching; any unlisted
        /// step is ignored.
        /// </summary>
        private void CallBack_GralCallBack(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        // bEnableEvents is cleared for the duration of the work and set again by
                        // ERROR and FINISHED.
                        bEnableEvents = false;
                        Cursor = Cursors.WaitCursor;
                        LoadingSplash.Show();
                        SetProgramMessage("Procesando...");
                        break;

                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;

                    case "SHOWFORM":
                        // Binds the merged table. gridView1 then groups it by Proyecto and by the
                        // month of Fecha.
                        ResumengridControl.DataSource = (DataTable)e.Response.Obj;
                        ResumengridControl.Refresh();
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        // The title shows the Id of the project that was current when the step
                        // fired.
                        MessageBox.Show(e.Response.MssgGral, "Error " + IdProjectExc.ToString(), MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;

                    case "FINISHED":
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        SetProgramMessage("");
                        break;

                    // The step name is matched exactly as spelled, so senders must use this same
                    // spelling.
                    case "SETPROGRAMMESAGGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;

                    case "SETSPLASHDESCRIPTION":
                        LoadingSplash.SetDescription(e.Response.MssgGral);
                        break;
                }

            }
            catch (Exception mi_excepcion)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", mi_excepcion.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Same step handling as CallBack_GralCallBack, for events fired on CallBack_Email; it also
        /// uses LoadingSplash.
        /// </summary>
        private void CallBack_GralCallBack_Email(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        bEnableEvents = false;
                        Cursor = Cursors.WaitCursor;
                        LoadingSplash.Show();
                        SetProgramMessage("Procesando...");
                        break;

                    case "SHOWSPLASH":
                        LoadingSplash.SetCaption(e.Response.MssgGral);
                        LoadingSplash.SetDescription(e.Response.MssgDet);
                        break;

                    case "SHOWFORM":
                        ResumengridControl.DataSource = (DataTable)e.Response.Obj;
                        ResumengridControl.Refresh();
                        break;
                    case "ERROR":
                        bEnableEvents = true;
                        LoadingSplash.Hide();
                        MessageBox.Show(e.Response.MssgGral, "Error " + IdProjectExc.ToString(), MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;

                    case "FINISHED":
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        LoadingSplash.Hide();
                        SetProgramMessage("");
                        break;

                    case "SETPROGRAMMESAGGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;

                    case "SETSPLASHDESCRIPTION":
                        LoadingSplash.SetDescription(e.Response.MssgGral);
                        break;
                }

            }
            catch (Exception mi_excepcion)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack: {0}", mi_excepcion.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// UI side of the export channel. It uses LoadingSplash_ExcelMultiSheet, and it has no
        /// SHOWSPLASH or SHOWFORM cases, so senders use SETSPLASH to update the splash.
        /// </summary>
        private void CallBack_GralCallBack_ExcelMultiSheet(object sender, CLS_BackgroundResponse e)
        {
            try
            {
                switch (e.Response.StepCustom)
                {
                    case "BEGIN":
                        bEnableEvents = false;
                        Cursor = Cursors.WaitCursor;
                        SetProgramMessage("Procesando...");
                        LoadingSplash_ExcelMultiSheet.Show("Inicializando proceso", "Porfavor espere...");
                        break;

                    case "OBTENANIOINIFIN":
                        // Copies the chosen years into the MultiSheet fields, reading the combos
                        // here in the handler.
                        anioini_MultiSheet = Convert.ToInt32(AnioIniciocomboBoxEdit.SelectedItem);
                        aniofin_MultiSheet = Convert.ToInt32(AnioFincomboBoxEdit.SelectedItem);
                        break;

                    case "SETSPLASH":
                        LoadingSplash_ExcelMultiSheet.SetCaption(e.Response.MssgGral);
                        LoadingSplash_ExcelMultiSheet.SetDescription(e.Response.MssgDet);
                        break;

                    case "ERROR":
                        bEnableEvents = true;
                        LoadingSplash_ExcelMultiSheet.Hide();
                        MessageBox.Show(e.Response.MssgGral, "Error", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        break;

                    case "FINISHED":
                        bEnableEvents = true;
                        Cursor = Cursors.Default;
                        // Hides only the export splash; LoadingSplash is hidden by the FINISHED
                        // step on CallBack.
                        LoadingSplash_ExcelMultiSheet.Hide();
                        SetProgramMessage("");
                        break;

                    case "SETPROGRAMMESAGGE":
                        SetProgramMessage(e.Response.MssgGral);
                        break;
                }

            }
            catch (Exception mi_excepcion)
            {
                MessageBox.Show(string.Format("CallBack_GralCallBack_ExcelMultiSheet: {0}", mi_excepcion.Message), "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        #endregion
    }
}
