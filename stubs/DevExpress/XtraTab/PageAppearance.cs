// Stand-in for DevExpress DevExpress.XtraTab.PageAppearance, written from this project's callers.
using DevExpress.Utils;

namespace DevExpress.XtraTab
{
    /// <summary>The colours of a tab page: its header and its client area.</summary>
    public class PageAppearance
    {
        public AppearanceObject Header { get; } = new AppearanceObject();
        public AppearanceObject PageClient { get; } = new AppearanceObject();
    }
}
