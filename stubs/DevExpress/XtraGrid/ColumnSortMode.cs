// Stand-in for DevExpress DevExpress.XtraGrid.ColumnSortMode, written from this project's callers.
namespace DevExpress.XtraGrid
{
    public enum ColumnSortMode { Default, Value, DisplayText, Custom }
}
