// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.ScrollVisibility, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public enum ScrollVisibility { Never, Always, Auto }
}
