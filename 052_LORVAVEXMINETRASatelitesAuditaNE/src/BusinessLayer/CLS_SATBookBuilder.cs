using System.Collections.Generic;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// What the installer's books written from their callers share: the structure of a book (header fields, one a row,
    /// "Name" for a text field or "Name:TYPE", "D:Name[:TYPE]" for a field of the detail), the default subset over a book and a report of SQL over its table.
    /// </summary>
    internal static class CLS_SATBookBuilder
    {
        internal const string TemplateVersion = "1.0.0.0";

        internal static CLS_BookStructure Build(string AssemblyName, string BookName, string Description, params string[] Fields)
        {
            CLS_BookInfo bookInfo = new CLS_BookInfo
            {
                Name = BookName, Description = Description, HeaderTableName = BookName, Status = CLS_BookInfo.eStatus.Active
            };
            CLS_Template template = new CLS_Template { Description = BookName, Version = TemplateVersion, Fields = new CLS_Template_Field_Collection() };
            for (int i = 0; i < Fields.Length; i++)
            {
                bool detail = Fields[i].StartsWith("D:");
                string[] f = (detail ? Fields[i].Substring(2) : Fields[i]).Split(':');
                template.Fields.Add(new CLS_Template_Fields
                {
                    SectionType = detail ? 'D' : 'E', FieldName = f[0], FieldType = f.Length > 1 ? f[1] : "TEXTO", Description = f[0],
                    Coord_X = 5, Coord_Y = 5 + 20 * i, Width = 112, TabIndex = 4 * (i + 1)
                });
            }
            return new CLS_BookStructure(AssemblyName, bookInfo, Description, template);
        }

        /// <summary>An eFacturasCore book under the SAT book's name, its columns with the SAT suffix.</summary>
        internal static CLS_BookStructure ToSAT(CLS_BookStructure Structure, string BookName)
        {
            Structure.Book.Name = BookName;
            Structure.Book.HeaderTableName = BookName;
            Structure.Folder = BookName;
            Structure.Template.Description = BookName;
            foreach (CLS_Template_Fields field in Structure.Template.Fields)
                field.FieldName += "SAT";
            return Structure;
        }

        /// <summary>The subset of the code over the whole book; none while the book is not registered.</summary>
        internal static CLS_SubsetInfo GetOrCreateSubset(string Code, string BookName, string Title)
        {
            CLS_SubSet subsetBAL = new CLS_SubSet();
            CLS_SubsetInfo subset = subsetBAL.GetSubSetConfiguration(Code);
            if (subset != null)
                return subset;
            int bookId = new CLS_Book().GetId(BookName);
            if (bookId <= 0)
                return null;
            subset = new CLS_SubsetInfo
            {
                AllowEdit = true, AllowNew = true, Code = Code, DisplayEmailButton = false, DisplayExcelButton = true,
                DisplayPreviewButton = true, SourceId = bookId, SourceType = CLS_SubsetInfo.eSubSetSourceType.Book, Title = Title
            };
            subset.Id = subsetBAL.Save(subset);
            return subset;
        }

        /// <summary>The SQL report of the name, written again while the installer may update it; returns its id.</summary>
        internal static int GetOrCreateReport(string Name, string Description, string Sql, List<CLS_ReportQuestionInfo> Questions)
        {
            CLS_ReportBAL reportBAL = new CLS_ReportBAL();
            CLS_ReportInfo reportInfo = reportBAL.GetReport(Name);
            if (reportInfo == null || reportInfo.Id <= 0)
                reportInfo = new CLS_ReportInfo();
            reportInfo.Name = Name;
            reportInfo.Description = Description;
            reportInfo.ReportType = CLS_ReportInfo.eReportType.SQL;
            reportInfo.SQLStatement = Sql;
            if (reportInfo.ActualizarPorChk)
                return reportBAL.Save(reportInfo, Questions ?? new List<CLS_ReportQuestionInfo>());
            return reportInfo.Id;
        }

        private static string HeaderTable(string BookName)
        {
            return new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString }.GetHeaderTableName(BookName);
        }

        /// <summary>A catalogue's default rows (one a row, values in the order of the columns), added while the book is empty.</summary>
        internal static void FillDefaultRows(string BookName, string[] Columns, string[,] Rows)
        {
            string table = HeaderTable(BookName);
            if (string.IsNullOrEmpty(table))
                return;
            string conn = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            if (PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT NUM_DOC FROM {0} WHERE NUM_DOC > 0", table), conn).Rows.Count > 0)
                return;
            for (int r = 0; r < Rows.GetLength(0); r++)
            {
                List<CLS_FieldValues> values = new List<CLS_FieldValues>();
                for (int c = 0; c < Columns.Length; c++)
                    values.Add(new CLS_FieldValues(Columns[c], Rows[r, c], CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.varchar));
                CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, values, null, conn);
            }
        }

        /// <summary>The text columns of the list that the book's table lacks are added to it.</summary>
        internal static void AddMissingColumns(string BookName, params string[] Columns)
        {
            string table = HeaderTable(BookName);
            if (string.IsNullOrEmpty(table))
                return;
            string conn = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            DataTable current = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE 1 = 0", table), conn);
            foreach (string column in Columns)
                if (!current.Columns.Contains(column))
                    PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("ALTER TABLE {0} ADD {1} NVARCHAR(255) NULL", table, column), conn);
        }

        internal static CLS_ReportQuestionInfo Question(string Filter, string Prompt, string FieldType)
        {
            return new CLS_ReportQuestionInfo { Obligatorio = true, DefaultValue = "", FilterPrompt = Prompt, FilterName = Filter, FieldType = FieldType, CompareOperator = "Igual a" };
        }
    }
}
