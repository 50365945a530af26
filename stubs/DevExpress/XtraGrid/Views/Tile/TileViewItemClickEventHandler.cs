// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewItemClickEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public delegate void TileViewItemClickEventHandler(object sender, TileViewItemClickEventArgs e);
}
