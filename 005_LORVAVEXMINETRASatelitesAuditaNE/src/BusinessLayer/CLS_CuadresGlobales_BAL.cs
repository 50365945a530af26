/*
 * Builds per-year reports that compare the metadata book with the CFDI book, either across every
 * project the current user may open or for a single one, and sets up the report, help, subset,
 * dashboard and button definitions that show those results. GetPorcentajesMultiempresa loads the
 * user's permitted projects into dtProjects, resolves a connection per project and merges each
 * project's report rows into one table. GetDataTableComprobantesFaltantesMultiempresa later looks
 * the chosen project up in that same dtProjects, so it must run after a GetPorcentajesMultiempresa
 * call. The SQL comes from resource templates whose placeholder tokens are replaced with physical
 * table names, the year, the month and a quoted project name. GetOrCreateDashboardMetadatosVSCFDI
 * chains the setup steps: year help, dashboard save, then the "Ver faltantes." button, which needs
 * the pending-import subset, which in turn is only created when the pending-import report already
 * exists.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.EVRERA.BackgroundTask;
using System.Windows.Forms;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    // these names stand in two of the referenced namespaces: the one this file means
    using CLS_HELP = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_HELP;

    /// <summary>
    /// Keeps the project connection string and name copied from CONFIG, plus the permitted-projects
    /// table, which is cached between calls. The multi-project methods therefore depend on the
    /// order in which they are called on the same instance.
    /// </summary>
    public class CLS_CuadresGlobales_BAL
    {
        //------------------------------------------------------
        //			VARIABLES
        //------------------------------------------------------
        private const string MetadatosVSCFDIReport = "MetadatosVSCFDI";
        /// <summary>
        /// Serves as the report name when the report is saved and looked up, and as the Code of the
        /// subset built on that report.
        /// </summary>
        private const string ComprobantesPendientesAImportarMetadatosReport = "ComprobantesPendientesImportarMetadatos";
        /// <summary>
        /// Key used to look the dashboard up by name and the name it is saved under, so repeated
        /// setup runs find the same dashboard.
        /// </summary>
        private const string DashboardName = "DashboardMetadatosVSCFDI";
        //------------------------------------------------------
        //			PROPIEDADES
        //------------------------------------------------------
        /// <summary>
        /// Cadena de conexión
        /// </summary>
        public string ConnectionString { get; set; }
        public string ProjectName
        {
            get;
            set;
        }
        /// <summary>
        /// Holds the same text as ComprobantesPendientesAImportarMetadatosReport. The subset is
        /// looked up by this name and saved with that Code, so a subset created once is found on
        /// later runs.
        /// </summary>
        private string SubsetNotImportedCFDIName = "ComprobantesPendientesImportarMetadatos";
        /// <summary>
        /// Relative path resolved by Path.GetFullPath against the process's current directory, not
        /// the assembly folder. The icon is only attached when a file exists there.
        /// </summary>
        private string FilePath = @"..\..\..\SATProcessCore\Resources\Order.png";
        /// <summary>
        /// Resolves book table names for the year/month helps and the report builders. This class
        /// does not set its ConnectionString.
        /// </summary>
        CLS_MAESTRA MaestraDAL = new CLS_MAESTRA();
        /// <summary>
        /// Starts with no columns. GetPorcentajesMultiempresa replaces it with the
        /// permitted-projects result, and GetDataTableComprobantesFaltantesMultiempresa filters it
        /// by PROJECTNAME.
        /// </summary>
        DataTable dtProjects = new DataTable();

        #region Constructors

        /// <summary>
        /// With an empty CONFIG.SystemConnectionString, both ConnectionString and ProjectName stay
        /// null. GetListAnios and the dashboard setup then run without a connection string.
        /// </summary>
        public CLS_CuadresGlobales_BAL()
        {


            if (!string.IsNullOrEmpty(CONFIG.SystemConnectionString))
            {
                ConnectionString = CONFIG.SystemConnectionString;
                ProjectName = CONFIG.ProjectName;
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Returns one row (PROJECTNAME, PROJECTID) for each project the current user's initials
        /// may open, either through a direct permit or through any group the user belongs to. It
        /// runs against the corporate database.
        /// </summary>
        public static DataTable GetProjectsWithModuleByUserInitials()
        {
            try
            {
                // The corporate configuration is loaded from MinetraCorp.sys in the application
                // folder only when no server is set yet; later calls reuse the loaded values.
                if (string.IsNullOrWhiteSpace(CONFIG_CORP.DbMinetraServer))
                {
                    if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MinetraCorp.sys")))
                        throw new Exception("No se encontró el archivo MinetraCorp.sys");

                    // Reads the corporate settings named MinetraCorp from the application base
                    // folder into the shared CONFIG_CORP. Later calls skip this because
                    // DbMinetraServer is then set.
                    CONFIG_CORP = new PROCNASA.BusinessLayer.CLS_ConfigCorp("MinetraCorp", AppDomain.CurrentDomain.BaseDirectory);
                    CONFIG_CORP.Read();
                }

                StringBuilder SBSql = new StringBuilder();

                // The initials are embedded as a literal, with each single quote doubled so it
                // stays inside the string: AB'C becomes 'AB''C'. Null initials become an empty
                // string.
                SBSql.AppendLine("DECLARE @USUARIO NVARCHAR(50); SET @USUARIO='" + (gUsuario.Iniciales ?? string.Empty).Replace("'", "''") + "';");
                // Direct permits: project keys granted to these initials with PERMIT=1.
                SBSql.AppendLine("SELECT PROJECTKEY AS PROJECTID INTO #UP FROM DBPROJECTPERMIT WHERE INICIALES=@USUARIO AND PERMIT=1");

                SBSql.AppendLine("SELECT GROUP_NAME INTO #USERGROUPS FROM DBREL_GROUP_USER WHERE INICPW=@USUARIO");

                // Group permits: project codes granted with PERMIT=1 to any group listed for the
                // user in DBREL_GROUP_USER.
                SBSql.AppendLine("SELECT PROJECT_CODE AS PROJECTID INTO #GP FROM DBPROJECT_PERMIT_GROUPS INNER JOIN #USERGROUPS ON PERMIT=1 AND GROUP_CODE=GROUP_NAME");

                // UNION removes duplicates, so a project granted both directly and through a group
                // yields one row.
                SBSql.AppendLine("SELECT PROJECTID INTO #P FROM #UP UNION SELECT PROJECTID FROM #GP");

                // COLLATE DATABASE_DEFAULT gives the temp-table key and DBPROJECTS.PROJECTKEY the
                // same collation, so the comparison does not fail on a collation conflict. The key
                // is matched on PROJECTKEY, but the id returned is DBPROJECTS.PROJECTID.
                SBSql.AppendLine("SELECT DBPROJECTS.PROJECTNAME, DBPROJECTS.PROJECTID INTO #PROJECTS FROM #P INNER JOIN DBPROJECTS ON #P.PROJECTID COLLATE DATABASE_DEFAULT=DBPROJECTS.PROJECTKEY");

                SBSql.AppendLine("SELECT * FROM #PROJECTS");

                // The result set is produced by the SELECT above, so dropping the temp tables
                // afterwards clears them from the session without changing what is returned.
                SBSql.AppendLine("DROP TABLE #UP");
                SBSql.AppendLine("DROP TABLE #USERGROUPS");
                SBSql.AppendLine("DROP TABLE #GP");
                SBSql.AppendLine("DROP TABLE #P");
                SBSql.AppendLine("DROP TABLE #PROJECTS");

                return SqlHelper.ExecuteDatatable(SBSql.ToString(), CONFIG_CORP.DbMinetraConnectionString, 999);
            }
            catch (Exception ex)
            {
                throw new Exception("GetProjectsWithModuleByUser: " + ex.Message);
            }
        }
        /// <summary>
        /// Loads the project's stored settings by id and returns a connection string to its eBook
        /// database. It also overwrites the shared CONFIG values (database names, credentials,
        /// license fields and all derived connection strings) with that project's values.
        /// </summary>
        private string GetConnectionStringOfProject(int ProjectId)
        {
            try
            {
                string conecto = string.Empty;

                CLS_ProjectInfo oProject = new CLS_Project().GetProjectFromSys(ProjectId);

                CLS_DatabaseConnectionInfo oConexion = new CLS_DatabaseConnectionInfo();
                oConexion.Server = oProject.EbookServer;
                oConexion.Database = oProject.EbookDatabase;
                oConexion.UserName = oProject.EbookUser;
                oConexion.Password = oProject.EbookPassword;
                conecto = new CLS_DatabaseConnection().GetConnectionString(oConexion);

                CONFIG.DbEstuder = oProject.EstuderDatabase;
                CONFIG.DbPass = oProject.PasswordDatabase;
                CONFIG.DbSystem = oProject.EbookDatabase;
                CONFIG.Password = oProject.PasswordPassword;
                CONFIG.ProjectName = oProject.ConfigurationName;
                CONFIG.Server = oProject.PasswordServer;
                CONFIG.Username = oProject.PasswordUser;
                CONFIG.LicenseCode = oProject.IdSerial.ToString();
                CONFIG.ProjectCode = oProject.Id.ToString();
                CONFIG.LicenseObjectId = oProject.LicenseObjectId;
                CONFIG.LicenseSerial = oProject.LicenseSerial;
                // A non-empty user name produces SQL logins, for example
                // "server=S1;uid=u;pwd=p;database=D". An empty one switches all three strings to
                // Integrated Security on the same server.
                if (!string.IsNullOrEmpty(CONFIG.Username))
                {
                    CONFIG.SystemConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbSystem.ToString().Trim());
                    CONFIG.PassConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbPass.ToString().Trim());
                    CONFIG.EstuderConnectionString = string.Format("server={0};uid={1};pwd={2};database={3}", CONFIG.Server.ToString().Trim(), CONFIG.Username.ToString().Trim(), CONFIG.Password.ToString().Trim(), CONFIG.DbEstuder.ToString().Trim());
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
                CONFIG.CLAVE_SISTEMA = Properties.Resources.ProgramName;


                return conecto;
            }
            catch (Exception ex)
            {
                throw new Exception("GetConnectionStringOfProject: " + ex.Message);
            }
        }
        /// <summary>
        /// Pass ProjectID 0 to combine every permitted project, or a PROJECTID from dtProjects to
        /// report on that one only. dtProjects is refreshed on every call and kept for the
        /// drill-down method. CallBack receives a SHOWSPLASH progress event before each project.
        /// </summary>
        public DataTable GetPorcentajesMultiempresa(int anio, CLS_BackgroundCallBack CallBack, int ProjectID = 0)
        {
            try
            {
                DataTable resultado = new DataTable();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento...",
                    MssgDet = $"Consultando proyectos",
                });
                dtProjects = GetProjectsWithModuleByUserInitials();
                string connection;
                if (ProjectID == 0)
                {
                    if (dtProjects != null && dtProjects.Rows.Count > 0)
                    {
                        foreach (DataRow row in dtProjects.Rows)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                            {
                                StepCustom = "SHOWSPLASH",
                                MssgGral = "Espere un momento...",
                                MssgDet = "Revisando proyecto " + Convert.ToString(row["PROJECTNAME"]),
                            });
                            // Each project gets its own connection from its PROJECTID, so the
                            // report runs against that project's database.
                            connection = SATWSProcess.CLS_Solicitud_BAL.getConneccion(Convert.ToInt32(row["PROJECTID"].ToString()));
                            DataTable tempDataTable = GetMetadatosVSCFDIDataTable(connection, Convert.ToString(row["PROJECTNAME"]), anio);
                            if (tempDataTable != null && tempDataTable.Rows.Count > 0)
                            {
                                // DataTable.Merge adds any missing columns to the initially empty
                                // result and appends rows. For example, projects returning 12, 0
                                // and 5 rows yield 17 rows, and the empty project is skipped.
                                resultado.Merge(tempDataTable);
                            }
                        }
                    }
                }
                else
                {
                    // Finds the project row by numeric PROJECTID in the freshly loaded dtProjects,
                    // then runs the same per-project steps as the loop above.
                    DataRow row = dtProjects.Select($"PROJECTID = {ProjectID}")[0];
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo()
                    {
                        StepCustom = "SHOWSPLASH",
                        MssgGral = "Espere un momento...",
                        MssgDet = $"Revisando proyecto " + row["PROJECTNAME"].ToString(),
                    });
                    connection = SATWSProcess.CLS_Solicitud_BAL.getConneccion(Convert.ToInt32(row["PROJECTID"].ToString()));
                    DataTable tempDataTable = GetMetadatosVSCFDIDataTable(connection, row["PROJECTNAME"].ToString(), anio);
                    if (tempDataTable != null && tempDataTable.Rows.Count > 0)
                    {
                        resultado.Merge(tempDataTable);
                    }
                }

                return resultado;
            }
            catch (Exception ex)
            {
                throw new Exception("GetPorcentajesMultiempresa: " + ex.Message);
            }
        }
        /// <summary>
        /// Resolves this project's physical tables for the gMaestraSAT, gMetadatosSAT and Meses
        /// books, substitutes them, the year and the quoted project name into the report template,
        /// and runs it. It returns an empty table when the names cannot be resolved.
        /// </summary>
        private DataTable GetMetadatosVSCFDIDataTable(string connection, string projectName, int anio)
        {
            try
            {
                DataTable result = new DataTable();
                CLS_MAESTRA dalMaster = new CLS_MAESTRA();
                dalMaster.ConnectionString = connection;

                string headerTableName;
                string metadatosTableName;

                try
                {
                    headerTableName = dalMaster.GetHeaderTableName("gMaestraSAT");
                    metadatosTableName = dalMaster.GetHeaderTableName("gMetadatosSAT");
                }
                catch (Exception ex)
                {
                    // A project where the book names cannot be looked up contributes an empty
                    // table instead of an exception, so the multi-project loop can continue with
                    // the next project.
                    return result;
                }
                

                string mesesName = dalMaster.GetHeaderTableName("Meses");
                // Both the header and the metadata table names are required. If either resolves
                // empty, the query is skipped and the empty table is returned.
                if (!string.IsNullOrEmpty(headerTableName) && !string.IsNullOrEmpty(metadatosTableName))
                {

                    // string.Replace substitutes every occurrence of each token. The year goes in
                    // as bare digits, such as 2023, and the project name goes in as a quoted
                    // literal with doubled single quotes.
                    result = SqlHelper.ExecuteDatatable(
                    Properties.Resources.usp_RPT_MetadatosVSCFDI.ToString()
                    .Replace("@GMAESTRASAT", headerTableName)
                    .Replace("@GMETADATOS", metadatosTableName)
                    .Replace("@ANIO", anio.ToString())
                    .Replace("@MESES", mesesName)
                    .Replace("@PROYECTO", "'" + (projectName ?? string.Empty).Replace("'", "''") + "'"),
                    connection, 999);

                }


                return result;

            }
            catch (Exception ex)
            {

                throw new Exception(ex.Message);
            }
        }
        /// <summary>
        /// Shows the pending-import rows for one project, year and month. The project is found by
        /// name in dtProjects as loaded by the last GetPorcentajesMultiempresa call, and the result
        /// is empty when no row has that name.
        /// </summary>
        public DataTable GetDataTableComprobantesFaltantesMultiempresa(int anio, int numeroMes, string proyecto)
        {
            try
            {
                DataTable resultado = new DataTable();
                // The name is quoted for the DataTable.Select filter expression, with single
                // quotes doubled so the filter parses.
                DataRow[] projectDr = dtProjects.Select("PROJECTNAME = '" + (proyecto ?? string.Empty).Replace("'", "''") + "'");
                if (projectDr != null && projectDr.Length > 0)
                {
                    string connection = SATWSProcess.CLS_Solicitud_BAL.getConneccion(Convert.ToInt32(Convert.ToString(projectDr[0]["PROJECTID"])));
                    CLS_MAESTRA dalMaster = new CLS_MAESTRA();
                    dalMaster.ConnectionString = connection;
                    string headerTableName = dalMaster.GetHeaderTableName("gMaestraSAT");
                    string metadatosTableName = dalMaster.GetHeaderTableName("gMetadatosSAT");
                    // This template takes table names, year and month but no project token, so its
                    // rows do not carry the project name.
                    resultado = SqlHelper.ExecuteDatatable(
                        Properties.Resources.usp_RPT_ComprobantesPendientesImportarMetadatos.ToString()
                            .Replace("@GMAESTRA", headerTableName)
                            .Replace("@GMETADATOS", metadatosTableName)
                            .Replace("@ANIO", anio.ToString())
                            .Replace("@MES", numeroMes.ToString()),
                        connection, 999);
                }
                return resultado;
            }
            catch (Exception ex)
            {
                throw new Exception("GetDataTableComprobantesFaltantesMultiempresa: " + ex.Message);
            }
        }
        /// <summary>
        /// Reads every NUMEROANIO value from the year book's physical table over ConnectionString
        /// and returns them in the order the query returns them. The array is empty when the table
        /// has no rows.
        /// </summary>
        public int[] GetListAnios()
        {
            try
            {
                List<int> years = new List<int>();

                CLS_AniosBAL oAnios = new CLS_AniosBAL();

                string idAnios = MaestraDAL.GetHeaderTableName(oAnios.BookName);
                DataTable dtAnios = SqlHelper.ExecuteDatatable("SELECT NUMEROANIO FROM " + idAnios, ConnectionString);
                if (dtAnios != null && dtAnios.Rows.Count > 0)
                {
                    foreach (DataRow row in dtAnios.Rows)
                    {
                        years.Add(Convert.ToInt32(row["NUMEROANIO"]));
                    }
                }
                return years.ToArray();
            }
            catch (Exception ex)
            {
                throw new Exception("GetListAnios: " + ex.Message);
            }
        }
        /// <summary>
        /// Returns the pending-import subset, creating it when missing. Creation needs the
        /// pending-import report to exist already (an id greater than 0); otherwise null is
        /// returned and nothing is saved.
        /// </summary>
        public CLS_SubsetInfo GetOrCreateNotImportedCFDISubset()
        {
            try
            {

                CLS_SubSet oSubSet = new CLS_SubSet();

                CLS_SubsetInfo oSubsetInfo = oSubSet.GetSubSetConfiguration(SubsetNotImportedCFDIName);
                if (null == oSubsetInfo)
                {
                    int IdReport = (new CLS_ReportBAL()).GetId(ComprobantesPendientesAImportarMetadatosReport);
                    if (IdReport > 0)
                    {
                        oSubsetInfo = new CLS_SubsetInfo();

                        oSubsetInfo.MultiSelect = false;
                        oSubsetInfo.Code = ComprobantesPendientesAImportarMetadatosReport;
                        oSubsetInfo.DisplayEmailButton = true;
                        oSubsetInfo.DisplayExcelButton = true;
                        oSubsetInfo.DisplayPreviewButton = false;
                        oSubsetInfo.SourceId = IdReport;
                        oSubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;
                        oSubsetInfo.Title = "Metadatos sin comprobantes importados";

                        // The id returned by Save is stored on the object so callers can link the
                        // subset, for example as a button's OptionTypeId.
                        oSubsetInfo.Id = oSubSet.Save(oSubsetInfo);
                    }
                    return oSubsetInfo;
                }
                else
                    return oSubsetInfo;
            }
            catch (Exception ex)
            {
                throw new Exception("GetOrCreateMissingCFDISubset: " + ex.Message);
            }
        }
        /// <summary>
        /// Attaches the "Ver faltantes." button, which opens the pending-import subset, to the
        /// given dashboard. It returns false without saving when DashboardId is 0 or less or no
        /// subset is available, and otherwise returns whether Save returned a non-zero value.
        /// </summary>
        public bool AddBotonesVisualesToDashboard(int DashboardId)
        {
            try
            {
                string FullPath = Path.GetFullPath(FilePath);

                int Success = 0;
                if (DashboardId > 0)
                {
                    #region Botones

                    // Consultar si existe un boton configurado a nivel Dashboard sino lo sustituye completamente
                    CLS_Button oCLS_Button = new CLS_Button();
                    CLS_ButtonInfo oCLS_ButtonInfo = new CLS_ButtonInfo();
                    List<CLS_ButtonInfo> lstButtons = oCLS_Button.FindBy(oCLS_ButtonInfo);

                    CLS_SubsetInfo oSubsetInfo = GetOrCreateNotImportedCFDISubset();
                    if (oSubsetInfo == null)
                        return false;

                    // Searches for a button with this dashboard, program, section and prompt. If
                    // one exists, the first match is reused so its stored fields go into Save;
                    // otherwise this search object itself is filled in and saved.
                    oCLS_ButtonInfo = new CLS_ButtonInfo
                    {
                        IdConfiguracion = DashboardId,
                        ProgramName = CLS_ButtonInfo.eProgramName.DASH_NUEVO.ToString(),
                        ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.BUTTON.ToString(),
                        Prompt = "Ver faltantes.",
                    };

                    lstButtons = oCLS_Button.FindBy(oCLS_ButtonInfo);
                    if (lstButtons != null && lstButtons.Count > 0)
                    {
                        oCLS_ButtonInfo = lstButtons[0];
                    }

                    if (lstButtons == null || lstButtons.Count >= 0)
                    {


                        // Every field is set again even on a reused button, so the saved button
                        // always points at the current subset id and settings.
                        oCLS_ButtonInfo.IdConfiguracion = DashboardId;
                        oCLS_ButtonInfo.ProgramName = CLS_ButtonInfo.eProgramName.DASH_NUEVO.ToString();
                        oCLS_ButtonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.BUTTON.ToString();
                        oCLS_ButtonInfo.Prompt = "Ver faltantes.";
                        oCLS_ButtonInfo.ProcessType = CLS_ButtonInfo.eType.Invoke;
                        oCLS_ButtonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subset;
                        oCLS_ButtonInfo.Description = "Permite ver los comprobantes que faltan por descargar.";
                        oCLS_ButtonInfo.OptionTypeId = Convert.ToString(oSubsetInfo.Id);
                        oCLS_ButtonInfo.Order = 1;
                        // Filter parameter 01 maps to the year and 02 to the month, matching the
                        // order of the questions (year, then month) on the pending-import report.
                        oCLS_ButtonInfo.MinetraParameters = "FILTER_PARM01=&ANIO;FILTER_PARM02=&NUMEROMES";
                        oCLS_ButtonInfo.Enabled = true;

                        // IconPath is only set when the file exists at the resolved path;
                        // otherwise the button keeps whatever icon it already had.
                        if (!string.IsNullOrEmpty(FullPath))
                        {
                            if (File.Exists(FullPath))
                                oCLS_ButtonInfo.IconPath = FullPath;
                        }

                    }

                    Success = oCLS_Button.Save(oCLS_ButtonInfo);

                    #endregion

                }
                if (Success == 0)
                    return false;
                else
                    return true;
            }
            catch (Exception ex)
            {
                throw new Exception("AddBotonesVisualesToDashboard: " + ex.Message);
            }
        }

        /// <summary>
        /// Returns the id of the help named "AYUDA-Meses", creating it over the month book's table
        /// with NumeroMes and NombreMes columns when none is found. It returns 0 when the month
        /// book has no table name.
        /// </summary>
        public int GetOrCreateHelpMeses()
        {
            try
            {
                CLS_MesesBAL oMeses = new CLS_MesesBAL();

                string idMeses = MaestraDAL.GetHeaderTableName(oMeses.BookName);

                int idhelp = 0;
                if (!string.IsNullOrEmpty(idMeses))
                {
                    CLS_HELP oHelp = new CLS_HELP();
                    CLS_TabEstInfo oTabEstInfo = new CLS_TabEstInfo()
                    {
                        Description = "AYUDA-Meses",
                    };

                    // FindBy is searched by Description only, so the first existing "AYUDA-Meses"
                    // help is reused regardless of its table.
                    List<CLS_TabEstInfo> lstTabEst = oHelp.FindBy(oTabEstInfo);

                    if (lstTabEst != null && lstTabEst.Count > 0)
                    {

                        idhelp = lstTabEst[0].Id;
                    }
                    else
                    {
                        oTabEstInfo.Field1 = "NumeroMes";
                        oTabEstInfo.Field2 = "NombreMes";
                        // The code is "AF4-" followed by the book id of the table, for example
                        // book 57 gives "AF4-57".
                        oTabEstInfo.Code = string.Format("AF4-{0}", MaestraDAL.GetBookIdbyTableName(idMeses));
                        oTabEstInfo.Header1 = "NumeroMes";
                        oTabEstInfo.Header2 = "NombreMes";
                        oTabEstInfo.TableName = idMeses;
                        oTabEstInfo.Id = oHelp.Insert(oTabEstInfo);
                        idhelp = oTabEstInfo.Id;
                    }
                }
                return idhelp;

            }
            catch (Exception ex)
            {
                throw new Exception("GetOrCreateHelpMeses");
            }
        }
        /// <summary>
        /// Same lookup-or-create as GetOrCreateHelpMeses, but over the year book with a single
        /// NumeroAnio column. Exceptions pass through without a method-name prefix.
        /// </summary>
        public int GetOrCreateHelpAnios()
        {

            CLS_AniosBAL oAnios = new CLS_AniosBAL();

            string idAnios = MaestraDAL.GetHeaderTableName(oAnios.BookName);

            int idhelp = 0;
            if (!string.IsNullOrEmpty(idAnios))
            {
                CLS_HELP oHelp = new CLS_HELP();
                CLS_TabEstInfo oTabEstInfo = new CLS_TabEstInfo()
                {
                    Description = "AYUDA-Anios",
                };

                List<CLS_TabEstInfo> lstTabEst = oHelp.FindBy(oTabEstInfo);

                if (lstTabEst != null && lstTabEst.Count > 0)
                {

                    idhelp = lstTabEst[0].Id;
                }
                else
                {
                    oTabEstInfo.Field1 = "NumeroAnio";
                    oTabEstInfo.Code = string.Format("AF4-{0}", MaestraDAL.GetBookIdbyTableName(idAnios));
                    oTabEstInfo.Header1 = "NumeroAnio";
                    oTabEstInfo.TableName = idAnios;
                    oTabEstInfo.Id = oHelp.Insert(oTabEstInfo);
                    idhelp = oTabEstInfo.Id;
                }
            }
            return idhelp;
        }
        /// <summary>
        /// Returns the metadata-vs-CFDI report id. An existing report whose ActualizarPorChk is
        /// false is returned untouched. A missing or updatable report is rebuilt from the template
        /// and saved.
        /// </summary>
        public int GetOrCreateReportMetadatosVSCFDI()
        {
            try
            {
                CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
                CLS_ReportInfo oReportInfo = oReportBAL.GetReport(MetadatosVSCFDIReport);

                if (oReportInfo == null || oReportInfo.Id <= 0)
                {
                    oReportInfo = new CLS_ReportInfo();
                    oReportInfo.ActualizarPorChk = true;
                }
                else
                {
                    if (!oReportInfo.ActualizarPorChk)
                        return oReportInfo.Id;
                }
                string headerTableName = MaestraDAL.GetHeaderTableName("gMaestraSAT");
                string metadatosTableName = MaestraDAL.GetHeaderTableName("gMetadatosSAT");
                string mesesName = MaestraDAL.GetHeaderTableName("Meses");

                // The table names and project name are fixed into the SQL now, but @ANIO stays in
                // the text so it can be filled from the report's year question.
                string template = Properties.Resources.usp_RPT_MetadatosVSCFDI.ToString();
                template = template.Replace("@GMAESTRASAT", headerTableName);
                template = template.Replace("@GMETADATOS", metadatosTableName);
                template = template.Replace("@MESES", mesesName);
                // ProjectName is the value copied from CONFIG in the constructor. A null name
                // becomes an empty quoted literal ''.
                template = template.Replace("@PROYECTO", "'" + (ProjectName ?? string.Empty).Replace("'", "''") + "'");

                oReportInfo.Name = MetadatosVSCFDIReport;
                oReportInfo.Description = "Compara los registros en la tabla Metadatos con los de CFDI";
                oReportInfo.ReportType = CLS_ReportInfo.eReportType.TSQL;
                oReportInfo.SQLStatement = template;

                // A single required numeric year question whose help lists the year book values.
                // The help is created on first use.
                List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
                CLS_ReportQuestionInfo anioQuestion = new CLS_ReportQuestionInfo();
                anioQuestion.FilterName = "@ANIO";
                anioQuestion.FilterPrompt = "Año";
                anioQuestion.FieldType = "NUMERO";
                anioQuestion.CompareOperator = "=";
                anioQuestion.Obligatorio = true;
                anioQuestion.HelpId = GetOrCreateHelpAnios();
                reportQuestions.Add(anioQuestion);
                return oReportBAL.Save(oReportInfo, reportQuestions);
            }
            catch (Exception ex)
            {
                throw new Exception("GetOrCreateReportMetadatosVSCFDI: " + ex.Message);
            }
        }
        /// <summary>
        /// Builds the pending-import report the same way, with required year and month questions in
        /// that order. The button's FILTER_PARM01 and FILTER_PARM02 rely on this order.
        /// </summary>
        public int GetOrCreateReportComprobantesPendientesDescargaMetadatos()
        {
            try
            {
                CLS_ReportBAL oReportBAL = new CLS_ReportBAL();
                CLS_ReportInfo oReportInfo = oReportBAL.GetReport(ComprobantesPendientesAImportarMetadatosReport);

                if (oReportInfo == null || oReportInfo.Id <= 0)
                {
                    oReportInfo = new CLS_ReportInfo();
                    oReportInfo.ActualizarPorChk = true;
                }
                else
                {
                    if (!oReportInfo.ActualizarPorChk)
                        return oReportInfo.Id;
                }
                string headerTableName = MaestraDAL.GetHeaderTableName("gMaestraSAT");
                string metadatosTableName = MaestraDAL.GetHeaderTableName("gMetadatosSAT");

                // Only the table tokens are replaced here; @ANIO and @MES stay in the SQL to be
                // answered by the two report questions.
                string template = Properties.Resources.usp_RPT_ComprobantesPendientesImportarMetadatos.ToString();
                template = template.Replace("@GMAESTRA", headerTableName);
                template = template.Replace("@GMETADATOS", metadatosTableName);

                oReportInfo.Name = ComprobantesPendientesAImportarMetadatosReport;
                oReportInfo.Description = "Permite ver los metadatos que aún no tienen descargado sus comprobantes.";
                oReportInfo.ReportType = CLS_ReportInfo.eReportType.TSQL;
                oReportInfo.SQLStatement = template;

                List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
                CLS_ReportQuestionInfo anioQuestion = new CLS_ReportQuestionInfo();
                anioQuestion.FilterName = "@ANIO";
                anioQuestion.FilterPrompt = "Año";
                anioQuestion.FieldType = "NUMERO";
                anioQuestion.CompareOperator = "=";
                anioQuestion.Obligatorio = true;
                anioQuestion.HelpId = GetOrCreateHelpAnios();
                reportQuestions.Add(anioQuestion);

                CLS_ReportQuestionInfo mesQuestion = new CLS_ReportQuestionInfo();
                mesQuestion.FilterName = "@MES";
                mesQuestion.FilterPrompt = "Mes";
                mesQuestion.FieldType = "NUMERO";
                mesQuestion.CompareOperator = "=";
                mesQuestion.Obligatorio = true;
                mesQuestion.HelpId = GetOrCreateHelpMeses();
                reportQuestions.Add(mesQuestion);
                return oReportBAL.Save(oReportInfo, reportQuestions);
            }
            catch (Exception ex)
            {
                throw new Exception("GetOrCreateReportMetadatosVSCFDI: " + ex.Message);
            }
        }
        /// <summary>
        /// Looks the dashboard up by name, or starts a new one, sets its definition from the
        /// embedded XML, saves it when UpdateByChk allows, and then attaches the pending-import
        /// button. It returns the dashboard id, or 0 when nothing was saved and no id exists.
        /// </summary>
        public int GetOrCreateDashboardMetadatosVSCFDI()
        {
            try
            {
                int intSuccess = 0;

                CLS_DashboardBAL oDashboardBAL = new CLS_DashboardBAL();
                oDashboardBAL.ConnectionString = ConnectionString;
                int intDashboardId = oDashboardBAL.GetId(DashboardName);
                // The entity is fetched by the id found for DashboardName. A null result or an id
                // of 0 or less means a new dashboard object is built instead.
                CLS_DashboardInfo oDashboardInfo = oDashboardBAL.GetEntityObject(intDashboardId);

                if (oDashboardInfo == null || oDashboardInfo.Id <= 0)
                {
                    oDashboardInfo = new CLS_DashboardInfo();
                }

                oDashboardInfo.Name = DashboardName;
                oDashboardInfo.Description = "Compara los registros existentes en la tabla de Metadatos con la tabla de CFDI";
                oDashboardInfo.XMLName = "Dash_MetadatosVSCFDI.xml";
                oDashboardInfo.XMLContent = Properties.Resources.Dash_MetadatosVSCFDI;
                oDashboardInfo.DashboardType = CLS_DashboardInfo.eDashboardType.Generico;

                List<CLS_DashboardQuestionInfo> lstOrderFilters = new List<CLS_DashboardQuestionInfo>();

                CLS_DashboardQuestionInfo oDashboardQuestion = new CLS_DashboardQuestionInfo();
                oDashboardQuestion.FilterName = "@ANIO";
                oDashboardQuestion.FilterPrompt = "Año";
                oDashboardQuestion.FieldType = "NUMERO";
                oDashboardQuestion.CompareOperator = "=";
                oDashboardQuestion.Obligatorio = true;
                oDashboardQuestion.HelpId = GetOrCreateHelpAnios();
                lstOrderFilters.Add(oDashboardQuestion);

                // The dashboard and its year question are saved only when UpdateByChk is set on
                // the object.
                if (oDashboardInfo.UpdateByChk)
                {
                    intSuccess = oDashboardBAL.Save(oDashboardInfo, lstOrderFilters);
                }

                // A known dashboard Id takes priority over the value returned by Save and is what
                // gets returned and passed on.
                if (oDashboardInfo.Id > 0)
                {
                    intSuccess = oDashboardInfo.Id;
                }
                // With an id of 0, AddBotonesVisualesToDashboard returns false without creating a
                // subset or a button.
                AddBotonesVisualesToDashboard(intSuccess);
                return intSuccess;
            }
            catch (Exception ex)
            {
                throw new Exception("GetOrCreateDashboardMetadatosVSCFDI: " + ex.Message);
            }
        }
        #endregion Methods
    }
}
