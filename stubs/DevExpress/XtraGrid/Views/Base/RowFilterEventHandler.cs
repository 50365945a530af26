// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.RowFilterEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void RowFilterEventHandler(object sender, RowFilterEventArgs e);
}
