// Stand-in for DevExpress DevExpress.XtraGrid.GridGroupSummaryItem, written from this project's callers.
using DevExpress.Data;
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid
{
    /// <summary>A total per group of rows (the stand-in shows no groups, so it is kept only).</summary>
    public class GridGroupSummaryItem : GridSummaryItem
    {
        public GridGroupSummaryItem() { }
        public GridGroupSummaryItem(SummaryItemType summaryType, string fieldName, GridColumn showInGroupColumnFooter, string displayFormat)
            : base(summaryType, fieldName, displayFormat) { ShowInGroupColumnFooter = showInGroupColumnFooter; }

        public GridColumn ShowInGroupColumnFooter { get; set; }
    }
}
