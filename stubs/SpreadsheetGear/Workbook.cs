// Stand-in for the SpreadsheetGear workbook, written from this project's callers: the sheets live in
// memory and are saved (as xlsx, whatever the file name's extension) and opened through ClosedXML.
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ClosedXML.Excel;

namespace SpreadsheetGear
{
    internal sealed class Workbook : IWorkbook, IWorksheets
    {
        private readonly List<Worksheet> sheets = new List<Worksheet>();

        public Workbook(bool withSheet = true)
        {
            if (withSheet) Add();
        }

        public IWorksheets Worksheets => this;
        public int Count => sheets.Count;
        public IWorksheet this[int index] => sheets[index];
        public IWorksheet this[string name] => sheets.FirstOrDefault(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase));

        public IWorksheet Add()
        {
            var sheet = new Worksheet { Name = "Hoja" + (sheets.Count + 1) };
            sheets.Add(sheet);
            return sheet;
        }

        public void SaveAs(string fileName, FileFormat fileFormat)
        {
            using (var book = new XLWorkbook())
            {
                foreach (var sheet in sheets)
                {
                    var target = book.Worksheets.Add(sheet.Name);
                    foreach (var cell in sheet.Values)
                        target.Cell(cell.Key.Row, cell.Key.Column).Value = XLCellValue.FromObject(cell.Value);
                    foreach (var range in sheet.Bold)
                        target.Range(range.Item1, range.Item2, range.Item3, range.Item4).Style.Font.Bold = true;
                    foreach (var format in sheet.Formats)
                        target.Range(format.Key.Item1, format.Key.Item2, format.Key.Item3, format.Key.Item4).Style.NumberFormat.Format = format.Value;
                    foreach (var size in sheet.FontSizes)
                        target.Range(size.Key.Item1, size.Key.Item2, size.Key.Item3, size.Key.Item4).Style.Font.FontSize = size.Value;
                    foreach (var fill in sheet.Fills)
                        target.Range(fill.Key.Item1, fill.Key.Item2, fill.Key.Item3, fill.Key.Item4).Style.Fill.BackgroundColor = XLColor.FromColor(fill.Value);
                    foreach (var column in sheet.AutoFitColumns)
                        target.Column(column).AdjustToContents();
                }
                using (var stream = System.IO.File.Create(fileName))
                    book.SaveAs(stream);
            }
        }

        public void Close()
        {
            sheets.Clear();
        }

        public DataSet GetDataSet(Data.GetDataFlags flags)
        {
            var result = new DataSet();
            foreach (var sheet in sheets)
            {
                var table = result.Tables.Add(sheet.Name);
                if (sheet.Values.Count == 0) continue;
                int lastRow = sheet.Values.Keys.Max(k => k.Row), lastColumn = sheet.Values.Keys.Max(k => k.Column);
                bool text = (flags & (Data.GetDataFlags.FormattedText | Data.GetDataFlags.NoColumnTypes)) != 0;
                for (int c = 1; c <= lastColumn; c++)
                {
                    var name = Convert.ToString(sheet.Get(1, c));
                    if (string.IsNullOrEmpty(name) || table.Columns.Contains(name)) name = "Column" + c;
                    table.Columns.Add(name, text ? typeof(string) : typeof(object));
                }
                for (int r = 2; r <= lastRow; r++)
                {
                    var row = table.NewRow();
                    for (int c = 1; c <= lastColumn; c++)
                    {
                        var value = sheet.Get(r, c);
                        row[c - 1] = value == null ? (object)DBNull.Value : text ? Convert.ToString(value) : value;
                    }
                    table.Rows.Add(row);
                }
            }
            return result;
        }

        public static Workbook Open(string fileName)
        {
            var result = new Workbook(false);
            using (var book = new XLWorkbook(fileName))
            {
                foreach (var source in book.Worksheets)
                {
                    var sheet = (Worksheet)result.Add();
                    sheet.Name = source.Name;
                    foreach (var cell in source.CellsUsed())
                        sheet.Set(cell.Address.RowNumber, cell.Address.ColumnNumber, cell.IsEmpty() ? null : (object)cell.GetFormattedString());
                }
            }
            return result;
        }
    }
}
