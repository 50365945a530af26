// Stand-in for DevExpress DevExpress.XtraTab.TabPageChangingEventHandler, written from this project's callers.
namespace DevExpress.XtraTab
{
    public delegate void TabPageChangingEventHandler(object sender, TabPageChangingEventArgs e);
}
