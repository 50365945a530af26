// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileItemImageOptions, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileItemImageOptions
    {
        public DevExpress.XtraEditors.TileItemContentAlignment ImageAlignment { get; set; }
        public DevExpress.XtraEditors.TileItemImageScaleMode ImageScaleMode { get; set; }
        public System.Drawing.Image Image { get; set; }
    }
}
