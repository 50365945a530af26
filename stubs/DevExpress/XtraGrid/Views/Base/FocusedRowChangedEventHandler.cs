// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void FocusedRowChangedEventHandler(object sender, FocusedRowChangedEventArgs e);
}
