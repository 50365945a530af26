// Stand-in for the SpreadsheetGear range, written from this project's callers: a rectangle of one sheet.
using System;
using System.Data;
using System.Text.RegularExpressions;

namespace SpreadsheetGear
{
    internal sealed class Range : IRange
    {
        private readonly Worksheet sheet;
        private readonly int top, left, bottom, right;

        internal Range(Worksheet sheet, int top, int left, int bottom, int right)
        {
            this.sheet = sheet;
            this.top = top; this.left = left; this.bottom = bottom; this.right = right;
        }

        public IRange this[string address]
        {
            get
            {
                var parts = address.Split(':');
                var (r1, c1) = Parse(parts[0]);
                var (r2, c2) = parts.Length > 1 ? Parse(parts[1]) : (r1, c1);
                return new Range(sheet, top + r1 - 1, left + c1 - 1, top + r2 - 1, left + c2 - 1);
            }
        }

        public IRange Columns => this;

        public IRange EntireColumn => new Range(sheet, 1, left, 1048576, right);

        private string numberFormat;
        public string NumberFormat
        {
            get => numberFormat;
            set { numberFormat = value; Style(s => s.NumberFormat.Format = value); }
        }

        public IFont Font => new RangeFont(this);

        public IInterior Interior => new RangeInterior(this);

        private void Style(Action<ClosedXML.Excel.IXLStyle> apply) => sheet.Styles.Add((top, left, bottom, right, apply));

        private sealed class RangeFont : IFont
        {
            private readonly Range range;
            private bool bold;
            private double size;
            internal RangeFont(Range range) { this.range = range; }
            public bool Bold { get => bold; set { bold = value; range.Style(s => s.Font.Bold = value); } }
            public double Size { get => size; set { size = value; range.Style(s => s.Font.FontSize = value); } }
        }

        private sealed class RangeInterior : IInterior
        {
            private readonly Range range;
            private System.Drawing.Color color;
            internal RangeInterior(Range range) { this.range = range; }
            public System.Drawing.Color Color
            {
                get => color;
                set { color = value; range.Style(s => s.Fill.BackgroundColor = ClosedXML.Excel.XLColor.FromColor(value)); }
            }
        }

        public object Value
        {
            get => sheet.Get(top, left);
            set => sheet.Set(top, left, value);
        }

        public void CopyFromDataTable(DataTable dataTable, Data.SetDataFlags flags)
        {
            bool allText = (flags & Data.SetDataFlags.AllText) != 0;
            int first = top;
            if ((flags & Data.SetDataFlags.NoColumnHeaders) == 0)
            {
                for (int c = 0; c < dataTable.Columns.Count; c++)
                    sheet.Set(top, left + c, dataTable.Columns[c].ColumnName);
                first++;
            }
            for (int r = 0; r < dataTable.Rows.Count; r++)
                for (int c = 0; c < dataTable.Columns.Count; c++)
                {
                    var value = dataTable.Rows[r][c];
                    sheet.Set(first + r, left + c, value == DBNull.Value ? null : allText ? Convert.ToString(value) : value);
                }
        }

        public void AutoFit()
        {
            for (int c = left; c <= right; c++) sheet.AutoFitColumns.Add(c);
        }

        private static (int Row, int Column) Parse(string cell)
        {
            var match = Regex.Match(cell.Trim().ToUpperInvariant(), "^([A-Z]+)([0-9]+)$");
            if (!match.Success) throw new ArgumentException("Dirección de celda no válida: " + cell);
            int column = 0;
            foreach (var letter in match.Groups[1].Value) column = column * 26 + (letter - 'A' + 1);
            return (int.Parse(match.Groups[2].Value), column);
        }
    }
}
