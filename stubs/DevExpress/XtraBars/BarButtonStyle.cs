// Stand-in for DevExpress DevExpress.XtraBars.BarButtonStyle, written from this project's callers.
namespace DevExpress.XtraBars
{
    public enum BarButtonStyle { Default, Check, DropDown }
}
