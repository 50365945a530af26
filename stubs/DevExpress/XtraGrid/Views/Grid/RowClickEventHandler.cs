// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.RowClickEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public delegate void RowClickEventHandler(object sender, RowClickEventArgs e);
}
