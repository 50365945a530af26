// Stand-in for DevExpress DevExpress.XtraBars.Navigation.TabNavigationPage, written from this project's callers.
namespace DevExpress.XtraBars.Navigation
{
    public class TabNavigationPage : NavigationPageBase
    {
    }
}
