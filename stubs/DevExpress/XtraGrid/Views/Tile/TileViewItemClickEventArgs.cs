// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewItemClickEventArgs, written from this project's callers.
using System;

namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewItemClickEventArgs : EventArgs
    {
        public TileViewItemClickEventArgs(TileViewItem item) { Item = item; }
        public TileViewItem Item { get; private set; }
    }
}
