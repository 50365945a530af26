// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewItemElement, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewItemElement
    {
        public TileItemAppearances Appearance { get; } = new TileItemAppearances();
        public DevExpress.XtraGrid.Columns.GridColumn Column { get; set; }
        public int ColumnIndex { get; set; }
        public int RowIndex { get; set; }
        public TileItemImageOptions ImageOptions { get; } = new TileItemImageOptions();
        public bool StretchVertical { get; set; }
        public string Text { get; set; }
        public DevExpress.XtraEditors.TileItemContentAlignment TextAlignment { get; set; }
        public System.Drawing.Point TextLocation { get; set; }
        public int Width { get; set; }
        public int Height { get; set; }
    }
}
