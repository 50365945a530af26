// Stand-in for DevExpress DevExpress.XtraVerticalGrid.Rows.VGridRows, written from this project's callers.
using System.Collections.ObjectModel;

namespace DevExpress.XtraVerticalGrid.Rows
{
    public class VGridRows : Collection<BaseRow>
    {
        readonly VGridControl grid;
        internal VGridRows(VGridControl grid) { this.grid = grid; }

        public void AddRange(BaseRow[] rows)
        {
            foreach (var r in rows) Add(r);
        }

        protected override void InsertItem(int index, BaseRow item)
        {
            base.InsertItem(index, item);
            if (grid != null) { item.Grid = grid; grid.Build(); }
        }
    }
}
