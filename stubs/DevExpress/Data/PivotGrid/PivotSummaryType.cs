// Stand-in for DevExpress DevExpress.Data.PivotGrid.PivotSummaryType, written from this project's callers.
namespace DevExpress.Data.PivotGrid
{
    public enum PivotSummaryType { Count, Sum, Min, Max, Average }
}
