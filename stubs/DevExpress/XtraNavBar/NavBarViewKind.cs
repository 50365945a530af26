// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarViewKind, written from this project's callers.
namespace DevExpress.XtraNavBar
{
    public enum NavBarViewKind { Default, NavigationPane }
}
