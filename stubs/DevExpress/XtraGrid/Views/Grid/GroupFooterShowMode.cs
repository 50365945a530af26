// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.GroupFooterShowMode, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public enum GroupFooterShowMode { Hidden, VisibleAlways }
}
