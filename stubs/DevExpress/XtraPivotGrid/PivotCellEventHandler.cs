// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCellEventHandler, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public delegate void PivotCellEventHandler(object sender, PivotCellEventArgs e);
}
