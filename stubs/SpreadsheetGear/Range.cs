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

        public IRange this[int row1, int column1, int row2, int column2]
        {
            get { return new Range(sheet, top + row1, left + column1, top + row2, left + column2); }
        }

        public IRange Columns => this;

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

        private (int, int, int, int) Key => (top, left, bottom, right);

        public IFont Font => new Font(this);

        public IRange EntireColumn => new Range(sheet, 1, left, 1048576, right);

        public string NumberFormat
        {
            get => sheet.Formats.TryGetValue(Key, out var format) ? format : "General";
            set => sheet.Formats[Key] = value;
        }

        internal bool Bold
        {
            get => sheet.Bold.Contains(Key);
            set { if (value) sheet.Bold.Add(Key); else sheet.Bold.Remove(Key); }
        }

        internal double FontSize
        {
            get => sheet.FontSizes.TryGetValue(Key, out var size) ? size : 11;
            set => sheet.FontSizes[Key] = value;
        }

        public IInterior Interior => new Interior(this);

        internal System.Drawing.Color Fill
        {
            get => sheet.Fills.TryGetValue(Key, out var color) ? color : System.Drawing.Color.Empty;
            set => sheet.Fills[Key] = value;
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
