// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotSortOrder, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public enum PivotSortOrder { Ascending, Descending }
}
