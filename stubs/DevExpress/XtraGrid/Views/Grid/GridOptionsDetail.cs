// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GridOptionsDetail, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public class GridOptionsDetail
    {
        public bool EnableMasterViewMode { get; set; } = true;
        public bool ShowDetailTabs { get; set; } = true;
        public bool AllowExpandEmptyDetails { get; set; }
        public bool SmartDetailExpand { get; set; } = true;
        public DetailMode DetailMode { get; set; }
    }
}
