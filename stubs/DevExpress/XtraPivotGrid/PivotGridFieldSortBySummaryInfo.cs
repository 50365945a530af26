// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridFieldSortBySummaryInfo, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridFieldSortBySummaryInfo
    {
        public PivotGridField Field { get; set; }
        public string FieldName { get; set; }
        public DevExpress.Data.PivotGrid.PivotSummaryType SummaryType { get; set; }
    }
}
