// Stand-in for DevExpress DevExpress.XtraGrid.Views.Grid.RowCellStyleEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Grid
{
    public delegate void RowCellStyleEventHandler(object sender, RowCellStyleEventArgs e);
}
