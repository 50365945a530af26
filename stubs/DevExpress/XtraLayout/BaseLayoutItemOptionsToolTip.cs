// Stand-in for DevExpress DevExpress.XtraLayout.BaseLayoutItemOptionsToolTip, written from this project's callers.
namespace DevExpress.XtraLayout
{
    /// <summary>The texts of a layout item's tool tip and of its caption icon's tool tip.</summary>
    public class BaseLayoutItemOptionsToolTip
    {
        public string ToolTip { get; set; } = "";
        public string ToolTipTitle { get; set; } = "";
        public string IconToolTip { get; set; } = "";
        public string IconToolTipTitle { get; set; } = "";
    }
}
