// Stand-in for DevExpress DevExpress.XtraNavBar.NavBarGroupStyle, written from this project's callers.
namespace DevExpress.XtraNavBar
{
    public enum NavBarGroupStyle { Default, SmallIconsList }
}
