// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewItemCustomizeEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewItemCustomizeEventArgs : EventArgs
    {
        public TileViewItemCustomizeEventArgs(TileViewItem item) { Item = item; RowHandle = item.RowHandle; }
        public TileViewItem Item { get; private set; }
        public int RowHandle { get; private set; }
    }
}
