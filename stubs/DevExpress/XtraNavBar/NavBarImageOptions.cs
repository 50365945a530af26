// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarImageOptions (ImageOptions of navigation bar items and groups), written from this project's callers.
namespace DevExpress.XtraNavBar
{
    public class NavBarImageOptions
    {
        public int LargeImageIndex { get; set; } = -1;
        public int SmallImageIndex { get; set; } = -1;
    }
}
