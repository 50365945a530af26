// Stand-in for DevExpress DevExpress.Data.PivotGrid.PivotSummaryDisplayType, written from this project's callers.
namespace DevExpress.Data.PivotGrid
{
    public enum PivotSummaryDisplayType { Default, Index }
}
