// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridOptionsChartDataSource, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridOptionsChartDataSource
    {
        public bool ProvideColumnGrandTotals { get; set; }
        public bool ProvideRowGrandTotals { get; set; }
        public bool ProvideDataByColumns { get; set; } = true;
        public bool SelectionOnly { get; set; } = true;
        public PivotChartFieldValuesProvideMode FieldValuesProvideMode { get; set; }

    }
}
