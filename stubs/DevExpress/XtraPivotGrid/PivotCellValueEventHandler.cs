// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCellValueEventHandler, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public delegate void PivotCellValueEventHandler(object sender, PivotCellValueEventArgs e);
}
