// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.ViewInfo.GridRowInfo, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid.ViewInfo
{
    public class GridRowInfo
    {
        public GridRowInfo(int rowHandle, System.Drawing.Rectangle bounds) { RowHandle = rowHandle; Bounds = bounds; }
        public int RowHandle { get; private set; }
        public System.Drawing.Rectangle Bounds { get; private set; }
    }
}
