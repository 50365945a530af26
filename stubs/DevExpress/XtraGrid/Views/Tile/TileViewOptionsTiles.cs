// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewOptionsTiles, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewOptionsTiles
    {
        public bool AllowItemHover { get; set; }
        public int IndentBetweenGroups { get; set; }
        public int IndentBetweenItems { get; set; }
        public TileViewLayoutMode LayoutMode { get; set; }
        public System.Windows.Forms.Padding Padding { get; set; }
        public int RowCount { get; set; }
        public DevExpress.Utils.VertAlignment VerticalContentAlignment { get; set; }
    }
}
