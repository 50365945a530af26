// Stand-in for DevExpress DevExpress.XtraEditors.ImageAlignToText, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum ImageAlignToText { None, LeftCenter, TopLeft, TopCenter, BottomLeft, BottomCenter }
}
