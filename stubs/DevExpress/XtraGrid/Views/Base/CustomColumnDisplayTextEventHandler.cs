// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.CustomColumnDisplayTextEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void CustomColumnDisplayTextEventHandler(object sender, CustomColumnDisplayTextEventArgs e);
}
