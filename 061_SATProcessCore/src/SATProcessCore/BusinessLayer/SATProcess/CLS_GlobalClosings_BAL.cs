using System;
using System.Collections;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    /// <summary>
    /// Months closed per project (book GlobalClosings), and the report and subset that list
    /// them.
    /// </summary>
    public class CLS_GlobalClosings_BAL
    {
        public const string BookName = "GlobalClosings";
        public const string MonthsReport = "SATProcessMonths";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_GlobalClosings_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        /// <summary>
        /// The closing of a month of a project, or null when the month was never closed.
        /// </summary>
        public CLS_GlobalClosings_Info GetEntityObjectByYearMonthAndProjectID(int Year, int Month, int ProjectID)
        {
            return CLS_BookTable.ToObject<CLS_GlobalClosings_Info>(Table.SelectFirst(
                "ClosedYear = @Year AND ClosedMonth = @Month AND ProjectID = @ProjectID",
                new Hashtable { { "@Year", Year }, { "@Month", Month }, { "@ProjectID", ProjectID } }, "NUM_DOC DESC"));
        }

        public int Save(CLS_GlobalClosings_Info GlobalClosing)
        {
            if (GlobalClosing == null)
                throw new ArgumentNullException(nameof(GlobalClosing));
            GlobalClosing.ID = Table.Save(GlobalClosing.ID, CLS_BookTable.ToFields(GlobalClosing));
            return GlobalClosing.ID;
        }

        /// <summary>
        /// Report with the closed months of every project; returns its Id.
        /// </summary>
        public int GetOrCreateReportSATProcessMonths()
        {
            CLS_ReportBAL reportBAL = new CLS_ReportBAL() { ConnectionString = Table.ConnectionString };
            CLS_ReportInfo reportInfo = reportBAL.GetReport(MonthsReport);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();

            reportInfo.Name = MonthsReport;
            reportInfo.Description = "Meses cerrados por proyecto";
            reportInfo.ReportType = CLS_ReportInfo.eReportType.ReportesDeLosModulos;
            reportInfo.SQLStatement = string.Format("SELECT ProjectID AS [ID PROYECTO], ProjectName AS [PROYECTO], ClosedYear AS [AÑO], ClosedMonth AS [MES], " +
                "TotalMetadata AS [METADATOS], TotalCFDI AS [CFDI], ClosingDate AS [FECHA DE CIERRE], IsClosed AS [CERRADO] FROM {0} WHERE NUM_DOC > 0", Table.HeaderTableName);

            int id = 0;
            if (reportInfo.Id <= 0 || reportInfo.ActualizarPorChk)
                id = reportBAL.Save(reportInfo, new List<CLS_ReportQuestionInfo>());
            return reportInfo.Id > 0 ? reportInfo.Id : id;
        }

        /// <summary>
        /// Read-only subset over the closed-months report; null while the report does not exist.
        /// </summary>
        public CLS_SubsetInfo GetOrCreateSubsetClosedMonths()
        {
            string code = "SubSetClosedMonths";
            CLS_SubSet subsetBAL = new CLS_SubSet();
            CLS_SubsetInfo subSet = subsetBAL.GetSubSetConfiguration(code);
            if (subSet != null)
                return subSet;

            CLS_ReportInfo reportInfo = new CLS_ReportBAL().GetReport(MonthsReport);
            if (reportInfo == null || reportInfo.Id <= 0)
                return null;

            subSet = new CLS_SubsetInfo
            {
                Code = code,
                Title = "SUBCONJUNTO DE MESES CERRADOS",
                SourceType = CLS_SubsetInfo.eSubSetSourceType.Reporte,
                SourceId = reportInfo.Id,
                AllowNew = false,
                AllowEdit = false,
                AllowDelete = false,
                AllowEditOnGrid = false,
                ReadOnly = true,
                DisplayExcelButton = true,
                MultiSelect = false,
                DisplayPreviewButton = false,
                DisplayEmailButton = false,
                GenerateFile = CLS_SubsetInfo.eSubSetGenerateFile.No_Generar,
                FilterId = 0,
                Processes = new List<CLS_SubsetProcessInfo>()
            };
            subSet.Id = subsetBAL.Save(subSet);
            return subSet;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_GlobalClosings_Info));
        }
    }
}
