// Stand-in for DevExpress DevExpress.XtraBars.BarItemLinkAlignment, written from this project's callers.
namespace DevExpress.XtraBars
{
    public enum BarItemLinkAlignment { Default, Left, Right }
}
