// Stand-in for Microsoft.Office.Interop.Excel.Range (Excel, COM), written from this project's callers.
// The sheet's Cells range keeps the values by row and column; Cells[row, column] is one cell of it.
using System.Collections.Generic;

namespace Microsoft.Office.Interop.Excel
{
    public class Range
    {
        private readonly Dictionary<(int, int), object> values;
        private readonly int row, column;

        internal Range()
        {
            values = new Dictionary<(int, int), object>();
        }

        private Range(Dictionary<(int, int), object> values, int row, int column)
        {
            this.values = values;
            this.row = row;
            this.column = column;
        }

        /// <summary>Rows and columns are numbered from 1.</summary>
        public Range this[object RowIndex, object ColumnIndex] =>
            new Range(values, System.Convert.ToInt32(RowIndex), System.Convert.ToInt32(ColumnIndex));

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
}
