// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarHitInfo, written from this project's callers.
namespace DevExpress.XtraNavBar
{
    /// <summary>What lies under a point of a navigation bar.</summary>
    public class NavBarHitInfo
    {
        internal NavBarHitInfo(NavBarGroup group, NavBarItemLink link) { Group = group; Link = link; }
        public NavBarGroup Group { get; private set; }
        public NavBarItemLink Link { get; private set; }
    }
}
