// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridFieldSortBySummaryInfo, written from this project's callers.
// the fields' summary as the designers name it (DevExpress.Data.PivotGrid)
using PivotSummaryType = DevExpress.Data.PivotGrid.PivotSummaryType;

namespace DevExpress.XtraPivotGrid
{
    public class PivotGridFieldSortBySummaryInfo
    {
        public PivotGridField Field { get; set; }
        public string FieldName { get; set; }
        public PivotSummaryType SummaryType { get; set; }
    }
}
