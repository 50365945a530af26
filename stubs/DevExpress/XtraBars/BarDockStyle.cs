// Stand-in for DevExpress DevExpress.XtraBars.BarDockStyle, written from this project's callers.
namespace DevExpress.XtraBars
{
    public enum BarDockStyle { None, Left, Top, Right, Bottom, Standalone }
}
