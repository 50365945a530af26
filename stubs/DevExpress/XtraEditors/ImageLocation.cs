// Stand-in for DevExpress DevExpress.XtraEditors.ImageLocation, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum ImageLocation { Default, TopCenter, TopLeft, MiddleCenter, MiddleLeft, MiddleRight, BottomCenter, BottomLeft }
}
