// Stand-in for DevExpress DevExpress.XtraEditors.TileItemContentAlignment, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum TileItemContentAlignment { Default, TopLeft, TopCenter, MiddleLeft, MiddleCenter, MiddleRight, BottomLeft, BottomCenter, Manual }
}
