// Stand-in for DevExpress DevExpress.Utils.Win.IPopupControl, written from this project's callers.
namespace DevExpress.Utils.Win
{
    /// <summary>An editor with a drop-down window.</summary>
    public interface IPopupControl
    {
        System.Windows.Forms.Form PopupWindow { get; }
    }
}
