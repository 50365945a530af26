// Stand-in for Microsoft.Office.Interop.Excel.Worksheet (Excel, COM), written from this project's callers.
namespace Microsoft.Office.Interop.Excel
{
    public class Worksheet
    {
        private readonly Application application;

        internal Worksheet(Application application)
        {
            this.application = application;
        }

        public Range Cells { get; } = new Range();

        /// <summary>The formats set on the cells (bold, centred, bordered), by row and column.</summary>
        internal System.Collections.Generic.Dictionary<(int, int), CellFormat> Formats => Cells.Formats;

        /// <summary>Set when the columns are fitted to their contents.</summary>
        internal bool FitColumns => Cells.FitColumns[0];

        /// <summary>The rectangle from the first cell to the last row and column that hold a value.</summary>
        public Range UsedRange => Cells.Area(1, 1, Cells.LastRow(), Cells.LastColumn(), RangeCount.Cells);

        /// <summary>The sheet's rows; Rows[n] is row n.</summary>
        public Range Rows => Cells.Area(1, 1, Cells.LastRow(), Cells.LastColumn(), RangeCount.Rows);

        /// <summary>The sheet's columns; Columns[n] is column n.</summary>
        public Range Columns => Cells.Area(1, 1, Cells.LastRow(), Cells.LastColumn(), RangeCount.Columns);

        /// <summary>Range[Cell1, Cell2]: the rectangle between two cells of the sheet.</summary>
        public Range Range => Cells;

        public void Activate()
        {
            application.ActiveSheet = this;
        }
    }
}
