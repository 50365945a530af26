// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonPageChangingEventHandler, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    public delegate void RibbonPageChangingEventHandler(object sender, RibbonPageChangingEventArgs e);
}
