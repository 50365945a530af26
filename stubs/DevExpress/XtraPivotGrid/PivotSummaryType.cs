// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotSummaryType, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public enum PivotSummaryType { Count, Sum, Min, Max, Average, Var, Varp, Custom }
}
