// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.DetailMode, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public enum DetailMode { Default, Classic, Embedded }
}
