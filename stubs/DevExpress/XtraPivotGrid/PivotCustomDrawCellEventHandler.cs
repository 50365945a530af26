// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCustomDrawCellEventHandler, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public delegate void PivotCustomDrawCellEventHandler(object sender, PivotCustomDrawCellEventArgs e);
}
