// Stand-in for DevExpress DevExpress.Utils.ToolTipAnchor, written from this project's callers.
namespace DevExpress.Utils
{
    public enum ToolTipAnchor { Default, BottomLeft, Cursor, Object }
}
