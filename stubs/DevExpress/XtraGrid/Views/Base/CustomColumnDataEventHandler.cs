// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.CustomColumnDataEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void CustomColumnDataEventHandler(object sender, CustomColumnDataEventArgs e);
}
