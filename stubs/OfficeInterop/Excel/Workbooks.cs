// Stand-in for Microsoft.Office.Interop.Excel.Workbooks (Excel, COM), written from this project's callers.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbooks
    {
        private readonly Application application;
        private readonly List<Workbook> items = new List<Workbook>();

        internal Workbooks(Application application)
        {
            this.application = application;
        }

        public int Count => items.Count;

        /// <summary>Adds a workbook with one sheet and makes it active.</summary>
        public Workbook Add(object Template = null)
        {
            var workbook = new Workbook(application);
            items.Add(workbook);
            application.ActiveWorkbook = workbook;
            application.ActiveSheet = workbook.Worksheets[1];
            return workbook;
        }

        /// <summary>
        /// Opens a workbook file and makes it active: an .xlsx or .xlsm is read with its first sheet's values, any other
        /// file as text, one row a line, its cells split at Delimiter (a tab when none is given).
        /// </summary>
        public Workbook Open(string Filename, object UpdateLinks = null, object ReadOnly = null, object Format = null, object Password = null,
            object WriteResPassword = null, object IgnoreReadOnlyRecommended = null, object Origin = null, object Delimiter = null,
            object Editable = null, object Notify = null, object Converter = null, object AddToMru = null, object Local = null,
            object CorruptLoad = null)
        {
            Workbook workbook = Add();
            Range cells = workbook.Worksheets[1].Cells;
            string extension = System.IO.Path.GetExtension(Filename).ToLowerInvariant();
            if (extension == ".xlsx" || extension == ".xlsm")
            {
                using (var file = new ClosedXML.Excel.XLWorkbook(Filename))
                    foreach (var cell in file.Worksheet(1).CellsUsed())
                        cells[cell.Address.RowNumber, cell.Address.ColumnNumber].Value = cell.Value.ToString();
                return workbook;
            }
            string separator = Delimiter as string;
            string[] lines = System.IO.File.ReadAllLines(Filename);
            for (int row = 0; row < lines.Length; row++)
            {
                string[] values = lines[row].Split(new[] { string.IsNullOrEmpty(separator) ? "\t" : separator }, System.StringSplitOptions.None);
                for (int column = 0; column < values.Length; column++)
                    cells[row + 1, column + 1].Value = values[column];
            }
            return workbook;
        }

        internal void Remove(Workbook workbook)
        {
            items.Remove(workbook);
        }

        /// <summary>Closes every workbook, unsaved changes discarded.</summary>
        public void Close()
        {
            items.Clear();
        }
    }
}
