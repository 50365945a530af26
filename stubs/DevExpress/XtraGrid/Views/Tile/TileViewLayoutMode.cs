// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewLayoutMode, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public enum TileViewLayoutMode { Default, List }
}
