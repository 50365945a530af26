// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.RowStyleEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public delegate void RowStyleEventHandler(object sender, RowStyleEventArgs e);
}
