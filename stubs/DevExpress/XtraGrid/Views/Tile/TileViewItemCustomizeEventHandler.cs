// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewItemCustomizeEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public delegate void TileViewItemCustomizeEventHandler(object sender, TileViewItemCustomizeEventArgs e);
}
