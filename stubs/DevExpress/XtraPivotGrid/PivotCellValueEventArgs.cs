// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCellValueEventArgs, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    /// <summary>Lets a handler replace the computed value of a pivot cell.</summary>
    public class PivotCellValueEventArgs : PivotCellEventArgs
    {
        object value;
        internal PivotCellValueEventArgs(PivotGridControl.Cell cell) : base(cell) { value = cell.Value; }
        public new object Value { get { return value; } set { this.value = value; } }
    }
}
