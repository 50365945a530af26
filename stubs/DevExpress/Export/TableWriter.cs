// Part of the DevExpress stand-in: writes a grid's shown columns and rows to a file. Spreadsheets
// (.xlsx and .xls alike) are written by ClosedXML in the xlsx format; other names get tab-separated text.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using ClosedXML.Excel;

namespace DevExpress.Export
{
    internal static class TableWriter
    {
        public static void Write(XtraGrid.Views.Grid.GridView view, string path, string format)
        {
            List<string> headers;
            List<object[]> rows;
            view.GetTable(out headers, out rows);
            Write(headers, rows, path, format);
        }

        public static void Write(List<string> headers, List<object[]> rows, string path, string format)
        {
            if (format == "xlsx" || format == "xls")
            {
                using (var book = new XLWorkbook())
                {
                    var sheet = book.Worksheets.Add("Sheet1");
                    for (int c = 0; c < headers.Count; c++)
                    {
                        sheet.Cell(1, c + 1).Value = headers[c];
                        sheet.Cell(1, c + 1).Style.Font.Bold = true;
                    }
                    for (int r = 0; r < rows.Count; r++)
                        for (int c = 0; c < rows[r].Length; c++)
                            sheet.Cell(r + 2, c + 1).Value = ToCell(rows[r][c]);
                    sheet.Columns().AdjustToContents();
                    using (var stream = File.Create(path)) book.SaveAs(stream);
                }
                return;
            }
            var sb = new StringBuilder();
            sb.AppendLine(string.Join("\t", headers));
            foreach (var row in rows)
            {
                var parts = new string[row.Length];
                for (int i = 0; i < row.Length; i++) parts[i] = Convert.ToString(row[i]);
                sb.AppendLine(string.Join("\t", parts));
            }
            File.WriteAllText(path, sb.ToString(), Encoding.UTF8);
        }

        static XLCellValue ToCell(object v)
        {
            if (v == null || v is DBNull) return Blank.Value;
            if (v is DateTime) return (DateTime)v;
            if (v is bool) return (bool)v;
            if (v is TimeSpan) return (TimeSpan)v;
            if (v is byte || v is short || v is int || v is long || v is float || v is double || v is decimal || v is sbyte || v is ushort || v is uint || v is ulong)
                return Convert.ToDouble(v);
            return Convert.ToString(v);
        }
    }
}
