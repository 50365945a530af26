// Stand-in for DevExpress DevExpress.XtraGrid.GridColumnSummaryItemCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraGrid
{
    public class GridColumnSummaryItemCollection : Collection<GridSummaryItem>
    {
        internal System.Action Changed;

        public void AddRange(GridSummaryItem[] items)
        {
            foreach (var i in items) Add(i);
        }

        public GridColumnSummaryItem Add()
        {
            var item = new GridColumnSummaryItem();
            Add(item);
            return item;
        }

        public GridColumnSummaryItem Add(DevExpress.Data.SummaryItemType summaryType, string fieldName, string displayFormat)
        {
            var item = new GridColumnSummaryItem(summaryType, fieldName, displayFormat);
            Add(item);
            return item;
        }

        protected override void InsertItem(int index, GridSummaryItem item) { base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }
    }
}
