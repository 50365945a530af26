// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCellDisplayTextEventHandler, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public delegate void PivotCellDisplayTextEventHandler(object sender, PivotCellDisplayTextEventArgs e);
}
