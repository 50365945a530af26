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
    }
}
