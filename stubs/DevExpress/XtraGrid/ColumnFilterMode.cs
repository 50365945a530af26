// Stand-in for DevExpress DevExpress.XtraGrid.ColumnFilterMode, written from this project's callers.
namespace DevExpress.XtraGrid
{
    public enum ColumnFilterMode { Value, DisplayText }
}
