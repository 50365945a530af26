// Stand-in for DevExpress DevExpress.XtraEditors.ListBoxDrawItemEventHandler, written from this project's callers.
namespace DevExpress.XtraEditors
{
    public delegate void ListBoxDrawItemEventHandler(object sender, ListBoxDrawItemEventArgs e);
}
