// Stand-in for DevExpress DevExpress.XtraBars.BarItemVisibility, written from this project's callers.
namespace DevExpress.XtraBars
{
    public enum BarItemVisibility { Always, Never, OnlyInCustomizing }
}
