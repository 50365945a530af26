// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonBarManager, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    /// <summary>The bar manager inside a ribbon; it is the sender of the ribbon's ItemClick, with the clicked link in PressedLink.</summary>
    public class RibbonBarManager : BarManager
    {
        internal RibbonBarManager(RibbonControl ribbon) { Ribbon = ribbon; }

        public RibbonControl Ribbon { get; private set; }

        public BarItemLink PressedLink { get; internal set; }
    }
}
