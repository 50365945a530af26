// Stand-in for DevExpress DevExpress.XtraNavBar.NavPaneState, written from this project's callers.
namespace DevExpress.XtraNavBar
{
    public enum NavPaneState { Expanded, Collapsed }
}
