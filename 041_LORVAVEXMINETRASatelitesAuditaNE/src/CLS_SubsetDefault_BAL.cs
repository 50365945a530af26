/*
 * Sets up the stored configuration for the SAT relation-type report subsets of clients and
 * suppliers, and registers a process button for each subset. GetOrCreateSubsetTipoRelacionSAT
 * picks the header and detail report Ids for the given origin, fills a subset record linked on
 * UUID/UUID_ENC and saves it. It then calls the button-building GetOrCreateProcess twice, which
 * passes a CLS_ButtonInfo to the overload that reuses any button already stored under the same
 * Code. GetMergedTable is a separate helper that flattens a header table and a detail table into
 * one table of text values.
 */
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Data;
using System.Reflection;
using CLS_SubsetInfo = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The instance fields hold the executable names that the registered buttons point to; the
    /// constructor resolves the WinForms one.
    /// </summary>
    public class CLS_SubsetDefault_BAL
    {
        /// <summary>
        /// This constant and the next are the same strings that the origin switch in
        /// GetOrCreateSubsetTipoRelacionSAT writes as literals.
        /// </summary>
        public const string SubsetTipoRelacionCliente = "Subset_Tipo_Relacion_Cliente";

        public const string SubsetTipoRelacionProveedor = "Subset_Tipo_Relacion_Proveedor";

        /// <summary>
        /// This executable name is the ExeFullPath of the "Exportar Excel" button.
        /// </summary>
        public string exeAssemblyName = "AuditaNET.exe";

        public string currentAssemblyName = Assembly.GetExecutingAssembly().GetName().Name + ".dll";

        public string winFormAssemblyName = null;

        public CLS_SubsetDefault_BAL()
        {
            CLS_Funciones cLS_Funciones = new CLS_Funciones();
            // The returned name becomes the ExeFullPath of the "Ver XML" button, which runs as a
            // Class process.
            winFormAssemblyName = cLS_Funciones.GetReferenceVersionDll("AuditaNET", "AuditaNetWinForms");
        }

        /// <summary>
        /// The caller's Id is ignored: the Id looked up from Code is the one sent to Save. A button
        /// already stored under the same Code is therefore addressed again rather than added with a
        /// new Id. The return value is whatever Save returns.
        /// </summary>
        public int GetOrCreateProcess(CLS_ButtonInfo _ButtonInfo)
        {
            try
            {
                int num = CLS_Button.GetId(_ButtonInfo.Code);
                return new CLS_Button().Save(new CLS_ButtonInfo
                {
                    Id = num,
                    Code = _ButtonInfo.Code,
                    GroupKey = _ButtonInfo.GroupKey,
                    Enabled = _ButtonInfo.Enabled,
                    UpdateAfterExecution = _ButtonInfo.UpdateAfterExecution,
                    ConsoftParameters = _ButtonInfo.ConsoftParameters,
                    OptionTypeId = _ButtonInfo.OptionTypeId,
                    ConsoftOptionType = _ButtonInfo.ConsoftOptionType,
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
                });
            }
            catch (Exception ex)
            {
                // The rethrown message starts with the name of the method that raised the original
                // exception, e.g. "GetId: <message>".
                throw new Exception(string.Format("{0}: {1}", ex.TargetSite.Name, ex.Message));
            }
        }

        /// <summary>
        /// The Code is built from the prompt and subset Id: prompt "Ver XML" with subset 12 gives
        /// "BTN_PROC_VER_XML_12". Calling again with the same values produces the same Code, so the
        /// first overload finds the existing button. The prompt must not be null because ToUpper is
        /// called on it.
        /// </summary>
        public int GetOrCreateProcess(int subsetId, string execParams, short order, string promt, string iconName, CLS_ButtonInfo.eSectionProgramName sectionProgramName, CLS_ButtonInfo.eType exeType, string exeName)
        {
            try
            {
                // The button loaded with subsetId as its Id is used only for its IconPath, which
                // is passed as a second argument to GetResourceIcon_Path. If no button is found,
                // null is passed instead.
                CLS_ButtonInfo entityObject = new CLS_Button().GetEntityObject(subsetId);
                // ExeParameters always starts with "&USR &PASS " ahead of the caller's text, e.g.
                // "&USR &PASS ANRO Subset_Tipo_Relacion_Cliente".
                return GetOrCreateProcess(new CLS_ButtonInfo
                {
                    ProgramName = "Consoft",
                    ProgramSectionName = sectionProgramName.ToString(),
                    IdConfiguracion = subsetId,
                    Code = string.Format("BTN_PROC_{0}_{1}", promt.ToUpper().Replace(' ', '_'), subsetId),
                    Prompt = promt,
                    Description = promt ?? "",
                    ProcessType = exeType,
                    ExeFullPath = exeName,
                    ExeParameters = "&USR &PASS " + execParams,
                    Enabled = true,
                    Order = order,
                    IconPath = new CLS_DashboardDefaultBAL().GetResourceIcon_Path(iconName, entityObject?.IconPath)
                });
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("{0}: {1}", ex.TargetSite.Name, ex.Message));
            }
        }

        /// <summary>
        /// This works like a left join. Each header row produces one output row per matching detail
        /// row, or one row with empty REL_ columns when nothing matches. For example, header UUID
        /// "A" with two detail rows whose UUID_ENC is "A" gives two rows, while header "B" with
        /// none gives one.
        /// </summary>
        public DataTable GetMergedTable(DataTable reportEncDT, string fieldEnc, DataTable reportDetDT, string fieldDet)
        {
            DataTable dataTable = new DataTable();
            foreach (DataColumn column in reportEncDT.Columns)
            {
                // The output columns are created without a type, so every value is stored as its
                // ToString() text.
                dataTable.Columns.Add(new DataColumn(column.ColumnName));
            }
            foreach (DataColumn column2 in reportDetDT.Columns)
            {
                // Prefixing the detail columns with "REL_" keeps them apart from header columns
                // that have the same name.
                dataTable.Columns.Add(new DataColumn("REL_" + column2.ColumnName));
            }
            // The relation looks up the tables as "Table1" and "Table2", so the header table must
            // be named "Table1" and the detail table "Table2". Both inputs stay in this DataSet
            // after the method returns, and a DataTable can belong to only one DataSet.
            DataSet dataSet = new DataSet();
            dataSet.Tables.Add(reportEncDT);
            dataSet.Tables.Add(reportDetDT);
            // Passing false for createConstraints means no unique key is needed on the header
            // column and no foreign key is enforced on the detail column.
            DataRelation relation = new DataRelation("joined", dataSet.Tables["Table1"].Columns[fieldEnc], dataSet.Tables["Table2"].Columns[fieldDet], false);
            dataSet.Relations.Add(relation);
            foreach (DataRow row in reportEncDT.Rows)
            {
                DataRow[] childRows = row.GetChildRows("joined");
                if (childRows.Length == 0)
                {
                    string[] array = new string[reportEncDT.Columns.Count];
                    for (int i = 0; i < reportEncDT.Columns.Count; i++)
                    {
                        array[i] = row[reportEncDT.Columns[i].ColumnName].ToString();
                    }
                    dataTable.Rows.Add(array);
                    continue;
                }
                DataRow[] array2 = childRows;
                foreach (DataRow dataRow in array2)
                {
                    string[] array3 = new string[reportEncDT.Columns.Count + reportDetDT.Columns.Count];
                    for (int j = 0; j < reportEncDT.Columns.Count; j++)
                    {
                        for (int k = 0; k < reportDetDT.Columns.Count; k++)
                        {
                            array3[j] = row[reportEncDT.Columns[j].ColumnName].ToString();
                            array3[reportEncDT.Columns.Count + k] = dataRow[reportDetDT.Columns[k].ColumnName].ToString();
                        }
                    }
                    dataTable.Rows.Add(array3);
                }
            }
            return dataTable;
        }

        /// <summary>
        /// origin is matched case-insensitively against "clientes" and "proveedores". With any
        /// other value, text stays null and both report Ids stay 0, so the method fails by
        /// text.Replace at the latest and the error is rethrown with the method-name prefix.
        /// </summary>
        public int GetOrCreateSubsetTipoRelacionSAT(string origin)
        {
            try
            {
                string text = null;
                int num = 0;
                int sourceIdDetail = 0;
                int num2 = 0;
                switch (origin.ToLower())
                {
                    case "clientes":
                        text = "Subset_Tipo_Relacion_Cliente";
                        num = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_MAIN_CLIENTE");
                        sourceIdDetail = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_DETAIL_CLIENTE");
                        break;
                    case "proveedores":
                        text = "Subset_Tipo_Relacion_Proveedor";
                        num = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_MAIN_PROVEEDOR");
                        sourceIdDetail = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_DETAIL_PROVEEDOR");
                        break;
                }
                CLS_SubSet cLS_SubSet = new CLS_SubSet();
                CLS_SubsetInfo cLS_SubsetInfo = cLS_SubSet.GetSubSetConfiguration(text);
                // An existing configuration with a positive Id is updated in place; otherwise a
                // new record is filled and saved.
                if (cLS_SubsetInfo == null || cLS_SubsetInfo.Id <= 0)
                {
                    cLS_SubsetInfo = new CLS_SubsetInfo();
                }
                // The title is the code with spaces, e.g. "Subset Tipo Relacion Cliente".
                cLS_SubsetInfo.Title = text.Replace('_', ' ');
                cLS_SubsetInfo.Code = text;
                cLS_SubsetInfo.DisplayEmailButton = false;
                cLS_SubsetInfo.DisplayExcelButton = false;
                cLS_SubsetInfo.DisplayPreviewButton = false;
                cLS_SubsetInfo.SourceId = num;
                // The header report is linked to the detail report by matching the header's UUID
                // to the detail's UUID_ENC, the same field pair GetMergedTable expects as fieldEnc
                // and fieldDet.
                cLS_SubsetInfo.RelationShipFieldEnc = "UUID";
                cLS_SubsetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.Query;
                cLS_SubsetInfo.SourceDetail = true;
                cLS_SubsetInfo.SourceIdDetail = sourceIdDetail;
                cLS_SubsetInfo.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.Query;
                cLS_SubsetInfo.RelationShipFieldDet = "UUID_ENC";
                // The Id that Save returns is used for the button codes and the IdConfiguracion
                // below, and is the value this method returns.
                num2 = cLS_SubSet.Save(cLS_SubsetInfo);
                // The two buttons get orders 0 and 1 and the codes "BTN_PROC_EXPORTAR_EXCEL_<id>"
                // and "BTN_PROC_VER_XML_<id>". Running this method again for the same subset
                // addresses the same buttons instead of adding new ones.
                GetOrCreateProcess(num2, "ANRO " + text, 0, "Exportar Excel", "BtnExcel", CLS_ButtonInfo.eSectionProgramName.Reportes, CLS_ButtonInfo.eType.Exe, exeAssemblyName);
                GetOrCreateProcess(num2, "VERXML &UUID", 1, "Ver XML", "BtnVerXML", CLS_ButtonInfo.eSectionProgramName.Reportes, CLS_ButtonInfo.eType.Class, winFormAssemblyName);
                return num2;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("{0}: {1}", ex.TargetSite.Name, ex.Message));
            }
        }
    }
}
