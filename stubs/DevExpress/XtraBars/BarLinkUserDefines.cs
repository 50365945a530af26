// Stand-in for DevExpress DevExpress.XtraBars.BarLinkUserDefines, written from this project's callers.
namespace DevExpress.XtraBars
{
    public enum BarLinkUserDefines { None = 0, Caption = 1, Glyph = 2, PaintStyle = 4, Width = 8 }
}
