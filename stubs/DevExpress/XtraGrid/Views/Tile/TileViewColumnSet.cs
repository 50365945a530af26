// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewColumnSet, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewColumnSet
    {
        public DevExpress.XtraGrid.Columns.GridColumn GroupColumn { get; set; }
    }
}
