// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCustomAppearanceEventArgs, written from this project's callers.
using DevExpress.Utils;

namespace DevExpress.XtraPivotGrid
{
    /// <summary>Lets a handler colour a pivot cell, reading the row and column field values behind it.</summary>
    public class PivotCustomAppearanceEventArgs : PivotCellEventArgs
    {
        internal PivotCustomAppearanceEventArgs(PivotGridControl.Cell cell, AppearanceObject appearance) : base(cell) { Appearance = appearance; }

        public AppearanceObject Appearance { get; private set; }
    }
}
