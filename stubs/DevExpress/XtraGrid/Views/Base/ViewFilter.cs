// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.ViewFilter, written from this project's callers.
using System.Collections.Generic;
using DevExpress.XtraGrid.Columns;

namespace DevExpress.XtraGrid.Views.Base
{
    /// <summary>The per-column filters of a view; together (AND) they make its ActiveFilterString.</summary>
    public class ViewFilter
    {
        readonly ColumnView view;
        readonly Dictionary<GridColumn, string> filters = new Dictionary<GridColumn, string>();

        internal ViewFilter(ColumnView view) { this.view = view; }

        public void Add(GridColumn column, ColumnFilterInfo filter)
        {
            if (column == null) return;
            filters[column] = filter == null ? null : filter.FilterString;
            Apply();
        }

        public void Remove(GridColumn column)
        {
            if (column != null && filters.Remove(column)) Apply();
        }

        public void Clear()
        {
            filters.Clear();
            view.ActiveFilterString = "";
        }

        public bool IsEmpty { get { return string.IsNullOrEmpty(view.ActiveFilterString); } }

        void Apply()
        {
            var parts = new List<string>();
            foreach (var f in filters.Values) if (!string.IsNullOrEmpty(f)) parts.Add("(" + f + ")");
            view.ActiveFilterString = string.Join(" AND ", parts);
        }
    }
}
