// Stand-in for DevExpress DevExpress.XtraBars.Navigation.NavigationPage, written from this project's callers.
namespace DevExpress.XtraBars.Navigation
{
    public class NavigationPage : NavigationPageBase
    {
    }
}
