// Stand-in for Microsoft.Office.Interop.Excel.Range (Excel, COM), written from this project's callers.
// The sheet's Cells range keeps the values by row and column; Cells[row, column] is one cell of it. A range is a
// rectangle of the sheet's cells; the formats set on them are kept with the values, for Workbook.SaveAs to write.
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Interop.Excel
{
    public class Range
    {
        private readonly Dictionary<(int, int), object> values;
        private readonly int row, column;
        private readonly int lastRow, lastColumn;
        private readonly RangeCount count;

        internal Range()
        {
            values = new Dictionary<(int, int), object>();
            Formats = new Dictionary<(int, int), CellFormat>();
            FitColumns = new bool[1];
        }

        private Range(Range sheet, int row, int column, int lastRow, int lastColumn, RangeCount count)
        {
            values = sheet.values;
            Formats = sheet.Formats;
            FitColumns = sheet.FitColumns;
            this.row = row;
            this.column = column;
            this.lastRow = lastRow;
            this.lastColumn = lastColumn;
            this.count = count;
        }

        /// <summary>The formats of the sheet's cells, shared by all its ranges.</summary>
        internal Dictionary<(int, int), CellFormat> Formats { get; }

        /// <summary>Whether the sheet's columns are fitted to their contents, shared by all its ranges.</summary>
        internal bool[] FitColumns { get; }

        internal IEnumerable<KeyValuePair<(int, int), object>> CellValues() => values;

        internal int LastRow() => values.Count == 0 ? 0 : values.Keys.Max(k => k.Item1);

        internal int LastColumn() => values.Count == 0 ? 0 : values.Keys.Max(k => k.Item2);

        internal Range Area(int firstRow, int firstColumn, int lastRow, int lastColumn, RangeCount count) =>
            new Range(this, firstRow, firstColumn, lastRow, lastColumn, count);

        private IEnumerable<(int, int)> AreaCells()
        {
            for (int r = row; r <= lastRow; r++)
                for (int c = column; c <= lastColumn; c++)
                    yield return (r, c);
        }

        internal void SetFormat(System.Action<CellFormat> change)
        {
            foreach (var cell in AreaCells())
            {
                if (!Formats.TryGetValue(cell, out CellFormat format))
                    Formats[cell] = format = new CellFormat();
                change(format);
            }
        }

        public Range Cells => this;

        public Range Rows => Area(row, column, lastRow, lastColumn, RangeCount.Rows);

        public Range Columns => Area(row, column, lastRow, lastColumn, RangeCount.Columns);

        /// <summary>The rows, the columns or the cells of the range, as it was reached.</summary>
        public int Count => count == RangeCount.Rows ? lastRow - row + 1 : count == RangeCount.Columns ? lastColumn - column + 1
            : (lastRow - row + 1) * (lastColumn - column + 1);

        /// <summary>Row Index of the rows, column Index of the columns; numbered from 1.</summary>
        public Range this[object Index] => count == RangeCount.Columns
            ? Area(row, column + System.Convert.ToInt32(Index) - 1, lastRow, column + System.Convert.ToInt32(Index) - 1, RangeCount.Cells)
            : Area(row + System.Convert.ToInt32(Index) - 1, column, row + System.Convert.ToInt32(Index) - 1, lastColumn, RangeCount.Cells);

        public Borders Borders => new Borders(this);

        public Font Font => new Font(this);

        /// <summary>Any alignment set centres the cells (the windows set only xlHAlignCenter).</summary>
        public object HorizontalAlignment
        {
            set => SetFormat(format => format.Centered = value != null);
        }

        /// <summary>Fits the sheet's columns to their contents when it is saved.</summary>
        public object AutoFit()
        {
            FitColumns[0] = true;
            return true;
        }

        /// <summary>Rows and columns are numbered from 1.</summary>
        /// <summary>Two cells instead (Worksheet.Range[Cell1, Cell2]) give the rectangle between them.</summary>
        public Range this[object RowIndex, object ColumnIndex] => RowIndex is Range first && ColumnIndex is Range last
            ? Area(first.row, first.column, last.row, last.column, RangeCount.Cells)
            : Area(System.Convert.ToInt32(RowIndex), System.Convert.ToInt32(ColumnIndex), System.Convert.ToInt32(RowIndex), System.Convert.ToInt32(ColumnIndex), RangeCount.Cells);

        public object Value
        {
            get => values.TryGetValue((row, column), out var value) ? value : null;
            set => values[(row, column)] = value;
        }

        /// <summary>The cell's value as stored, without Excel's currency and date conversion.</summary>
        public object Value2
        {
            get => Value;
            set => Value = value;
        }
    }

    /// <summary>What a range's Count counts: as reached through Rows, Columns, or its cells.</summary>
    internal enum RangeCount { Cells, Rows, Columns }

    /// <summary>The formats set on one cell.</summary>
    internal class CellFormat
    {
        public bool Bold, Centered, Bordered;
    }
}
