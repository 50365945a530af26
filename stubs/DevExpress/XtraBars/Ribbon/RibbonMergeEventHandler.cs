// Stand-in for DevExpress DevExpress.XtraBars.Ribbon.RibbonMergeEventHandler, written from this project's callers.
namespace DevExpress.XtraBars.Ribbon
{
    public delegate void RibbonMergeEventHandler(object sender, RibbonMergeEventArgs e);
}
