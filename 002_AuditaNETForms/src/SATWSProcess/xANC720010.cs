/*
 * Builds a reconciliation view of CFDI counts for one year and one company, and lets the user
 * re-download one month's metadata from the focused grid row. On load the form fills the company
 * lookup in one of three modes and fills the year list. Verificar queries monthly counts per type,
 * derives a status and a difference for each row, and enables the two download buttons only when
 * rows come back. Each download handler resolves the connection string again for the selected
 * company, fetches and imports data into temporary folders, deletes those folders in its finally
 * block, and re-runs Verificar to refresh the grid.
 */
using System;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraGrid.Views.Grid;
using DevExpress.XtraSplashScreen;
using AuditaNET.Classes;
using LORVAVEX.MINETRA.WinForms;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using ConnectorSATCore.EntityObjects.SATWSProcess;
using SATDownloaderCore.Classes;
using SATDownloaderCore.Entities;

namespace AuditaNET.Forms.SATWSProcess
{
    public partial class xANC720010 :
        eBookGeneralRibbonForm
    {
        #region "--[Variables globales]--"
        /// <summary>
        /// Connection string of the company the last action ran against; each handler overwrites it
        /// before use, so no value carries over safely between clicks.
        /// </summary>
        string strConnection = string.Empty;
        private int ProjectId;
        /// <summary>
        /// Settings and manager for the wait form that every long action shows and closes again in
        /// its finally block.
        /// </summary>
        DevExpress.XtraSplashScreen.SplashFormProperties splashProperties;
        SplashScreenManager splashScreen;
        CLS_MenuOptions MenuOption;
        CLS_AnalisisMetadatos AnalisisMetadatos;
        CLS_dbMetadatos_DAL dbMetadatosDAL;
        CLS_MetadatosSAT_BAL gMetadatosSATBAL;
        CLS_PHPMetadatos_BAL gPHPMetadatosSATBAL;
        /// <summary>
        /// Company data (RFC and names) for the connection in use; Load sets it from the system
        /// connection and each button handler replaces it with the selected company's data.
        /// </summary>
        CLS_CompaniaInfo CompanyInfo;
        CLS_CompaniaBAL CompanyBAL;

        #endregion

        #region "--[Constructor]--"
        public xANC720010()
        {
            InitializeComponent();
        }
        #endregion

        #region "--[Eventos de formulario]--"
        private void xANC720010_Load(object sender, EventArgs e)
        {
            try
            {
                FormNameBarStaticItem.Caption = Name;
                
                // The splash manager must exist before any handler runs, because every handler's
                // finally block reads IsSplashFormVisible.
                splashProperties = new DevExpress.XtraSplashScreen.SplashFormProperties();
                splashProperties.UseFadeInEffect = true;
                splashProperties.UseFadeOutEffect = true;
                splashScreen = new SplashScreenManager(typeof(WaitForm1), splashProperties);

                // CompanyInfo has to be loaded before the branch below, because SetProjectDefault
                // reads its RazonSocial and NombreComercial.
                CompanyBAL = new CLS_CompaniaBAL();
                CompanyBAL.ConnectionString = CONFIG.SystemConnectionString;
                CompanyInfo = CompanyBAL.GetCompaniaInfo();

                // Three company modes are checked in a fixed order, and the same order is repeated
                // in every handler: a MinetraCorp multi-company list, then a ProjectsSys
                // multi-company list, then a single default company.
                if (CLS_Funciones.EsMultiEmpresaByMinetraCorpSys())
                {
                    LoadProjects();
                }
                else if (CLS_Funciones.EsMultiEmpresaByProjectsSys())
                {
                    LoadProjectsByProjectsSys();
                }
                else
                {
                    SetProjectDefault();
                }

                // The list runs from 2010 to the current year, so an item's index plus 2010 is its
                // year, which is the rule every handler uses to read the year back.
                if (YearComboBoxEdit.Properties.Items.Count > 0) YearComboBoxEdit.Properties.Items.Clear();
                else
                    for (int i = 2010; i <= DateTime.Today.Year; i++)
                        YearComboBoxEdit.Properties.Items.Add(i);

                // Selects the last item, the current year: in 2024 the index is 14, which is the
                // item 2024.
                YearComboBoxEdit.SelectedIndex = DateTime.Today.Year - 2010;

                // Downloads stay off until Verificar has filled the grid, because both download
                // handlers read their month and type from the focused grid row.
                DDBMetadatosbarButtonItem.Enabled = false;
                DPHPMetadatosbarButtonItem.Enabled = false;

            }
            catch (Exception ex)
            {
                MessageBox.Show("xANC720010_Load: " + ex.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void VerificarSimpleButton_Click(object sender, EventArgs e)
        {
            try
            {
                // FechaInicial is 1 January of the chosen year. For a past year FechaFinal is 31
                // December at 23:59:59. For the current year FechaFinal is the last second of the
                // previous month, so the month in progress is left out: in March 2024 it is 29
                // February 2024 at 23:59:59.
                int Year = YearComboBoxEdit.SelectedIndex + 2010;
                DateTime FechaInicial = new DateTime(Year, 1, 1);
                DateTime FechaFinal;
                
                if(Year != DateTime.Today.Year)
                    FechaFinal = new DateTime(Year + 1, 1, 1).AddSeconds(-1);
                else
                    FechaFinal = new DateTime(Year, DateTime.Today.Month, 1).AddSeconds(-1);

                if (CLS_Funciones.EsMultiEmpresaByMinetraCorpSys())
                {
                    // Multi-company mode: the lookup's value is the project id, and the connection
                    // string for that project comes from the request business layer.
                    ProjectId = int.Parse(ProjectsLookUpEdit.EditValue.ToString());
                    strConnection = CLS_Solicitud_BAL.getConneccion(ProjectId);
                    dbMetadatosDAL = new CLS_dbMetadatos_DAL(strConnection);
                }
                else if(CLS_Funciones.EsMultiEmpresaByProjectsSys())
                {
                    ProjectId = int.Parse(ProjectsLookUpEdit.EditValue.ToString());
                    // Looks up the project row by id in the ProjectsSys table; if no row matches,
                    // the [0] index throws and the error is shown by the catch below.
                    DataRow ProjImpo = CLS_Funciones.GetProjectsEBookInfoByProjectSys().Select($"PROJECTID = '{ProjectId}'")?[0];
                    strConnection = ProjImpo?["ConnectionString"]?.ToString();
                    dbMetadatosDAL = new CLS_dbMetadatos_DAL(strConnection);
                }
                else
                {
                    // Single-company mode takes the project code and system connection from the
                    // configuration instead of the disabled lookup.
                    ProjectId = Convert.ToInt32(CONFIG.ProjectCode);
                    strConnection = CONFIG.SystemConnectionString;
                    dbMetadatosDAL = new CLS_dbMetadatos_DAL("");
                }
                // Reloads company data from the chosen connection, so the RFC passed to the query
                // belongs to the selected company.
                CompanyBAL = new CLS_CompaniaBAL();
                CompanyBAL.ConnectionString = strConnection;
                CompanyInfo = CompanyBAL.GetCompaniaInfo();

                if (!splashScreen.IsSplashFormVisible) splashScreen.ShowWaitForm();
                splashScreen.SetWaitFormCaption("Consultando información");
                splashScreen.SetWaitFormDescription("Cargando...");

                // Returns the counts for the date range and RFC, grouped by month and type; the
                // designer groups the grid by one column and sorts it by Tipo.
                DataTable Info = dbMetadatosDAL.GetCuadresResult(FechaInicial, FechaFinal, CompanyInfo.Rfc);

                if (Info != null && Info.Rows.Count > 0)
                {
                    // These three columns are not in the query result; they must be added before
                    // the loop, because the loop writes them on every row.
                    Info.Columns.Add(new DataColumn { ColumnName = "DiferenciaXML", DataType = typeof(int) });
                    Info.Columns.Add(new DataColumn { ColumnName = "EstatusMetadatos", DataType = typeof(Boolean) });
                    Info.Columns.Add(new DataColumn { ColumnName = "EstatusXML", DataType = typeof(Boolean) });

                    foreach (DataRow Row in Info.Rows)
                    {
                        // Empty counts become 0 first, because Convert.ToInt32 throws on DBNull.
                        Row["CANTIDAD_METADATOS"] = Row["CANTIDAD_METADATOS"] == DBNull.Value ? 0 : Row["CANTIDAD_METADATOS"];
                        Row["Cantidad_DetMetadatos"] = Row["Cantidad_DetMetadatos"] == DBNull.Value ? 0 : Row["Cantidad_DetMetadatos"];
                        Row["Cantidad_gMetadatosSAT"] = Row["Cantidad_gMetadatosSAT"] == DBNull.Value ? 0 : Row["Cantidad_gMetadatosSAT"];
                        Row["Cantidad_gPHPMetadatosSAT"] = Row["Cantidad_gPHPMetadatosSAT"] == DBNull.Value ? 0 : Row["Cantidad_gPHPMetadatosSAT"];
                        Row["CANTIDAD_SAT"] = Row["CANTIDAD_SAT"] == DBNull.Value ? 0 : Row["CANTIDAD_SAT"];

                        int Diferencia = 0;
                        int CFDIDiario = Convert.ToInt32(Row["CANTIDAD_METADATOS"]);
                        int Metadatos = Convert.ToInt32(Row["Cantidad_DetMetadatos"]);
                        int gMetadatosSAT = Convert.ToInt32(Row["Cantidad_gMetadatosSAT"]);
                        int PHPMetadatos = Convert.ToInt32(Row["Cantidad_gPHPMetadatosSAT"]);
                        int XML = Convert.ToInt32(Row["CANTIDAD_SAT"]);
                        // After sorting, aux[4] is the largest of the five counts, so Diferencia
                        // is how far the XML count falls short of it. Example: 120, 118, 120, 119
                        // and 115 XML give 120 − 115 = 5, so EstatusXML is false.
                        int[] aux = new int[] { CFDIDiario, Metadatos, gMetadatosSAT, PHPMetadatos, XML };
                        Array.Sort(aux);
                        Diferencia = Math.Abs(aux[4] - XML);

                        // The metadata status is true only when the daily CFDI count, the detail
                        // metadata count and the PHP count are equal and above zero; the
                        // gMetadatosSAT count plays no part here, only in the maximum above.
                        if (CFDIDiario == Metadatos && CFDIDiario > 0 && CFDIDiario == PHPMetadatos && CFDIDiario > 0)
                        {
                            Row["EstatusMetadatos"] = true;
                        }
                        else
                        {
                            Row["EstatusMetadatos"] = false;
                        }

                        Row["DiferenciaXML"] = Diferencia;

                        if (Diferencia == 0)
                            Row["EstatusXML"] = true;
                        else
                            Row["EstatusXML"] = false;
                    }

                    // Groups are expanded and columns fitted after binding so every month row
                    // shows right away.
                    ResultGridControl.DataSource = Info;
                    ResultGridView.ExpandAllGroups();
                    ResultGridView.BestFitColumns();
                    DDBMetadatosbarButtonItem.Enabled = true;
                    DPHPMetadatosbarButtonItem.Enabled = true;
                }
                else
                {
                    // With no rows the grid is cleared and downloads are turned off, so no handler
                    // can read a row from an old result.
                    ResultGridControl.DataSource = null;
                    DDBMetadatosbarButtonItem.Enabled = false;
                    DPHPMetadatosbarButtonItem.Enabled = false;
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show("VerificarSimpleButton_Click: " + ex.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Runs on success and on error alike, so the wait form never stays open after the
                // query.
                if (splashScreen.IsSplashFormVisible) splashScreen.CloseWaitForm();
            }
        }

        private void DDBMetadatosbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                // Resolves the connection for the chosen company the same way Verificar does, then
                // builds the metadata analysis, DAL and SAT business objects against it; all three
                // must share one connection so the downloaded rows land in the same database.
                if (CLS_Funciones.EsMultiEmpresaByMinetraCorpSys())
                {
                    ProjectId = int.Parse(ProjectsLookUpEdit.EditValue.ToString());
                    strConnection = CLS_Solicitud_BAL.getConneccion(ProjectId);
                    AnalisisMetadatos = new CLS_AnalisisMetadatos(strConnection) { ConnectionString = strConnection };
                    dbMetadatosDAL = new CLS_dbMetadatos_DAL(strConnection);
                    gMetadatosSATBAL = new CLS_MetadatosSAT_BAL(strConnection);
                }
                else if (CLS_Funciones.EsMultiEmpresaByProjectsSys())
                {
                    ProjectId = int.Parse(ProjectsLookUpEdit.EditValue.ToString());
                    DataRow ProjImpo = CLS_Funciones.GetProjectsEBookInfoByProjectSys().Select($"PROJECTID = '{ProjectId}'")?[0];
                    strConnection = ProjImpo?["ConnectionString"]?.ToString();
                    AnalisisMetadatos = new CLS_AnalisisMetadatos(strConnection) { ConnectionString = strConnection };
                    dbMetadatosDAL = new CLS_dbMetadatos_DAL(strConnection);
                    gMetadatosSATBAL = new CLS_MetadatosSAT_BAL(strConnection);
                }
                else
                {
                    ProjectId = Convert.ToInt32(CONFIG.ProjectCode);
                    strConnection = CONFIG.SystemConnectionString;
                    AnalisisMetadatos = new CLS_AnalisisMetadatos("");
                    dbMetadatosDAL = new CLS_dbMetadatos_DAL("");
                    gMetadatosSATBAL = new CLS_MetadatosSAT_BAL("");
                }
                
                CompanyBAL = new CLS_CompaniaBAL();
                CompanyBAL.ConnectionString = strConnection;
                CompanyInfo = CompanyBAL.GetCompaniaInfo();

                // The analysis writes its working files under TempMetadata\dbMetadatos, and the
                // finally block deletes the whole TempMetadata folder afterward.
                AnalisisMetadatos.ExecutionPath = Path.Combine(Environment.CurrentDirectory, "TempMetadata", "dbMetadatos");

                // Month name and type come from the focused grid row, and the year from the combo,
                // so a download always matches a row that Verificar showed.
                DataRow FocusedRow = ResultGridView.GetFocusedDataRow();
                string Mes = FocusedRow["Mes"].ToString();
                int Year = YearComboBoxEdit.SelectedIndex + 2010;
                string TipoProcess = FocusedRow["TIPO"].ToString();
                DialogResult Result = MessageBox.Show($"¿Desea descargar los metadatos " +
                    $"del mes de {Mes} de {Year}?", "Pregunta",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                if (Result == DialogResult.Yes)
                {
                    //Llenado del Objeto de Solicitud
                    var SolInfo = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo();
                    // The range is one calendar month. December is handled on its own because
                    // SetMonth + 1 would be 13, which DateTime rejects. Example: Marzo 2023 gives
                    // 1 March 2023 to 31 March 2023 at 23:59:59. A month name SetMonth does not
                    // know gives 0, and the constructor throws into the catch.
                    SolInfo.FechaInicial = new DateTime(Year, SetMonth(Mes), 1);

                    if (Mes != "Diciembre")
                        SolInfo.FechaFinal = new DateTime(Year, SetMonth(Mes) + 1, 1).AddSeconds(-1);
                    else
                        SolInfo.FechaFinal = new DateTime(Year + 1, 1, 1).AddSeconds(-1);

                    SolInfo.FechaSolicitud = DateTime.Now;
                    SolInfo.RFCSolicitante = CompanyInfo.Rfc;

                    // Any type other than EMITIDOS is treated as received, and the company RFC
                    // goes in as receptor instead of emisor.
                    if (TipoProcess.ToUpper() == "EMITIDOS")
                    {
                        SolInfo.RFCEmisor = CompanyInfo.Rfc;
                        AnalisisMetadatos.Tipo = SATProcessCore.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.EMITIDOS;
                    }
                    else
                    {
                        SolInfo.RFCReceptor = CompanyInfo.Rfc;
                        AnalisisMetadatos.Tipo = SATProcessCore.EntityObjects.SATWSProcess.CLS_SatCfdiDiarioInfo.Tipo.RECIBIDOS;
                    }
                    

                    if (!splashScreen.IsSplashFormVisible) splashScreen.ShowWaitForm();
                    splashScreen.SetWaitFormCaption("Importando Metadatos");
                    splashScreen.SetWaitFormDescription($"{TipoProcess} del mes de {Mes} de {Year}");

                    AnalisisMetadatos.InitialDate = SolInfo.FechaInicial;
                    AnalisisMetadatos.FinalDate = SolInfo.FechaFinal;
                    // Runs the metadata download for every receipt state; its rows are then read
                    // from TablaTemporal.
                    AnalisisMetadatos.StartProcess(ConnectorSATCore.EntityObjects.Enumeradores.Estado_Comprobante.Todos, true);

                    DataTable Tabla = AnalisisMetadatos.TablaTemporal;

                    if (Tabla != null && Tabla.Rows.Count >0)
                    {
                        // The same table is written twice, by bulk insert for the date range and
                        // by the SAT metadata import, and only when the download returned rows.
                        dbMetadatosDAL.InsertBulk(Tabla, SolInfo.FechaInicial, SolInfo.FechaFinal);
                        gMetadatosSATBAL.ImportMetadata(Tabla);
                    }

                    // Clears the analysis table so its rows are not imported again on a later run.
                    AnalisisMetadatos.TablaTemporal.Clear();
                }
                
            }
            catch (Exception ex)
            {
                MessageBox.Show("DDBMetadatosbarButtonItem_ItemClick: " + ex.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // The finally block also runs when the user answers No. It deletes the temp folder
                // recursively, closes the wait form, and re-runs Verificar so the grid shows the
                // new counts.
                string PathTemp = Path.Combine(Environment.CurrentDirectory, "TempMetadata");
                if (Directory.Exists(PathTemp)) Directory.Delete(PathTemp, true);
                if (splashScreen.IsSplashFormVisible) splashScreen.CloseWaitForm();
                VerificarSimpleButton.PerformClick();
            }
        }

        /// <summary>
        /// async void lets the retry delays await without freezing the form. Any exception must
        /// therefore be caught here, since no caller can observe it.
        /// </summary>
        private async void DPHPMetadatosbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                if (CLS_Funciones.EsMultiEmpresaByMinetraCorpSys())
                {
                    ProjectId = int.Parse(ProjectsLookUpEdit.EditValue.ToString());
                    strConnection = CLS_Solicitud_BAL.getConneccion(ProjectId);
                    gPHPMetadatosSATBAL = new CLS_PHPMetadatos_BAL(strConnection);

                    // SysFunctions.Global is shared state read by the Fiel and SQLFunctions
                    // objects created below, so it must be filled with the selected company's
                    // ebook and password connections before the FIEL download.
                    SysFunctions.ConfigureConnectionString();
                    SysFunctions.Global.EbookConnectionString = CLS_Solicitud_BAL.GetConnectionStringByProjectId(ProjectId);
                    SysFunctions.Global.PasswordConnectionString = CLS_Solicitud_BAL.GetConnectionStringPass(ProjectId);
                    SysFunctions.Global.ProjectName = ProjectsLookUpEdit.Text;
                    SysFunctions.Global.ProjectId = ProjectId;
                }
                else if (CLS_Funciones.EsMultiEmpresaByProjectsSys())
                {
                    ProjectId = int.Parse(ProjectsLookUpEdit.EditValue.ToString());
                    DataRow ProjImpo = CLS_Funciones.GetProjectsEBookInfoByProjectSys().Select($"PROJECTID = '{ProjectId}'")?[0];
                    // A second ProjectsSys table supplies the password connection for the same
                    // project id; a missing row throws into the catch as above.
                    DataRow ProjImpoPass = CLS_Funciones.GetProjectsPasswordInfoByProjectSys().Select($"PROJECTID = '{ProjectId}'")?[0];
                    strConnection = ProjImpo?["ConnectionString"]?.ToString();
                    gPHPMetadatosSATBAL = new CLS_PHPMetadatos_BAL(strConnection);

                    SysFunctions.ConfigureConnectionString();
                    SysFunctions.Global.EbookConnectionString = strConnection;
                    SysFunctions.Global.PasswordConnectionString = ProjImpoPass?["ConnectionString"]?.ToString();
                    SysFunctions.Global.ProjectName = ProjImpo?["PROJECTNAME"]?.ToString();
                    SysFunctions.Global.ProjectId = ProjectId;
                }
                else
                {
                    gPHPMetadatosSATBAL = new CLS_PHPMetadatos_BAL("");
                    strConnection = CONFIG.SystemConnectionString;

                    SysFunctions.ConfigureConnectionString();
                    SysFunctions.Global.EbookConnectionString = CONFIG.SystemConnectionString;
                    SysFunctions.Global.PasswordConnectionString = CONFIG.CONN_STRING_PASS;
                    SysFunctions.Global.ProjectName = CONFIG.ProjectName;
                    SysFunctions.Global.ProjectId = Convert.ToInt32(CONFIG.ProjectCode);
                }
                
                CompanyBAL = new CLS_CompaniaBAL();
                CompanyBAL.ConnectionString = strConnection;
                CompanyInfo = CompanyBAL.GetCompaniaInfo();


                DataRow FocusedRow = ResultGridView.GetFocusedDataRow();
                string Mes = FocusedRow["Mes"].ToString();
                int Year = YearComboBoxEdit.SelectedIndex + 2010;
                string TipoProcess = FocusedRow["TIPO"].ToString();
                DialogResult Result = MessageBox.Show($"¿Desea descargar los metadatos " +
                    $"del mes de {Mes} de {Year}?", "Pregunta",
                    MessageBoxButtons.YesNo, MessageBoxIcon.Question);

                if (Result == DialogResult.Yes)
                {
                    //Llenado del Objeto de Descarga
                    DownloadInfo DescargaInfo = new DownloadInfo
                    {
                        StartDate = new DateTime(Year, SetMonth(Mes), 1),
                        OutputFolder = Path.Combine(Environment.CurrentDirectory, "TempPHP"),
                        Rfc = CompanyInfo.Rfc,
                        CerFolder = Path.Combine(Environment.CurrentDirectory, "TempPHP", "FIEL"),
                        Ciec = new CLS_GeneralConfig_BAL(strConnection).GetGeneralConfigInfo().ContrasenaSAT,
                        TypeDownloand = TypeDownloand.XML
                    };

                    // Same one-month range and December rule as the metadata download.
                    if (Mes != "Diciembre")
                        DescargaInfo.EndDate = new DateTime(Year, SetMonth(Mes) + 1, 1).AddSeconds(-1);
                    else
                        DescargaInfo.EndDate = new DateTime(Year + 1, 1, 1).AddSeconds(-1);

                    // Exactly one of Emited and Received is set, matching the row's type; any type
                    // other than EMITIDOS counts as received.
                    if (TipoProcess.ToUpper() == "EMITIDOS")
                    {
                        DescargaInfo.Emited = true;
                        DescargaInfo.Received = false;
                    }
                    else
                    {
                        DescargaInfo.Emited = false;
                        DescargaInfo.Received = true;
                    }
                        

                    if (!splashScreen.IsSplashFormVisible) splashScreen.ShowWaitForm();
                    splashScreen.SetWaitFormCaption("Importando Metadatos");
                    splashScreen.SetWaitFormDescription($"{TipoProcess} del mes de {Mes} de {Year}");

                    // The FIEL files must be in CerFolder before the PHP process runs, since
                    // CerFolder is part of DescargaInfo.
                    new Fiel(new SQLFunctions(SysFunctions.Global)).DownloadLocal(DescargaInfo.CerFolder);

                    // A successful first attempt returns at once; the finally block still cleans
                    // up and refreshes the grid.
                    if (DownloadByPHPProcess(DescargaInfo)) return;

                    // reintento counts the retries after the first attempt: 1, 2 and 3, so there
                    // are four attempts in all. Failing on retry 3 throws, and the catch shows the
                    // message.
                    int reintento = 1;

                    do
                    {
                        splashScreen.SetWaitFormCaption("Reintentando Descarga");
                        splashScreen.SetWaitFormDescription($"Intento {reintento} de 3");

                        // Each retry waits 60 seconds without blocking the UI thread. The worst
                        // case is 3 minutes of waiting plus the time of four downloads.
                        await Task.Delay(60000);
                        bool DownloadSucces = DownloadByPHPProcess(DescargaInfo);

                        if (DownloadSucces) break;

                        // An exception raised inside DownloadByPHPProcess is not caught by this
                        // loop, so it ends all remaining retries at once.
                        if (!DownloadSucces && reintento == 3)
                        {
                            throw new Exception("No se pudo completar la descarga de metatados mediante esta opción");
                        }

                        reintento++;

                    } while (reintento < 4);

                    
                }

            }
            catch (Exception ex)
            {
                MessageBox.Show("DPHPMetadatosbarButtonItem_ItemClick: " + ex.Message, "Error.", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Removes the PHP output folder, the metadata folder used by the import, and the
                // session cookie file named after the company RFC in lower case. Then it closes
                // the wait form and refreshes the grid with Verificar.
                string PathTemp = Path.Combine(Environment.CurrentDirectory ?? "", "TempPHP");
                if (Directory.Exists(PathTemp)) Directory.Delete(PathTemp, true);

                string PathMD = Path.Combine(Environment.CurrentDirectory, "TempMetadata");
                if (Directory.Exists(PathMD)) Directory.Delete(PathMD, true);

                string PathScripts = Path.Combine(Environment.CurrentDirectory ?? "", "scripts", $"cookie-{CompanyInfo.Rfc.ToLower()}-fiel.json");
                if (File.Exists(PathScripts)) File.Delete(PathScripts);

                if (splashScreen.IsSplashFormVisible) splashScreen.CloseWaitForm();
                VerificarSimpleButton.PerformClick();
            }
        }

        /// <summary>
        /// Colours each data row green when both statuses are true and salmon otherwise; a DBNull
        /// status counts as false.
        /// </summary>
        private void ResultGridView_RowStyle(object sender, RowStyleEventArgs e)
        {
            try
            {
                // Group rows have negative handles and no status cells, so only data rows are
                // styled.
                if (e.RowHandle >= 0)
                {


                    Boolean Estatus = ResultGridView.GetRowCellValue(e.RowHandle, ResultGridView.Columns["EstatusMetadatos"]) != DBNull.Value ? Convert.ToBoolean(ResultGridView.GetRowCellValue(e.RowHandle, ResultGridView.Columns["EstatusMetadatos"])) : false;
                    Boolean EstatusXML = ResultGridView.GetRowCellValue(e.RowHandle, ResultGridView.Columns["EstatusXML"]) != DBNull.Value ? Convert.ToBoolean(ResultGridView.GetRowCellValue(e.RowHandle, ResultGridView.Columns["EstatusXML"])) : false;

                    if (Estatus && EstatusXML)
                    {
                        e.Appearance.BackColor = Color.LightGreen;
                    }
                    else
                    {
                        e.Appearance.BackColor = Color.Salmon;
                    }
                }
            }
            catch (Exception)
            {
                throw;
            }
        }

        #endregion

        #region "--[Métodos Privados]--"
        /// <summary>
        /// Binds the lookup to the MinetraCorp project list, showing PROJECTNAME and returning
        /// PROJECTID, and selects the first row so the handlers have a value to parse.
        /// </summary>
        private void LoadProjects()
        {
            try
            {
                DataTable Info = new CLS_Solicitud_BAL().getAllUserDBMINETRAconAuditaNet();
                ProjectsLookUpEdit.Properties.DataSource = Info;
                ProjectsLookUpEdit.Properties.DisplayMember = "PROJECTNAME";
                ProjectsLookUpEdit.Properties.ValueMember = "PROJECTID";
                ProjectsLookUpEdit.ItemIndex = 0;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadProjects: " + ex.Message);
            }
        }

        /// <summary>
        /// Same binding as LoadProjects, but the list comes from the ProjectsSys table that the
        /// handlers later search by PROJECTID.
        /// </summary>
        private void LoadProjectsByProjectsSys()
        {
            try
            {
                ProjectsLookUpEdit.Properties.DataSource = CLS_Funciones.GetProjectsEBookInfoByProjectSys();
                ProjectsLookUpEdit.Properties.DisplayMember = "PROJECTNAME";
                ProjectsLookUpEdit.Properties.ValueMember = "PROJECTID";
                ProjectsLookUpEdit.ItemIndex = 0;
            }
            catch (Exception ex)
            {
                throw new Exception("LoadProjectsByProjectsSys: " + ex.Message);
            }
        }
        
        /// <summary>
        /// Single-company mode: the lookup is disabled and holds one row with the configured
        /// project code. The name shown is the legal name, or the trade name when the legal name is
        /// blank.
        /// </summary>
        private void SetProjectDefault()
        {
            try
            {
                ProjectsLookUpEdit.Enabled = false;
                string razonSocial = string.IsNullOrWhiteSpace(CompanyInfo.RazonSocial) ? CompanyInfo.NombreComercial : CompanyInfo.RazonSocial;
                DataTable Info = new DataTable
                {
                    Columns =
                    {
                        new DataColumn { ColumnName = "PROJECTID"},
                        new DataColumn { ColumnName = "PROJECTNAME"},
                    }
                };

                DataRow NewRow = Info.NewRow();
                NewRow["PROJECTID"] = CONFIG.ProjectCode;
                NewRow["PROJECTNAME"] = razonSocial;
                Info.Rows.Add(NewRow);

                ProjectsLookUpEdit.Properties.DataSource = Info;
                ProjectsLookUpEdit.Properties.DisplayMember = "PROJECTNAME";
                ProjectsLookUpEdit.ItemIndex = 0;
            }
            catch (Exception ex)
            {
                throw new Exception("SetProjectDefault: " + ex.Message);
            }
        }

        /// <summary>
        /// Turns a Spanish month name into 1–12, ignoring case through ToUpper; any other text
        /// returns 0, which makes the callers' DateTime constructors throw.
        /// </summary>
        private int SetMonth(string Month)
        {
            int Mes = 0;

            switch (Month.ToUpper())
            {
                case "ENERO":
                    Mes = 1;
                    break;
                case "FEBRERO":
                    Mes = 2;
                    break;
                case "MARZO":
                    Mes = 3;
                    break;
                case "ABRIL":
                    Mes = 4;
                    break;
                case "MAYO":
                    Mes = 5;
                    break;
                case "JUNIO":
                    Mes = 6;
                    break;
                case "JULIO":
                    Mes = 7;
                    break;
                case "AGOSTO":
                    Mes = 8;
                    break;
                case "SEPTIEMBRE":
                    Mes = 9;
                    break;
                case "OCTUBRE":
                    Mes = 10;
                    break;
                case "NOVIEMBRE":
                    Mes = 11;
                    break;
                case "DICIEMBRE":
                    Mes = 12;
                    break;
            }

            return Mes;
        }

        /// <summary>
        /// Runs one PHP download attempt and returns false for empty output, output containing
        /// ERROR, or "TOTAL FOUND: 0". The caller retries on false, so a month with no receipts is
        /// retried three times before its error is shown.
        /// </summary>
        private Boolean DownloadByPHPProcess(DownloadInfo downloadInfo)
        {
            try
            {
                string phpResult = PhpProcess.RunProcess(downloadInfo, downloadCanceled: false, isDailyDownload: false);
                phpResult?.Trim();
                if (string.IsNullOrWhiteSpace(phpResult))
                {
                    return false;
                }
                if (phpResult.Contains("ERROR"))
                {
                    return false;
                }
                if (phpResult.Contains("TOTAL FOUND: 0"))
                {
                    return false;
                }

                // The PHP process leaves metadata*.txt files in the current directory; they are
                // moved into TempMetadata\gPHPMetadatos so the finally block of the caller removes
                // them.
                DirectoryInfo directory = new DirectoryInfo(Environment.CurrentDirectory);
                FileInfo[] Files = directory.GetFiles("metadata*.txt");
                string sourcePath = Path.Combine(Environment.CurrentDirectory, "TempMetadata", "gPHPMetadatos");
                if (!Directory.Exists(sourcePath))
                {
                    Directory.CreateDirectory(sourcePath);
                }

                if (Files != null && Files.Length > 0)
                {
                    foreach (FileInfo file in Files)
                    {
                        // A file with the same name in the target folder is deleted first, because
                        // File.Move fails when the destination already exists.
                        if (File.Exists(sourcePath + @"\" + file.Name)) File.Delete(sourcePath + @"\" + file.Name);
                        File.Move(file.FullName, sourcePath + @"\" + file.Name);
                    }
                }

                // Imports every metadata file in the folder, including any left there earlier, and
                // clears TablaTemporal after each file so rows are not imported twice.
                directory = new DirectoryInfo(sourcePath);
                Files = directory.GetFiles("metadata*.txt");
                if (Files != null && Files.Length > 0)
                {
                    foreach (FileInfo file in Files)
                    {
                        gPHPMetadatosSATBAL.ImportMetadata(gPHPMetadatosSATBAL.FileToTable(file.FullName));
                        gPHPMetadatosSATBAL.TablaTemporal.Clear();
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                // Rewraps the error with the method name; the caller's retry loop does not catch
                // it, so the error reaches the handler's message box.
                throw new Exception("DownloadByPHPProcess: " + ex.Message);
            }
        }
        #endregion
    }
}
