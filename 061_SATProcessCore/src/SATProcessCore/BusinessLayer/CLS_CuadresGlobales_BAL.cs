/*
 * Builds a "Metadatos vs CFDI" reconciliation across projects. It reads the projects the current
 * user may see, runs SQL templates from the resources against each project's own connection, and
 * merges the rows into one DataTable. It also registers the matching reports, dashboard, help
 * lists, subset and dashboard button in the configuration store, reusing or refreshing entries
 * that a lookup finds. Templates become runnable SQL by plain string replacement of placeholders
 * with resolved table names and values, and placeholders left in place are declared as report or
 * dashboard questions with the same FilterName. Instance state (the resolved connection,
 * ProjectName, MaestraDAL and dtProjects) is shared between calls, and dtProjects must be filled
 * by GetPorcentajesMultiempresa before GetDataTableComprobantesFaltantesMultiempresa reads it.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.BusinessLayer.Permissions;
using SATProcessCore.EntityObjects.Permissions;
using SATProcessCore.Properties;
using LORVAVEX.EVRERA.BackgroundTask;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using CLS_HELP = LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// Each instance is bound to one configuration connection through MaestraDAL. Per-project work
    /// instead builds a fresh CLS_MAESTRA on that project's connection, so table names resolve
    /// inside the right database.
    /// </summary>
    public class CLS_CuadresGlobales_BAL
    {
        /// <summary>
        /// Name under which the comparison report is looked up and saved.
        /// GetOrCreateReportMetadatosVSCFDI and both GetOrCreateReportMetadatosVSCFDI2 overloads
        /// use it, so all three target a report of the same name.
        /// </summary>
        public const string MetadatosVSCFDIReport = "MetadatosVSCFDI";
        /// <summary>
        /// Code of the pending-imports report. It also becomes the Code of the subset that
        /// GetOrCreateNotImportedCFDISubset creates.
        /// </summary>
        private const string ComprobantesPendientesAImportarMetadatosReport = "ComprobantesPendientesImportarMetadatos";
        /// <summary>
        /// Dashboard name, used both to look up the existing dashboard id and as the Name written
        /// back before saving.
        /// </summary>
        private const string DashboardName = "DashboardMetadatosVSCFDI";
        /// <summary>
        /// Connection to the configuration store. GetListAnios and the dashboard builder use it
        /// directly.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Taken from CONFIG at construction. Only GetOrCreateReportMetadatosVSCFDI embeds it,
        /// quoted, in report SQL.
        /// </summary>
        public string ProjectName { get; set; }
        /// <summary>
        /// Resolves logical book names such as gMaestraSAT or Meses to physical table names on the
        /// instance connection.
        /// </summary>
        CLS_MAESTRA MaestraDAL;
        /// <summary>
        /// Subset lookup key. It holds the same text as
        /// ComprobantesPendientesAImportarMetadatosReport, which is the Code given to a newly saved
        /// subset, so later lookups find that subset again.
        /// </summary>
        private string SubsetNotImportedCFDIName = "ComprobantesPendientesImportarMetadatos";
        /// <summary>
        /// Supplies the project lists for the current user. It is obtained from the factory in the
        /// constructor.
        /// </summary>
        SATProcessCore.DataLayer.Permissions.IPermissions permission;
        /// <summary>
        /// Relative path to the button icon. Path.GetFullPath resolves it against the process's
        /// current directory, so the icon is attached only when the resolved file exists there.
        /// </summary>
        private string FilePath = @"..\..\..\SATProcessCore\Resources\Order.png";
        /// <summary>
        /// Projects visible to the current user, replaced on every GetPorcentajesMultiempresa call.
        /// Before the first call it is an empty table with no columns, so the name filter in
        /// GetDataTableComprobantesFaltantesMultiempresa needs that call to have run first.
        /// </summary>
        DataTable dtProjects = new DataTable();

        /// <summary>
        /// A blank or whitespace argument selects CONFIG.SystemConnectionString.
        /// </summary>
        public CLS_CuadresGlobales_BAL(string ConnectionString = "")
        {
            // The resolved value is assigned to the parameter as well as the property, so
            // MaestraDAL below gets it too. With only the property set, an empty argument would
            // reach CLS_MAESTRA unchanged.
            this.ConnectionString = ConnectionString = string.IsNullOrWhiteSpace(ConnectionString) ? CONFIG.SystemConnectionString : ConnectionString;
            ProjectName = CONFIG.ProjectName;
            MaestraDAL = new CLS_MAESTRA() { ConnectionString = ConnectionString };
            permission = CLS_ProjectPermissionFactory_BAL.GetPermissionsInstance();
        }

        /// <summary>
        /// Returns the comparison rows for year anio. With ProjectID 0 it covers every project the
        /// user may see; otherwise it covers just that project. A SHOWSPLASH progress event is
        /// fired before each step.
        /// </summary>
        public DataTable GetPorcentajesMultiempresa(int anio, CLS_BackgroundCallBack CallBack, int ProjectID = 0)
        {
            try
            {
                DataTable dtMetaVsCFDI = new DataTable();
                CallBack.FireEvent(new CLS_BackgroundResponseInfo
                {
                    StepCustom = "SHOWSPLASH",
                    MssgGral = "Espere un momento...",
                    MssgDet = "Consultando proyectos"
                });
                // The project list comes from the permission layer for the logged-in user's
                // initials. It is kept in the field for later lookups by name.
                dtProjects = permission.GetTableProjects(gUsuario.Iniciales, "");
                // ProjectID 0 is the all-projects case. Any other value must appear in the user's
                // project list.
                if (ProjectID == 0)
                {
                    if (dtProjects != null && dtProjects.Rows.Count > 0)
                    {

                        // Each project has its own database: its connection is resolved by id and
                        // queried separately, and non-empty results are merged. Merging into the
                        // initially empty table adopts the first result's columns.
                        foreach (DataRow row in dtProjects.Rows)
                        {
                            CallBack.FireEvent(new CLS_BackgroundResponseInfo
                            {
                                StepCustom = "SHOWSPLASH",
                                MssgGral = "Espere un momento...",
                                MssgDet = "Revisando proyecto " + Convert.ToString(row["PROJECTNAME"]),
                            });
                            var connection = BusinessLayer.SATWSProcess.CLS_Solicitud_BAL.getConneccion(Convert.ToInt32(row["PROJECTID"].ToString()));
                            var dtTemp = GetMetadatosVSCFDIDataTable(connection, Convert.ToString(row["PROJECTNAME"]), anio);
                            if (dtTemp != null && dtTemp.Rows.Count > 0)
                            {
                                dtMetaVsCFDI.Merge(dtTemp);
                            }
                        }
                    }
                }
                else
                {
                    // Select filters by the numeric id. When the user's list lacks that id the
                    // result is empty, indexing [0] throws, and the outer catch rethrows it with
                    // the method prefix.
                    var dr = dtProjects.Select($"PROJECTID = {ProjectID}")[0];
                    CallBack.FireEvent(new CLS_BackgroundResponseInfo
                    {
                        StepCustom = "SHOWSPLASH",
                        MssgGral = "Espere un momento...",
                        MssgDet = "Revisando proyecto " + dr["PROJECTNAME"].ToString(),
                    });
                    var connection = BusinessLayer.SATWSProcess.CLS_Solicitud_BAL.getConneccion(Convert.ToInt32(dr["PROJECTID"].ToString()));
                    var dtTemp = GetMetadatosVSCFDIDataTable(connection, dr["PROJECTNAME"].ToString(), anio);
                    if (dtTemp != null && dtTemp.Rows.Count > 0)
                    {
                        dtMetaVsCFDI.Merge(dtTemp);
                    }

                }
                // A table with no columns comes back when no project returned rows.
                return dtMetaVsCFDI;
            }
            catch (Exception e)
            {
                throw new Exception("GetPorcentajesMultiempresa: " + e.Message);
            }
        }

        /// <summary>
        /// Runs the comparison template for one project connection and year. It returns an empty
        /// table when the project lacks the required books.
        /// </summary>
        private DataTable GetMetadatosVSCFDIDataTable(string connection, string projectName, int anio)
        {

            try
            {
                DataTable dtMetaVsCFDI = new DataTable();
                // A separate CLS_MAESTRA is needed because table names must be resolved in the
                // project database, not on the instance connection.
                CLS_MAESTRA MaestraDAL2 = new CLS_MAESTRA() { ConnectionString = connection };
                string GMaestraSAT, GMetadatosSAT, GMetadatosCFDI;
                // If any of these three lookups throws, the project is treated as not set up and
                // an empty table is returned, so one project does not fail the whole multi-project
                // run.
                try
                {
                    GMaestraSAT = MaestraDAL2.GetHeaderTableName("gMaestraSAT");
                    GMetadatosSAT = MaestraDAL2.GetHeaderTableName("gMetadatosSAT");
                    GMetadatosCFDI = MaestraDAL2.GetHeaderTableName("SAT_CFDI_Diario");
                }
                catch (Exception)
                {
                    return dtMetaVsCFDI;
                }
                // This lookup sits outside the inner try. Its failure reaches the outer catch and
                // stops the caller's loop over projects.
                var Meses = MaestraDAL2.GetHeaderTableName("Meses");
                // Only the two SAT table names are checked. The CFDI and Meses names are
                // substituted exactly as returned.
                if (!string.IsNullOrEmpty(GMaestraSAT) && !string.IsNullOrEmpty(GMetadatosSAT))
                {
                    // Placeholders are replaced as plain text. For example, anio 2024 turns @ANIO
                    // into 2024, and a project name A'B becomes the literal 'A''B', with its quote
                    // doubled for SQL.
                    dtMetaVsCFDI = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(
                        Resources.usp_RPT_MetadatosVSCFDI
                            .ToString()
                            .Replace("@GMAESTRASAT", GMaestraSAT)
                            .Replace("@GMETADATOS", GMetadatosSAT)
                            .Replace("@CFDIDIARIO", GMetadatosCFDI)
                            .Replace("@ANIO", anio.ToString())
                            .Replace("@MESES", Meses)
                            .Replace("@PROYECTO", $"'{projectName?.Replace("'", "''")}'"),
                        connection, 999);
                }
                // This is still the empty table when either SAT table name was empty.
                return dtMetaVsCFDI;
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Returns pending-import rows for one project, found by name in dtProjects from the last
        /// GetPorcentajesMultiempresa call. An unknown name gives an empty table with no columns.
        /// </summary>
        public DataTable GetDataTableComprobantesFaltantesMultiempresa(int anio, int numeroMes, string proyecto)
        {
            try
            {
                DataTable dtComprobantesFaltantes = new DataTable();
                // The name is quoted and its apostrophes doubled to fit DataTable filter syntax.
                // For example, A'B gives PROJECTNAME = 'A''B'.
                var dr = dtProjects.Select($"PROJECTNAME = '{ proyecto?.Replace("'", "''")}'");
                if (dr != null && dr.Length > 0)
                {
                    var connection = BusinessLayer.SATWSProcess.CLS_Solicitud_BAL.getConneccion(Convert.ToInt32(Convert.ToString(dr[0]["PROJECTID"])));
                    CLS_MAESTRA MaestraDAL2 = new CLS_MAESTRA() { ConnectionString = connection };
                    var headerName = MaestraDAL2.GetHeaderTableName("gMaestraSAT");
                    var gcfdiTable = MaestraDAL2.GetHeaderTableName("gMetadatosSAT");
                    // Only the table names, year and month are substituted here. Unlike the
                    // comparison template, no project name is inserted.
                    dtComprobantesFaltantes = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(
                        Resources.usp_RPT_ComprobantesPendientesImportarMetadatos
                            .ToString()
                            .Replace("@GMAESTRA", headerName)
                            .Replace("@GMETADATOS", gcfdiTable)
                            .Replace("@ANIO", anio.ToString())
                            .Replace("@MES", numeroMes.ToString())
                        , connection, 999);
                }

                return dtComprobantesFaltantes;
            }
            catch (Exception e)
            {
                throw new Exception("GetDataTableComprobantesFaltantesMultiempresa: " + e.Message);
            }
        }

        /// <summary>
        /// Reads every NUMEROANIO from the years book's table on the instance connection and
        /// returns the values in query order. No rows gives an empty array.
        /// </summary>
        public int[] GetListAnios()
        {
            try
            {
                List<int> anios = new List<int>();
                CLS_AniosBAL aniosBal = new CLS_AniosBAL();
                var headerName = MaestraDAL.GetHeaderTableName(aniosBal.BookName);
                // The table name comes from the book lookup and is spliced into the SELECT text.
                var dt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable($"SELECT NUMEROANIO FROM {headerName}", ConnectionString);
                if (dt != null && dt.Rows.Count > 0)
                {
                    foreach (DataRow row in dt.Rows)
                    {
                        // A NULL or non-numeric NUMEROANIO makes Convert.ToInt32 throw, and the
                        // catch rewraps that error.
                        anios.Add(Convert.ToInt32(row["NUMEROANIO"]));
                    }
                }
                return anios.ToArray();
            }
            catch (Exception e)
            {
                throw new Exception("GetListAnios: " + e.Message);
            }
        }

        /// <summary>
        /// Runs the same query as GetDataTableComprobantesFaltantesMultiempresa, but takes the
        /// project id directly, so it does not depend on dtProjects having been filled.
        /// </summary>
        public DataTable GetDataTableComprobantesFaltantesMultiempresa2(int anio, int numeroMes, int ProyectoId)
        {
            try
            {
                DataTable dtComprobantesFaltantes = new DataTable();
                var connection = BusinessLayer.SATWSProcess.CLS_Solicitud_BAL.getConneccion(ProyectoId);
                CLS_MAESTRA MaestraDAL2 = new CLS_MAESTRA() { ConnectionString = connection };
                var headerName = MaestraDAL2.GetHeaderTableName("gMaestraSAT");
                var gcfdiTable = MaestraDAL2.GetHeaderTableName("gMetadatosSAT");
                dtComprobantesFaltantes = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(
                            Resources.usp_RPT_ComprobantesPendientesImportarMetadatos
                                .ToString()
                                .Replace("@GMAESTRA", headerName)
                                .Replace("@GMETADATOS", gcfdiTable)
                                .Replace("@ANIO", anio.ToString())
                                .Replace("@MES", numeroMes.ToString())
                            , connection, 999);
                return dtComprobantesFaltantes;
            }
            catch (Exception e)
            {
                throw new Exception("GetDataTableComprobantesFaltantesMultiempresa: " + e.Message);
            }
        }

        /// <summary>
        /// Returns the subset that lists pending imports, creating it from the pending-imports
        /// report when none exists. It returns null when neither the subset nor that report is
        /// found.
        /// </summary>
        public CLS_SubsetInfo GetOrCreateNotImportedCFDISubset()
        {
            try
            {
                CLS_SubSet subSet = new CLS_SubSet();
                CLS_SubsetInfo subSetConfigurationInfo = subSet.GetSubSetConfiguration(SubsetNotImportedCFDIName);
                if (subSetConfigurationInfo == null)
                {
                    // The subset is a view over a report, so it can only be created once
                    // GetOrCreateReportComprobantesPendientesDescargaMetadatos has stored that
                    // report. Otherwise the id check fails and null is returned.
                    var reportId = new CLS_ReportBAL().GetId(ComprobantesPendientesAImportarMetadatosReport);
                    if (reportId > 0)
                    {
                        subSetConfigurationInfo = new CLS_SubsetInfo();
                        subSetConfigurationInfo.MultiSelect = false;
                        subSetConfigurationInfo.Code = ComprobantesPendientesAImportarMetadatosReport;
                        subSetConfigurationInfo.DisplayEmailButton = true;
                        subSetConfigurationInfo.DisplayExcelButton = true;
                        subSetConfigurationInfo.DisplayPreviewButton = false;
                        subSetConfigurationInfo.SourceId = reportId;
                        subSetConfigurationInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Reporte;
                        subSetConfigurationInfo.Title = "Metadatos sin comprobantes importados";
                        // The id returned by Save is kept on the object.
                        // AddBotonesVisualesToDashboard later writes it into the button's
                        // OptionTypeId.
                        subSetConfigurationInfo.Id = subSet.Save(subSetConfigurationInfo);
                    }
                    return subSetConfigurationInfo;
                }
                else
                    return subSetConfigurationInfo;
            }
            catch (Exception e)
            {
                throw new Exception("GetOrCreateMissingCFDISubset: " + e.Message);
            }
        }

        /// <summary>
        /// Creates or updates the "Ver faltantes." button on the given dashboard, so that it opens
        /// the missing-invoices subset. It returns false when no dashboard id is given, the subset
        /// is missing or Save returns 0.
        /// </summary>
        public bool AddBotonesVisualesToDashboard(int DashboardId)
        {
            try
            {
                // The path is resolved once, up front; the file check below decides whether an
                // icon is attached.
                string FullFilePath = Path.GetFullPath(FilePath);
                int buttonId = 0;
                // A dashboard id of 0 or less skips all work, leaving buttonId at 0 and the result
                // false.
                if (DashboardId > 0)
                {
                    CLS_Button buttonBAL = new CLS_Button();
                    CLS_ButtonInfo buttonInfo = new CLS_ButtonInfo();
                    List<CLS_ButtonInfo> buttonInfos = buttonBAL.FindBy(buttonInfo);
                    // The subset must exist before the button, because the button stores its id.
                    var subsetinfo = GetOrCreateNotImportedCFDISubset();
                    if (subsetinfo == null)
                        return false;

                    // Search key: a button on this dashboard, in frmDashboard's SAT dashboards
                    // section, with this prompt.
                    buttonInfo = new CLS_ButtonInfo()
                    {
                        IdConfiguracion = DashboardId,
                        ProgramName = CLS_ButtonInfo.eProgramName.frmDashboard.ToString(),
                        ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.btnDashBoardsSAT.ToString(),
                        Prompt = "Ver faltantes.",
                    };
                    buttonInfos = buttonBAL.FindBy(buttonInfo);
                    // When a button matches, its record is reused, so the values below are written
                    // onto it and Save receives the existing entry. Otherwise the search-key
                    // object itself is filled in.
                    if (buttonInfos != null && buttonInfos.Count > 0)
                        buttonInfo = buttonInfos[0];
                    if (buttonInfos == null || buttonInfos.Count >= 0)
                    {
                        buttonInfo.IdConfiguracion = DashboardId;
                        buttonInfo.ProgramName = CLS_ButtonInfo.eProgramName.frmDashboard.ToString();
                        buttonInfo.ProgramSectionName = CLS_ButtonInfo.eSectionProgramName.btnDashBoardsSAT.ToString();
                        buttonInfo.Prompt = "Ver faltantes.";
                        buttonInfo.ProcessType = CLS_ButtonInfo.eType.ElementoDeMinetra;
                        buttonInfo.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Subconjunto;
                        buttonInfo.Description = "Permite ver los comprobantes que faltan por descargar.";
                        buttonInfo.OptionTypeId = Convert.ToString(subsetinfo.Id);
                        buttonInfo.Order = 1;
                        // Maps &ANIO to FILTER_PARM01 and &NUMEROMES to FILTER_PARM02. The
                        // pending-imports report declares its year question before its month
                        // question.
                        buttonInfo.MinetraParameters = "FILTER_PARM01=&ANIO;FILTER_PARM02=&NUMEROMES";
                        buttonInfo.Enabled = true;
                        // The icon is optional. When the resolved file is absent, IconPath keeps
                        // whatever a reused record had, or stays unset on a new one.
                        if (!string.IsNullOrEmpty(FullFilePath) && File.Exists(FullFilePath))
                        {
                            buttonInfo.IconPath = FullFilePath;
                        }
                    }

                    // Only Save's return value decides the result: 0 means false.
                    buttonId = buttonBAL.Save(buttonInfo);
                }
                if (buttonId == 0)
                    return false;
                else
                    return true;
            }
            catch (Exception e)
            {
                throw new Exception("AddBotonesVisualesToDashboard: " + e.Message);
            }
        }

        /// <summary>
        /// Returns the id of the month help list, reusing one described as AYUDA-Meses or inserting
        /// one over the months book's table. It returns 0 when that book has no table name.
        /// </summary>
        public int GetOrCreateHelpMeses()
        {
            try
            {
                CLS_MesesBAL helpMeses = new CLS_MesesBAL();
                string headerTableName = MaestraDAL.GetHeaderTableName(helpMeses.BookName);
                int helpId = 0;
                if (!string.IsNullOrEmpty(headerTableName))
                {
                    CLS_HELP helpDAL = new CLS_HELP();
                    CLS_TabEstInfo tabInfo = new CLS_TabEstInfo() { Description = "AYUDA-Meses" };
                    List<CLS_TabEstInfo> tabInfoList = helpDAL.FindBy(tabInfo);
                    if (tabInfoList != null && tabInfoList.Count > 0)
                    {
                        helpId = tabInfoList[0].Id;
                    }
                    else
                    {
                        tabInfo.Field1 = "NumeroMes";
                        tabInfo.Field2 = "NombreMes";
                        // The Code joins a fixed prefix to the book id of the table; for example,
                        // book id 12 gives AF4-12.
                        tabInfo.Code = string.Format("AF4-{0}", MaestraDAL.GetBookIdbyTableName(headerTableName));
                        tabInfo.Header1 = "NumeroMes";
                        tabInfo.Header2 = "NombreMes";
                        tabInfo.TableName = headerTableName;
                        tabInfo.Id = ((CLS_TAB_EST)helpDAL).Insert(tabInfo);
                        helpId = tabInfo.Id;
                    }
                }
                return helpId;
            }
            catch (Exception)
            {
                // The thrown exception carries only the method name as its message.
                throw new Exception("GetOrCreateHelpMeses");
            }
        }

        /// <summary>
        /// Year counterpart of GetOrCreateHelpMeses, with a single NumeroAnio column. It has no try
        /// block, so errors reach the caller unwrapped and then get the caller's prefix.
        /// </summary>
        public int GetOrCreateHelpAnios()
        {
            CLS_AniosBAL helpAnios = new CLS_AniosBAL();
            string headerTableName = MaestraDAL.GetHeaderTableName(helpAnios.BookName);
            int helpId = 0;
            if (!string.IsNullOrEmpty(headerTableName))
            {
                CLS_HELP helpDAL = new CLS_HELP();
                CLS_TabEstInfo tabInfo = new CLS_TabEstInfo() { Description = "AYUDA-Anios" };
                List<CLS_TabEstInfo> tabInfoList = helpDAL.FindBy(tabInfo);
                if (tabInfoList != null && tabInfoList.Count > 0)
                {
                    helpId = tabInfoList[0].Id;
                }
                else
                {
                    tabInfo.Field1 = "NumeroAnio";
                    tabInfo.Code = string.Format("AF4-{0}", MaestraDAL.GetBookIdbyTableName(headerTableName));
                    tabInfo.Header1 = "NumeroAnio";
                    tabInfo.TableName = headerTableName;
                    tabInfo.Id = ((CLS_TAB_EST)helpDAL).Insert(tabInfo);
                    helpId = tabInfo.Id;
                }
            }
            return helpId;
        }

        /// <summary>
        /// Returns the id of the year-filtered comparison report for the instance project. It
        /// builds the report when missing and rebuilds it when the stored report has
        /// ActualizarPorChk set; a stored report with that flag cleared is returned untouched.
        /// </summary>
        public int GetOrCreateReportMetadatosVSCFDI()
        {
            try
            {
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                CLS_ReportInfo reportInfo = reportBAL.GetReport(MetadatosVSCFDIReport);
                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                    // A new report starts with ActualizarPorChk set, which is the same state in
                    // which an existing report is rebuilt.
                    reportInfo.ActualizarPorChk = true;
                }
                else if (!reportInfo.ActualizarPorChk)
                {
                    return reportInfo.Id;
                }
                // Names are resolved on the instance connection, so the stored SQL points at that
                // database's tables.
                var GMaestraSAT = MaestraDAL.GetHeaderTableName("gMaestraSAT");
                var GMetadatosSAT = MaestraDAL.GetHeaderTableName("gMetadatosSAT");
                var Meses = MaestraDAL.GetHeaderTableName("Meses");
                var CFDIDiario = MaestraDAL.GetHeaderTableName("SAT_CFDI_Diario");
                // Replace returns new strings, so the resource text itself is never altered
                // between calls.
                string SQLMetadatosVSCFDI = Resources.usp_RPT_MetadatosVSCFDI.ToString();
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMAESTRASAT", GMaestraSAT);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMETADATOS", GMetadatosSAT);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@MESES", Meses);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@CFDIDIARIO", CFDIDiario);
                // The instance ProjectName is fixed into the SQL, quoted with doubled apostrophes.
                // @ANIO is left untouched and is supplied through the question whose FilterName
                // matches it.
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@PROYECTO", $"'{ProjectName?.Replace("'", "''")}'");

                reportInfo.Name = MetadatosVSCFDIReport;
                reportInfo.Description = "Compara los registros en la tabla Metadatos con los de CFDI";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos;
                reportInfo.SQLStatement = SQLMetadatosVSCFDI;
                List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
                CLS_ReportQuestionInfo reportQuestionInfo = new CLS_ReportQuestionInfo();
                reportQuestionInfo.FilterName = "@ANIO";
                reportQuestionInfo.FilterPrompt = "Año";
                reportQuestionInfo.FieldType = "NUMERO";
                reportQuestionInfo.CompareOperator = "=";
                reportQuestionInfo.Obligatorio = true;
                // This creates the year help list on first use, so building the report also builds
                // that list.
                reportQuestionInfo.HelpId = GetOrCreateHelpAnios();
                reportQuestions.Add(reportQuestionInfo);
                return reportBAL.Save(reportInfo, reportQuestions);
            }
            catch (Exception e)
            {
                throw new Exception("GetOrCreateReportMetadatosVSCFDI: " + e.Message);
            }
        }

        /// <summary>
        /// Applies the same create-or-refresh rule as GetOrCreateReportMetadatosVSCFDI, to the
        /// pending-imports report that GetOrCreateNotImportedCFDISubset needs.
        /// </summary>
        public int GetOrCreateReportComprobantesPendientesDescargaMetadatos()
        {
            try
            {
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                CLS_ReportInfo reportInfo = reportBAL.GetReport(ComprobantesPendientesAImportarMetadatosReport);
                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                    reportInfo.ActualizarPorChk = true;
                }
                else if (!reportInfo.ActualizarPorChk)
                {
                    return reportInfo.Id;
                }
                var GMaestraSAT = MaestraDAL.GetHeaderTableName("gMaestraSAT");
                var GMetadatosSAT = MaestraDAL.GetHeaderTableName("gMetadatosSAT");
                string SQLMetadatosVSCFDI = Resources.usp_RPT_ComprobantesPendientesImportarMetadatos.ToString();
                // Only @GMAESTRA and @GMETADATOS are filled here. @ANIO and @MES stay in the text
                // for the two questions below.
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMAESTRA", GMaestraSAT);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMETADATOS", GMetadatosSAT);

                reportInfo.Name = ComprobantesPendientesAImportarMetadatosReport;
                reportInfo.Description = "Permite ver los metadatos que aún no tienen descargado sus comprobantes.";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos;
                reportInfo.SQLStatement = SQLMetadatosVSCFDI;

                List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
                CLS_ReportQuestionInfo reportQuestionInfo = new CLS_ReportQuestionInfo();
                reportQuestionInfo.FilterName = "@ANIO";
                reportQuestionInfo.FilterPrompt = "Año";
                reportQuestionInfo.FieldType = "NUMERO";
                reportQuestionInfo.CompareOperator = "=";
                reportQuestionInfo.Obligatorio = true;
                reportQuestionInfo.HelpId = GetOrCreateHelpAnios();
                reportQuestions.Add(reportQuestionInfo);

                // A new object is required for the month question. Reusing the first one would
                // change the year entry already added to the list.
                reportQuestionInfo = new CLS_ReportQuestionInfo();
                reportQuestionInfo.FilterName = "@MES";
                reportQuestionInfo.FilterPrompt = "Mes";
                reportQuestionInfo.FieldType = "NUMERO";
                reportQuestionInfo.CompareOperator = "=";
                reportQuestionInfo.Obligatorio = true;
                reportQuestionInfo.HelpId = GetOrCreateHelpMeses();
                reportQuestions.Add(reportQuestionInfo);

                return reportBAL.Save(reportInfo, reportQuestions);
            }
            catch (Exception e)
            {
                throw new Exception("GetOrCreateReportMetadatosVSCFDI: " + e.Message);
            }
        }


        /// <summary>
        /// Returns the comparison dashboard's id. It loads the dashboard by name or starts a new
        /// one, rewrites its definition from the resources, and then adds or updates the Ver
        /// faltantes button on it.
        /// </summary>
        public int GetOrCreateDashboardMetadatosVSCFDI()
        {
            try
            {
                int DashboardID = 0;
                CLS_DashboardBAL dashboardBal = new CLS_DashboardBAL()
                {
                    ConnectionString = ConnectionString
                };
                // A null result or an object without a positive Id both lead to a fresh
                // CLS_DashboardInfo.
                int id = dashboardBal.GetId(DashboardName);
                CLS_DashboardInfo dashboardInfo = dashboardBal.GetEntityObject(id);
                if (dashboardInfo == null || dashboardInfo.Id <= 0)
                {
                    dashboardInfo = new CLS_DashboardInfo();
                }
                dashboardInfo.Name = DashboardName;
                dashboardInfo.Description = "Compara los registros existentes en la tabla de Metadatos con la tabla de CFDI";
                dashboardInfo.XMLName = "Dash_MetadatosVSCFDI.xml";
                // The XML content is assigned on every call, overwriting any loaded value before
                // Save.
                dashboardInfo.XMLContent = Resources.Dash_MetadatosVSCFDI;
                dashboardInfo.DashboardType = CLS_DashboardInfo.eDashboardType.DashboardsDeLosModulos;
                List<CLS_DashboardQuestionInfo> dashboardQuestions = new List<CLS_DashboardQuestionInfo>();

                CLS_DashboardQuestionInfo dashboardQuestionInfo = new CLS_DashboardQuestionInfo();
                dashboardQuestionInfo.FilterName = "@ANIO";
                dashboardQuestionInfo.FilterPrompt = "Año";
                dashboardQuestionInfo.FieldType = "NUMERO";
                dashboardQuestionInfo.CompareOperator = "=";
                dashboardQuestionInfo.Obligatorio = true;
                dashboardQuestionInfo.HelpId = GetOrCreateHelpAnios();
                dashboardQuestions.Add(dashboardQuestionInfo);
                // Save runs only when UpdateByChk is set on the object, whether it was loaded or
                // new.
                if (dashboardInfo.UpdateByChk)
                {
                    DashboardID = dashboardBal.Save(dashboardInfo, dashboardQuestions);
                }
                // An existing dashboard's own Id takes precedence over Save's return value. For a
                // new dashboard that was not saved, DashboardID stays 0.
                if (dashboardInfo.Id > 0)
                {
                    DashboardID = dashboardInfo.Id;
                }

                // The result is not checked. With DashboardID 0 this call returns false without
                // touching any buttons.
                AddBotonesVisualesToDashboard(DashboardID);

                return DashboardID;
            }
            catch (Exception e)
            {
                throw new Exception("GetOrCreateDashboardMetadatosVSCFDI: " + e.Message);
            }
        }

        /// <summary>
        /// Creates or refreshes the comparison report in every project database the current user
        /// can see, trying all projects before reporting failures.
        /// </summary>
        public void CreateReportForAllProjects()
        {
            try
            {
                string errores = string.Empty;
                // Projects come from the permission layer for the current user's initials, and
                // each carries its own EbookConnectionString.
                var projects = permission.GetByUserInitials(gUsuario.Iniciales, "").Projects;
                foreach (Project project in projects)
                {
                    try
                    {
                        GetOrCreateReportMetadatosVSCFDI2(project.EbookConnectionString);
                    }
                    catch (Exception e)
                    {
                        // One project's failure is recorded and the loop continues. With two
                        // failing projects, the message holds two lines, one per project.
                        errores += "Error en proyecto " + project.Name + ": " + e.Message + Environment.NewLine;
                    }
                }
                if (!string.IsNullOrWhiteSpace(errores))
                {
                    // This is thrown inside the try, so the combined text is wrapped once more
                    // with the method prefix.
                    throw new Exception(errores);
                }

            }
            catch (Exception e)
            {
                throw new Exception("CreateReportForAllProjects: " + e.Message);
            }
        }


        /// <summary>
        /// Builds the multi-parameter comparison report inside the project database reached by
        /// connectionString. A blank string returns 0 without doing anything.
        /// </summary>
        public int GetOrCreateReportMetadatosVSCFDI2(string connectionString)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(connectionString))
                {
                    return 0;
                }
                int id = 0;
                CLS_MAESTRA MaestraDAL2 = new CLS_MAESTRA() { ConnectionString = connectionString };
                // Both the table-name lookups and the report store use the project connection, so
                // the report is read from and saved to that project's database.
                CLS_ReportBAL reportBAL = new CLS_ReportBAL() { ConnectionString = connectionString };
                CLS_ReportInfo reportInfo = reportBAL.GetReport(MetadatosVSCFDIReport);
                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }
                var GMaestraSAT = MaestraDAL2.GetHeaderTableName("gMaestraSAT");
                var GMetadatosSAT = MaestraDAL2.GetHeaderTableName("gMetadatosSAT");
                var CFDIDiario = MaestraDAL2.GetHeaderTableName("SAT_CFDI_Diario");
                // The _2 template gets only the three table names. Year, month, project and totals
                // stay as placeholders, declared as questions below.
                string SQLMetadatosVSCFDI = Resources.usp_RPT_MetadatosVSCFDI_2;
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMAESTRASAT", GMaestraSAT);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMETADATOS", GMetadatosSAT);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@CFDIDIARIO", CFDIDiario);

                reportInfo.Name = MetadatosVSCFDIReport;
                reportInfo.Description = "Compara los registros en la tabla Metadatos con los de CFDI";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos;
                reportInfo.SQLStatement = SQLMetadatosVSCFDI;
                List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
                CLS_ReportQuestionInfo reportQuestionInfo = new CLS_ReportQuestionInfo();

                CLS_ReportQuestionInfo reportQuestionInfo1 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo2 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo3 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo4 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo5 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo6 = new CLS_ReportQuestionInfo();

                reportQuestionInfo.FilterName = "@ANIO";
                reportQuestionInfo.FilterPrompt = "Año";
                reportQuestionInfo.FieldType = "NUMERO";
                reportQuestionInfo.CompareOperator = "=";
                reportQuestionInfo.Obligatorio = true;
                // GetOrCreateHelpAnios and GetOrCreateHelpMeses resolve their book tables through
                // the instance MaestraDAL, not through connectionString.
                reportQuestionInfo.HelpId = GetOrCreateHelpAnios();
                reportQuestions.Add(reportQuestionInfo);

                reportQuestionInfo1.FilterName = "@MES";
                reportQuestionInfo1.FilterPrompt = "Mes";
                reportQuestionInfo1.FieldType = "NUMERO";
                reportQuestionInfo1.CompareOperator = "=";
                reportQuestionInfo1.Obligatorio = true;
                reportQuestionInfo1.HelpId = GetOrCreateHelpMeses();
                reportQuestions.Add(reportQuestionInfo1);

                // The project, totals and percentage questions have no HelpId set.
                reportQuestionInfo2.FilterName = "@PROJECTID";
                reportQuestionInfo2.FilterPrompt = "Id Proyecto";
                reportQuestionInfo2.FieldType = "NUMERO";
                reportQuestionInfo2.CompareOperator = "=";
                reportQuestionInfo2.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo2);

                reportQuestionInfo3.FilterName = "@PROYECTO";
                reportQuestionInfo3.FilterPrompt = "Nombre Proyecto";
                reportQuestionInfo3.FieldType = "TEXTO";
                reportQuestionInfo3.CompareOperator = "=";
                reportQuestionInfo3.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo3);

                reportQuestionInfo4.FilterName = "@METADATOS";
                reportQuestionInfo4.FilterPrompt = "Total metadatos anterior";
                reportQuestionInfo4.FieldType = "NUMERO";
                reportQuestionInfo4.CompareOperator = "=";
                reportQuestionInfo4.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo4);

                reportQuestionInfo5.FilterName = "@CFDI";
                reportQuestionInfo5.FilterPrompt = "Total CFDI anterior";
                reportQuestionInfo5.FieldType = "NUMERO";
                reportQuestionInfo5.CompareOperator = "=";
                reportQuestionInfo5.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo5);

                reportQuestionInfo6.FilterName = "@PORCENTAJE";
                reportQuestionInfo6.FilterPrompt = "Porcentaje cuadre";
                reportQuestionInfo6.FieldType = "NUMERO";
                reportQuestionInfo6.CompareOperator = "=";
                reportQuestionInfo6.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo6);

                // A new report is saved only if CLS_ReportInfo starts with ActualizarPorChk set,
                // since this method never sets that flag.
                if (reportInfo.ActualizarPorChk)
                {
                    id = reportBAL.Save(reportInfo, reportQuestions);
                }

                // For a stored report, its existing Id is returned even when Save ran.
                if (reportInfo.Id > 0)
                {
                    id = reportInfo.Id;
                }
                return id;
            }
            catch (Exception e)
            {
                throw new Exception("GetOrCreateReportMetadatosVSCFDI2: " + e.Message);
            }
        }

        /// <summary>
        /// Parameterless variant of the method above. The CLS_MAESTRA and CLS_ReportBAL objects get
        /// no ConnectionString, and the month question carries no HelpId.
        /// </summary>
        public int GetOrCreateReportMetadatosVSCFDI2()
        {
            try
            {
                int id = 0;
                CLS_MAESTRA MaestraDAL2 = new CLS_MAESTRA();
                CLS_ReportBAL reportBAL = new CLS_ReportBAL();
                CLS_ReportInfo reportInfo = reportBAL.GetReport(MetadatosVSCFDIReport);
                if (reportInfo == null || reportInfo.Id <= 0)
                {
                    reportInfo = new CLS_ReportInfo();
                }
                var GMaestraSAT = MaestraDAL2.GetHeaderTableName("gMaestraSAT");
                var GMetadatosSAT = MaestraDAL2.GetHeaderTableName("gMetadatosSAT");
                var Meses = MaestraDAL2.GetHeaderTableName("Meses");
                var CFDIDiario = MaestraDAL2.GetHeaderTableName("SAT_CFDI_Diario");
                string SQLMetadatosVSCFDI = Resources.usp_RPT_MetadatosVSCFDI_2;
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMAESTRASAT", GMaestraSAT);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@GMETADATOS", GMetadatosSAT);
                SQLMetadatosVSCFDI = SQLMetadatosVSCFDI.Replace("@CFDIDIARIO", CFDIDiario);

                reportInfo.Name = MetadatosVSCFDIReport;
                reportInfo.Description = "Compara los registros en la tabla Metadatos con los de CFDI";
                reportInfo.ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos;
                reportInfo.SQLStatement = SQLMetadatosVSCFDI;
                List<CLS_ReportQuestionInfo> reportQuestions = new List<CLS_ReportQuestionInfo>();
                CLS_ReportQuestionInfo reportQuestionInfo = new CLS_ReportQuestionInfo();

                CLS_ReportQuestionInfo reportQuestionInfo1 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo2 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo3 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo4 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo5 = new CLS_ReportQuestionInfo();
                CLS_ReportQuestionInfo reportQuestionInfo6 = new CLS_ReportQuestionInfo();

                reportQuestionInfo.FilterName = "@ANIO";
                reportQuestionInfo.FilterPrompt = "Año";
                reportQuestionInfo.FieldType = "NUMERO";
                reportQuestionInfo.CompareOperator = "=";
                reportQuestionInfo.Obligatorio = true;
                reportQuestionInfo.HelpId = GetOrCreateHelpAnios();
                reportQuestions.Add(reportQuestionInfo);

                reportQuestionInfo1.FilterName = "@MES";
                reportQuestionInfo1.FilterPrompt = "Mes";
                reportQuestionInfo1.FieldType = "NUMERO";
                reportQuestionInfo1.CompareOperator = "=";
                reportQuestionInfo1.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo1);

                reportQuestionInfo2.FilterName = "@PROJECTID";
                reportQuestionInfo2.FilterPrompt = "Id Proyecto";
                reportQuestionInfo2.FieldType = "NUMERO";
                reportQuestionInfo2.CompareOperator = "=";
                reportQuestionInfo2.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo2);

                reportQuestionInfo3.FilterName = "@PROYECTO";
                reportQuestionInfo3.FilterPrompt = "Nombre Proyecto";
                reportQuestionInfo3.FieldType = "TEXTO";
                reportQuestionInfo3.CompareOperator = "=";
                reportQuestionInfo3.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo3);

                reportQuestionInfo4.FilterName = "@METADATOS";
                reportQuestionInfo4.FilterPrompt = "Total metadatos anterior";
                reportQuestionInfo4.FieldType = "NUMERO";
                reportQuestionInfo4.CompareOperator = "=";
                reportQuestionInfo4.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo4);

                reportQuestionInfo5.FilterName = "@CFDI";
                reportQuestionInfo5.FilterPrompt = "Total CFDI anterior";
                reportQuestionInfo5.FieldType = "NUMERO";
                reportQuestionInfo5.CompareOperator = "=";
                reportQuestionInfo5.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo5);

                reportQuestionInfo6.FilterName = "@PORCENTAJE";
                reportQuestionInfo6.FilterPrompt = "Porcentaje cuadre";
                reportQuestionInfo6.FieldType = "NUMERO";
                reportQuestionInfo6.CompareOperator = "=";
                reportQuestionInfo6.Obligatorio = true;
                reportQuestions.Add(reportQuestionInfo6);

                // Same save rule as the overload: Save runs only when ActualizarPorChk is set, and
                // a positive stored Id takes precedence over Save's result.
                if (reportInfo.ActualizarPorChk)
                {
                    id = reportBAL.Save(reportInfo, reportQuestions);
                }

                if (reportInfo.Id > 0)
                {
                    id = reportInfo.Id;
                }
                return id;
            }
            catch (Exception e)
            {
                throw new Exception("GetOrCreateReportMetadatosVSCFDI2: " + e.Message);
            }
        }
    }
}
