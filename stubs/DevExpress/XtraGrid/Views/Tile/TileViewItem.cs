// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewItem, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewItem
    {
        internal TileViewItem(int rowHandle) { RowHandle = rowHandle; }
        public int RowHandle { get; private set; }
        public bool Checked { get; set; }
    }
}
