// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridCells, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridCells
    {
        readonly PivotGridControl owner;
        internal PivotGridCells(PivotGridControl owner) { this.owner = owner; }

        /// <summary>The focused cell, or null.</summary>
        public PivotCellEventArgs GetFocusedCellInfo()
        {
            var c = owner.FocusedCell();
            return c == null ? null : new PivotCellEventArgs(c);
        }

        /// <summary>The column and row of the focused cell.</summary>
        public System.Drawing.Point FocusedCell
        {
            get { var c = owner.FocusedCell(); return c == null ? new System.Drawing.Point(-1, -1) : new System.Drawing.Point(c.ColumnIndex, c.RowIndex); }
        }

    }
}
