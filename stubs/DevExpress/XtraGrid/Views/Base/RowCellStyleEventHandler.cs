// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.RowCellStyleEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void RowCellStyleEventHandler(object sender, RowCellStyleEventArgs e);
}
