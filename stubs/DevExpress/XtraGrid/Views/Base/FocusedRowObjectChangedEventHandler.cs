// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.FocusedRowObjectChangedEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void FocusedRowObjectChangedEventHandler(object sender, FocusedRowObjectChangedEventArgs e);
}
