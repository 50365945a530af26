// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotChartFieldValuesProvideMode, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public enum PivotChartFieldValuesProvideMode { Default, Value, DisplayText }
}
