// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsDetail, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsDetail
    {
        public DetailMode DetailMode { get; set; }
    }
}
