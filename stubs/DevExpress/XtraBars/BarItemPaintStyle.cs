// Stand-in for DevExpress DevExpress.XtraBars.BarItemPaintStyle, written from this project's callers.
namespace DevExpress.XtraBars
{
    public enum BarItemPaintStyle { Standard, Caption, CaptionGlyph, ImageTextInMenu }
}
