/*
 * Sets up two fixed subsets, one for clients and one for suppliers. Each joins a main report to a
 * detail report through the UUID and UUID_ENC fields. Each also gets two buttons: one to export to
 * Excel and one to view XML. GetOrCreateSubsetTipoRelacionSAT saves the subset configuration, then
 * calls the eight-argument GetOrCreateProcess for each button. That overload builds a
 * CLS_ButtonInfo and passes it to the single-argument overload, which saves it through CLS_Button.
 * GetMergedTable is separate: it flattens a header table and its detail rows into one string
 * table.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using System;
using System.Linq;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

using System.Data;


namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{


    public class CLS_SubsetDefault_BAL
    {
        public const string SubsetTipoRelacionCliente = "Subset_Tipo_Relacion_Cliente";
        public const string SubsetTipoRelacionProveedor = "Subset_Tipo_Relacion_Proveedor";

        /// <summary>
        /// Executable named on the Excel export button.
        /// </summary>
        public string exeAssemblyName = "AuditaNET.exe";
        /// <summary>
        /// File name of the running assembly plus ".dll".
        /// </summary>
        public string currentAssemblyName = $"{System.Reflection.Assembly.GetExecutingAssembly().GetName().Name}.dll"; 
        public string winFormAssemblyName = null;

        public CLS_SubsetDefault_BAL()
        {
            // Computed once per instance and used as the executable of the XML viewer button.
            winFormAssemblyName = new CLS_Funciones().GetReferenceVersionDll("AuditaNET", "AuditaNetWinForms");
        }

        /// <summary>
        /// Copies every property of the argument into a new CLS_ButtonInfo and saves it. The Id is
        /// not taken from the argument: it comes from CLS_Button.GetId for the button's Code. The
        /// value returned is whatever CLS_Button.Save returns.
        /// </summary>
        public int GetOrCreateProcess(CLS_ButtonInfo _ButtonInfo)
        {
            try
            {
                var bal = new CLS_Button();

                var processConfiguration = new CLS_ButtonInfo
                {
                    Id = CLS_Button.GetId(_ButtonInfo.Code),
                    Code = _ButtonInfo.Code,
                    GroupKey = _ButtonInfo.GroupKey,
                    Enabled = _ButtonInfo.Enabled,
                    UpdateAfterExecution = _ButtonInfo.UpdateAfterExecution,
                    MinetraParameters = _ButtonInfo.MinetraParameters,

                    OptionTypeId = _ButtonInfo.OptionTypeId,
                    MinetraOptionType = _ButtonInfo.MinetraOptionType,

                    ExeParameters = _ButtonInfo.ExeParameters,
                    ProcessType = _ButtonInfo.ProcessType,
                    IconPath = _ButtonInfo.IconPath,
                    Prompt = _ButtonInfo.Prompt,
                    StoredProcedure = _ButtonInfo.StoredProcedure,
                    ExeFullPath = _ButtonInfo.ExeFullPath,
                    Order = _ButtonInfo.Order,

                    ProgramSectionName = _ButtonInfo.ProgramSectionName,
                    IdConfiguracion = _ButtonInfo.IdConfiguracion,
                    ProgramName = _ButtonInfo.ProgramName,
                    Description = _ButtonInfo.Description
                };

                return bal.Save(processConfiguration);
            }
            catch (Exception ex)
            {                
                // Replaces the exception with one whose message starts with the name of the method
                // that threw.
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// promt must not be null, because ToUpper is called on it to build Code. An existing
        /// button with the same subset, prompt, program name and section is looked up only to reuse
        /// its icon path as the fallback passed to GetResourceIcon_Path.
        /// </summary>
        public int GetOrCreateProcess(int subsetId, string execParams, short order, string promt, string iconName, CLS_ButtonInfo.eSectionProgramName sectionProgramName, CLS_ButtonInfo.eType exeType, string exeName)
        {
            try
            {
                //Buscar si existe el proceso.
                List<CLS_ButtonInfo> processList = new CLS_Button().FindBy(new CLS_ButtonInfo { IdConfiguracion = subsetId, Prompt = promt, ProgramName = "Consoft", ProgramSectionName = sectionProgramName.ToString() });

                
                string IconPath = new CLS_DashboardDefaultBAL()
                    .GetResourceIcon_Path(iconName, processList?.Count() > 0 ? processList.First().IconPath : null);


                var processConfigurationInfo = new CLS_ButtonInfo
                {
                    ProgramName = "Consoft",
                    ProgramSectionName = sectionProgramName.ToString(),
                    IdConfiguracion = subsetId,
                    Code = $"BTN_PROC_{promt.ToUpper().Replace(' ', '_')}_{subsetId}",
                    Prompt = promt,
                    Description = promt ?? "",
                    ProcessType = exeType,
                    ExeFullPath = exeName,
                    ExeParameters = $"&USR &PASS {execParams}",
                    Enabled = true,
                    Order = order,
                    IconPath = IconPath,
                };

                return GetOrCreateProcess(processConfigurationInfo);
            }
            catch (Exception ex)
            {                
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

        /// <summary>
        /// Each header row with no matching detail rows becomes one output row whose REL_ columns
        /// stay empty. Each matching detail row adds one output row that repeats the header values.
        /// For example, two header rows, one with three details and one with none, give four rows.
        /// All output columns are created from a name only, so they are string columns and every
        /// value is stored through ToString.
        /// </summary>
        public DataTable GetMergedTable(DataTable reportEncDT, string fieldEnc, DataTable reportDetDT, string fieldDet)
        {
            DataTable mergedTable = new DataTable();

            // Agregar columnas del enc
            foreach (DataColumn column in reportEncDT.Columns)
                mergedTable.Columns.Add(new DataColumn(column.ColumnName));

            // Agregar columnas del det
            foreach (DataColumn column in reportDetDT.Columns)
                mergedTable.Columns.Add(new DataColumn("REL_" + column.ColumnName));

            // Both input tables are added to this new DataSet. A table already owned by another
            // DataSet cannot be added.
            DataSet query = new DataSet();

            query.Tables.Add(reportEncDT);
            query.Tables.Add(reportDetDT);

            // The tables are looked up as "Table1" and "Table2", the default names DataSet gives
            // unnamed tables in the order added, so both inputs must be unnamed or carry exactly
            // those names. Passing false creates no constraints, so header key values need not be
            // unique and detail rows with no header are allowed; those orphan rows never appear in
            // the output.
            DataRelation relation = new DataRelation("joined",
                query.Tables["Table1"].Columns[fieldEnc],
                query.Tables["Table2"].Columns[fieldDet], false);

            query.Relations.Add(relation);

            foreach (DataRow encRow in reportEncDT.Rows)
            {
                DataRow[] detRows = encRow.GetChildRows("joined");

                if (detRows.Length == 0)
                {
                    string[] _temp2 = new string[reportEncDT.Columns.Count];

                    for (int i = 0; i < reportEncDT.Columns.Count; i++)
                        _temp2[i] = encRow[reportEncDT.Columns[i].ColumnName].ToString();

                    mergedTable.Rows.Add(_temp2);
                }
                else
                {
                    foreach (DataRow detRow in detRows)
                    {
                        int tamEnc = reportEncDT.Columns.Count;

                        string[] _temp2 = new string[reportEncDT.Columns.Count + reportDetDT.Columns.Count];

                        // Header values are written inside the detail-column loop, so each is
                        // written once per detail column. The result is the same as writing it
                        // once.
                        for (int i = 0; i < reportEncDT.Columns.Count; i++)
                        {
                            for (int j = 0; j < reportDetDT.Columns.Count; j++)
                            {
                                _temp2[i] = encRow[reportEncDT.Columns[i].ColumnName].ToString();
                                _temp2[reportEncDT.Columns.Count + j] = detRow[reportDetDT.Columns[j].ColumnName].ToString();
                            }
                        }

                        mergedTable.Rows.Add(_temp2);
                    }
                }
            }

            return mergedTable;
        }

        /// <summary>
        /// origin is matched without regard to case, as "clientes" or "proveedores". Any other
        /// value leaves the code null, so the Replace call below throws, and that error is rethrown
        /// with the method-name prefix.
        /// </summary>
        public int GetOrCreateSubsetTipoRelacionSAT(string origin)
        {
            try
            {
                string quotedCompactName = null;
                int idMain = 0;
                int idDetail = 0;
                int configurationId = 0;
                switch (origin.ToLower()) {
                    case "clientes":
                        quotedCompactName = SubsetTipoRelacionCliente;
                        idMain = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_MAIN_CLIENTE");
                        idDetail = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_DETAIL_CLIENTE");
                        break;
                    case "proveedores":
                        quotedCompactName = SubsetTipoRelacionProveedor;                        
                        idMain = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_MAIN_PROVEEDOR");
                        idDetail = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_DETAIL_PROVEEDOR");
                        break;
                }                                

                CLS_SubSet bal = new CLS_SubSet();

                //Guardar subset para inactivación y consulta
                var _SubsetInfo = bal.GetSubSetConfiguration(quotedCompactName);

                // An existing configuration with this code is updated in place. Otherwise a new
                // one is created. In both cases every property set below is overwritten.
                if (_SubsetInfo == null || _SubsetInfo.Id <= 0)
                    _SubsetInfo = new CLS_SubsetInfo();

                // The title is the code with spaces for underscores, for example "Subset Tipo
                // Relacion Cliente".
                _SubsetInfo.Title = quotedCompactName.Replace('_', ' ');
                _SubsetInfo.Code = quotedCompactName;

                _SubsetInfo.DisplayEmailButton = false;
                _SubsetInfo.DisplayExcelButton = false;
                _SubsetInfo.DisplayPreviewButton = false;

                _SubsetInfo.SourceId = idMain;
                // Main report rows are matched to detail report rows by equating the main report's
                // UUID with the detail report's UUID_ENC.
                _SubsetInfo.RelationShipFieldEnc = "UUID";
                _SubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Report;

                _SubsetInfo.SourceDetail = true;
                _SubsetInfo.SourceIdDetail = idDetail;
                _SubsetInfo.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Report;
                _SubsetInfo.RelationShipFieldDet = "UUID_ENC";

                // The id returned by Save becomes the owner of both buttons created next and is
                // the method's result.
                configurationId = bal.Save(_SubsetInfo);

                // The button ids are discarded. Each button's Code is built from its prompt and
                // this configuration id, so every subset has its own pair.
                _ = GetOrCreateProcess(configurationId, $"ANRO {quotedCompactName}", 0, "Exportar Excel", "BtnExcel2", CLS_ButtonInfo.eSectionProgramName.Subsets, CLS_ButtonInfo.eType.Parameter, exeAssemblyName);
                _ = GetOrCreateProcess(configurationId, "VERXML &UUID", 1, "Ver XML", "BtnVerXML2", CLS_ButtonInfo.eSectionProgramName.Subsets, CLS_ButtonInfo.eType.Form, winFormAssemblyName);

                return configurationId;
            }
            catch (Exception ex)
            {                
                throw new Exception($"{ex.TargetSite.Name}: {ex.Message}");
            }
        }

    }

}
