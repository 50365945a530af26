/*
 * Sets up the "Tipo Relacion" report subsets for customers or suppliers, together with their
 * buttons, and offers a helper that flattens a header table and a detail table into one.
 * GetOrCreateSubsetTipoRelacionSAT picks a subset code and two report ids from the origin, then
 * saves the subset configuration. It then registers two buttons through the prompt-based
 * GetOrCreateProcess overload. That overload looks up any existing icon and hands a fully built
 * CLS_ButtonInfo to the other overload for saving. The WinForms assembly name is resolved once in
 * the constructor for the "Ver XML" button, while GetMergedTable uses no instance state.
 */
using DevExpress.XtraEditors;
using System;
using System.Data;
using System.Linq;
using System.Reflection;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Funciones;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public class CLS_SubsetDefault_BAL
    {
        /// <summary>
        /// Program set as ExeFullPath of the "Exportar Excel" button.
        /// </summary>
        public string exeAssemblyName = "AuditaNET.exe";
        /// <summary>
        /// Name of the assembly holding this class, with ".dll" appended.
        /// </summary>
        public string currentAssemblyName = Assembly.GetExecutingAssembly().GetName().Name + ".dll";
        public string winFormAssemblyName;
        public const string SubsetTipoRelacionCliente = "Subset_Tipo_Relacion_Cliente";
        public const string SubsetTipoRelacionProveedor = "Subset_Tipo_Relacion_Proveedor";


        public CLS_SubsetDefault_BAL()
        {
            // Resolved once per instance; GetOrCreateSubsetTipoRelacionSAT uses it as ExeFullPath
            // of the "Ver XML" button.
            winFormAssemblyName = new CLS_Funciones().GetReferenceVersionDll("AuditaNET", "AuditaNetWinForms");
        }

        /// <summary>
        /// Copies every listed property of _ButtonInfo into a new object, leaving the caller's
        /// object unchanged, and returns whatever CLS_Button.Save returns. The caller's Id is not
        /// copied: it is replaced by CLS_Button.GetId(Code), so the saved record is keyed by its
        /// code.
        /// </summary>
        public int GetOrCreateProcess(CLS_ButtonInfo _ButtonInfo)
        {
            //Registrar boton
            try
            {
                CLS_Button oButton = new CLS_Button();
                var obj = new CLS_ButtonInfo()
                {
                    Id = CLS_Button.GetId(_ButtonInfo.Code),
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
                };
                return (oButton.Save(obj));
            }
            catch (Exception ex)
            {
                // The rethrown exception carries only the name of the method that threw and its
                // message.
                throw new Exception(string.Format("{0}: {1}", ex.TargetSite.Name, ex.Message));
            }
        }

        /// <summary>
        /// Builds a "Consoft" button for a subset and saves it through the other overload,
        /// returning its result. Any icon path already stored on a button with the same subset,
        /// prompt, program and section is handed to GetResourceIcon_Path together with iconName.
        /// </summary>
        public int GetOrCreateProcess(int subsetId, string execParams, Int16 order, string promt, string iconName, CLS_ButtonInfo.eSectionProgramName sectionProgramName, CLS_ButtonInfo.eType exeType, string exeName)
        {
            //Registrar boton
            try
            {

                var prueba = new CLS_Button().FindBy(new CLS_ButtonInfo() { IdConfiguracion = subsetId, Prompt = promt, ProgramName = "Consoft", ProgramSectionName = sectionProgramName.ToString() });

                string iconPath = null;
                if (prueba != null && prueba.Count() > 0)
                {
                    iconPath = prueba.First().IconPath;
                }
                // Code is derived from prompt and subset, so promt must not be null; for example
                // "Ver XML" on subset 12 gives "BTN_PROC_VER_XML_12". ExeParameters always starts
                // with "&USR &PASS ", followed by execParams, for example "&USR &PASS VERXML
                // &UUID".
                return (GetOrCreateProcess(new CLS_ButtonInfo()
                {
                    ProgramName = "Consoft",
                    ProgramSectionName = sectionProgramName.ToString(),
                    IdConfiguracion = subsetId,
                    Code = String.Format("BTN_PROC_{0}_{1}", promt.ToUpper().Replace(' ', '_'), subsetId),
                    Prompt = promt,
                    Description = promt ?? "",
                    ProcessType = exeType,
                    ExeFullPath = exeName,
                    ExeParameters = @"&USR &PASS " + execParams,
                    Enabled = true,
                    Order = order,
                    IconPath = new CLS_DashboardDefaultBAL().GetResourceIcon_Path(iconName, iconPath),
                }));
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("{0}: {1}", ex.TargetSite.Name, ex.Message));
            }
        }

        /// <summary>
        /// Left-joins reportDetDT rows onto reportEncDT rows where fieldEnc equals fieldDet and
        /// returns a new table of string values. For a header with columns A, B, C and a detail
        /// with X, Y, the result has columns A, B, C, REL_X, REL_Y. A header row with two matching
        /// details yields two rows.
        /// </summary>
        public DataTable GetMergedTable(DataTable reportEncDT, string fieldEnc, DataTable reportDetDT, string fieldDet)
        {
            string[] data = null;
            DataTable suMergedData = new DataTable();
            foreach (DataColumn item in reportEncDT.Columns)
            {
                // Columns are created by name only, so each is typed string.
                suMergedData.Columns.Add(new DataColumn(item.ColumnName));
            }
            foreach (DataColumn item in reportDetDT.Columns)
            {
                suMergedData.Columns.Add(new DataColumn("REL_" + item.ColumnName));
            }

            DataSet dataSet = new DataSet();
            // Both inputs are added to this DataSet and stay in it after return; adding a table
            // that already belongs to a DataSet throws, so the same tables can't be passed to a
            // second call.
            dataSet.Tables.Add(reportEncDT);
            dataSet.Tables.Add(reportDetDT);

            // The tables are looked up as "Table1" and "Table2", the names a DataSet gives unnamed
            // tables in the order added, so the inputs must be unnamed or named exactly so.
            // Passing false creates no unique constraint on fieldEnc, so duplicate header keys
            // don't throw.
            DataRelation relation = new DataRelation("joined", dataSet.Tables["Table1"].Columns[fieldEnc], dataSet.Tables["Table2"].Columns[fieldDet], false);
            dataSet.Relations.Add(relation);

            foreach (DataRow srcRow in reportEncDT.Rows)
            {
                // Get the rows using the relation 
                DataRow[] relatedRows = srcRow.GetChildRows("joined");
                // A header row with no details is kept as a single row; only header values are
                // supplied, so its REL_ cells are left unset.
                if (relatedRows.Length == 0)
                {
                    data = new string[reportEncDT.Columns.Count];
                    for (int i = 0; i < reportEncDT.Columns.Count; i++)
                    {
                        data[i] = srcRow[reportEncDT.Columns[i].ColumnName].ToString();
                    }
                    suMergedData.Rows.Add(data);
                }
                else
                {
                    foreach (DataRow relatedRow in relatedRows)
                    {
                        var enc = reportEncDT.Columns.Count;
                        // Full-width row: header values first, then detail values at an offset
                        // equal to the header column count.
                        data = new string[reportEncDT.Columns.Count + reportDetDT.Columns.Count];
                        for (int i = 0; i < reportEncDT.Columns.Count; i++)
                        {
                            for (int j = 0; j < reportDetDT.Columns.Count; j++)
                            {
                                data[i] = srcRow[reportEncDT.Columns[i].ColumnName].ToString();
                                data[reportEncDT.Columns.Count + j] = relatedRow[reportDetDT.Columns[j].ColumnName].ToString();
                            }
                        }
                        suMergedData.Rows.Add(data);
                    }
                }
            }
            return suMergedData;
        }

        /// <summary>
        /// Creates or updates the subset for origin "clientes" or "proveedores" (any letter case),
        /// adds its two buttons and returns the id from CLS_SubSet.Save. Any other origin leaves
        /// tabOption null, and the call ends in a wrapped exception no later than the Title
        /// assignment; a null origin fails at ToLower.
        /// </summary>
        public int GetOrCreateSubsetTipoRelacionSAT(string origin)
        {
            try
            {
                string tabOption = null;
                int reportIdMain = 0;
                int reportIdDetail = 0;
                int result = 0;
                switch (origin.ToLower())
                {
                    case "clientes":
                        tabOption = SubsetTipoRelacionCliente;
                        reportIdMain = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_MAIN_CLIENTE");
                        reportIdDetail = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_DETAIL_CLIENTE");
                        break;
                    case "proveedores":
                        tabOption = SubsetTipoRelacionProveedor;
                        reportIdMain = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_MAIN_PROVEEDOR");
                        reportIdDetail = new CLS_ReportBAL().GetId("RPT_AN_TIPO_RELA_DETAIL_PROVEEDOR");
                        break;
                }


                var x = new CLS_SubSet();
                var SubSetInfo = x.GetSubSetConfiguration(tabOption);
                // A configuration found by code is reused and overwritten field by field; a
                // missing one, or one with Id 0 or less, is replaced by a new CLS_SubsetInfo.
                if (SubSetInfo == null || SubSetInfo.Id <= 0)
                {
                    SubSetInfo = new CLS_SubsetInfo();
                }
                // For customers this gives the title "Subset Tipo Relacion Cliente".
                SubSetInfo.Title = tabOption.Replace('_', ' ');
                SubSetInfo.Code = tabOption;
                SubSetInfo.DisplayEmailButton = false;
                SubSetInfo.DisplayExcelButton = false;
                SubSetInfo.DisplayPreviewButton = false;
                SubSetInfo.SourceId = reportIdMain;
                // Main report rows and detail report rows are linked by the main UUID matching the
                // detail UUID_ENC.
                SubSetInfo.RelationShipFieldEnc = "UUID";
                SubSetInfo.SourceType = CLS_SubsetInfo.eSubSetSourceType.REPORT;
                SubSetInfo.SourceDetail = true;
                SubSetInfo.SourceIdDetail = reportIdDetail;
                SubSetInfo.SourceTypeDetail = CLS_SubsetInfo.eSubSetSourceType.REPORT;
                SubSetInfo.RelationShipFieldDet = "UUID_ENC";

                // The saved subset's id is the subsetId of both buttons, which is why they are
                // registered only after this save; the Excel button gets order 0 and the
                // parameters "ANRO " plus the subset code.
                result = x.Save(SubSetInfo);

                // Botones
                GetOrCreateProcess(result, "ANRO " + tabOption, 0, "Exportar Excel", "BtnExcel2",
                    CLS_ButtonInfo.eSectionProgramName.Reports, CLS_ButtonInfo.eType.PROCEDURE_EXPORTED_TO_EXCEL, exeAssemblyName);
                // Order 1 places this button after the Excel button; the "&UUID" in its parameters
                // follows the UUID relationship field set above.
                GetOrCreateProcess(result, "VERXML &UUID", 1, "Ver XML", "BtnVerXML2",
                    CLS_ButtonInfo.eSectionProgramName.Reports, CLS_ButtonInfo.eType.WFORM, winFormAssemblyName);
                return result;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("{0}: {1}", ex.TargetSite.Name, ex.Message));
            }
        }
    }

}
