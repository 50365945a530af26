// Stand-in for DevExpress DevExpress.XtraGrid.GridColumnSummaryItem, written from this project's callers.
using DevExpress.Data;

namespace DevExpress.XtraGrid
{
    /// <summary>A total shown in a column's footer.</summary>
    public class GridColumnSummaryItem : GridSummaryItem
    {
        public GridColumnSummaryItem() { }
        public GridColumnSummaryItem(SummaryItemType summaryType) { SummaryType = summaryType; }
        public GridColumnSummaryItem(SummaryItemType summaryType, string fieldName, string displayFormat) : base(summaryType, fieldName, displayFormat) { }
    }
}
