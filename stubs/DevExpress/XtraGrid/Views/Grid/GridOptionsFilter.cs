// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsFilter, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsFilter
    {
        public bool AllowFilterEditor { get; set; } = true;
        public int MRUFilterListPopupCount { get; set; } = 5;
        public int MRUFilterListCount { get; set; } = 10;
        public int MRUColumnFilterListCount { get; set; } = 5;
        public bool AllowFilterIncrementalSearch { get; set; } = true;

    }
}
