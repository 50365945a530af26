// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarLinkEventHandler, written from this project's callers.
namespace DevExpress.XtraNavBar
{
    public delegate void NavBarLinkEventHandler(object sender, NavBarLinkEventArgs e);
}
