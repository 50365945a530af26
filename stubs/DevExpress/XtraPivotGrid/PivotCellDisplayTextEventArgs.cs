// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCellDisplayTextEventArgs, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    /// <summary>Lets a handler replace the text of a pivot cell.</summary>
    public class PivotCellDisplayTextEventArgs : PivotCellEventArgs
    {
        internal PivotCellDisplayTextEventArgs(PivotGridControl.Cell cell, string text) : base(cell) { DisplayText = text; }
        public string DisplayText { get; set; }
    }
}
