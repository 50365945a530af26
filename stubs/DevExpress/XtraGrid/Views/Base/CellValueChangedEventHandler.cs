// Stand-in for DevExpress DevExpress.XtraGrid.Views.Base.CellValueChangedEventHandler, written from this project's callers.
namespace DevExpress.XtraGrid.Views.Base
{
    public delegate void CellValueChangedEventHandler(object sender, CellValueChangedEventArgs e);
}
