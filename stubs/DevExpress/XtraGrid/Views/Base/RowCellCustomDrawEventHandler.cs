// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void RowCellCustomDrawEventHandler(object sender, RowCellCustomDrawEventArgs e);
}
