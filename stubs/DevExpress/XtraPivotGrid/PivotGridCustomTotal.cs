// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridCustomTotal, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    /// <summary>A custom total of a field (the stand-in computes none, so cells never carry one).</summary>
    public class PivotGridCustomTotal
    {
        public object Tag { get; set; }
        public PivotSummaryType SummaryType { get; set; }
    }
}
