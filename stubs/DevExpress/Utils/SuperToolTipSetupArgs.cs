// Stand-in for DevExpress DevExpress.Utils.SuperToolTipSetupArgs, written from this project's callers.
namespace DevExpress.Utils
{
    /// <summary>A title, contents and footer from which SuperToolTip.Setup builds the tooltip's items.</summary>
    public class SuperToolTipSetupArgs
    {
        public ToolTipItemText Title { get; } = new ToolTipItemText();
        public ToolTipItemText Contents { get; } = new ToolTipItemText();
        public ToolTipItemText Footer { get; } = new ToolTipItemText();
        public bool ShowFooterSeparator { get; set; }
    }
}
