// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.ShowButtonModeEnum, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public enum ShowButtonModeEnum { Default, ShowAlways }
}
