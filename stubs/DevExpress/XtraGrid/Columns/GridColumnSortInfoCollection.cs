// Stand-in for DevExpress DevExpress.XtraGrid.Columns.GridColumnSortInfoCollection, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraGrid.Columns
{
    /// <summary>The columns a view sorts by, in order; a change sorts the shown rows again.</summary>
    public class GridColumnSortInfoCollection : Collection<GridColumnSortInfo>
    {
        internal System.Action Changed;

        internal void ClearAndAddRange(GridColumnSortInfo[] infos, int groupCount)
        {
            Items.Clear();
            foreach (var i in infos) Items.Add(i);
            Changed?.Invoke();
        }

        public GridColumnSortInfo Add(GridColumn column, DevExpress.Data.ColumnSortOrder sortOrder)
        {
            var i = new GridColumnSortInfo(column, sortOrder);
            Add(i);
            return i;
        }

        protected override void InsertItem(int index, GridColumnSortInfo item) { base.InsertItem(index, item); Changed?.Invoke(); }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Changed?.Invoke(); }
        protected override void ClearItems() { base.ClearItems(); Changed?.Invoke(); }

        public void AddRange(GridColumnSortInfo[] infos)
        {
            foreach (var i in infos) Items.Add(i);
            Changed?.Invoke();
        }

    }
}
