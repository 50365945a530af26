// Stand-in for DevExpress DevExpress.XtraBars.ItemClickEventHandler, written from this project's callers.
namespace DevExpress.XtraBars
{
    public delegate void ItemClickEventHandler(object sender, ItemClickEventArgs e);
}
