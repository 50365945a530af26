// Stand-in for DevExpress DevExpress.XtraTreeList.FocusedNodeChangedEventHandler, written from this project's callers.
namespace DevExpress.XtraTreeList
{
    public delegate void FocusedNodeChangedEventHandler(object sender, FocusedNodeChangedEventArgs e);
}
