// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.ViewFilter, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class ViewFilter
    {
        readonly DevExpress.XtraGrid.Views.Base.ColumnView view;
        internal ViewFilter(DevExpress.XtraGrid.Views.Base.ColumnView view) { this.view = view; }
        public void Clear() { view.ActiveFilterString = ""; }
        public bool IsEmpty { get { return string.IsNullOrEmpty(view.ActiveFilterString); } }
    }
}
