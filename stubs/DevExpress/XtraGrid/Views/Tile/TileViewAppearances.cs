// Stand-in for DevExpress DevExpress.XtraGrid.Views.Tile.TileViewAppearances, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Tile
{
    public class TileViewAppearances : DevExpress.XtraGrid.Views.Grid.GridViewAppearances
    {
        public DevExpress.Utils.AppearanceObject ItemFocused { get; } = new DevExpress.Utils.AppearanceObject();
        public DevExpress.Utils.AppearanceObject ItemHovered { get; } = new DevExpress.Utils.AppearanceObject();
    }
}
