// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonQuickAccessToolbar, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>The small toolbar above a ribbon's tabs.</summary>
    public class RibbonQuickAccessToolbar
    {
        readonly BarItemLinkCollection itemLinks = new BarItemLinkCollection();

        internal RibbonQuickAccessToolbar(RibbonControl ribbon) { itemLinks.Changed += (s, e) => ribbon.Build(); }

        public BarItemLinkCollection ItemLinks { get { return itemLinks; } }
        public bool ShowCustomizeItem { get; set; } = true;
    }
}
