// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCustomDrawCellEventArgs, written from this project's callers.
using DevExpress.Utils;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>Lets a handler colour a pivot cell through Appearance.</summary>
    public class PivotCustomDrawCellEventArgs : PivotCellEventArgs
    {
        internal PivotCustomDrawCellEventArgs(PivotGridControl.Cell cell, AppearanceObject appearance) : base(cell) { Appearance = appearance; }
        public AppearanceObject Appearance { get; private set; }
        public bool Handled { get; set; }
    }
}
