// Stand-in for DevExpress DevExpress.XtraBars.Navigation.NavigationPane, written from this project's callers.
namespace DevExpress.XtraBars.Navigation
{
    /// <summary>Pages chosen by buttons, like a TabPane.</summary>
    public class NavigationPane : TabPane
    {
    }
}
