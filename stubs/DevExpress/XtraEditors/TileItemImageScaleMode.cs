// Stand-in for DevExpress DevExpress.XtraEditors.TileItemImageScaleMode, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum TileItemImageScaleMode { Default, Squeeze, Stretch, ZoomInside, StretchVertical }
}
