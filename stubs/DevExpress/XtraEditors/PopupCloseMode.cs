// Stand-in for DevExpress DevExpress.XtraEditors.PopupCloseMode, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public enum PopupCloseMode { Normal, Cancel, Immediate, ButtonClick, CloseUpKey }
}
