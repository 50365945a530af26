// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotFieldDisplayTextEventHandler, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public delegate void PivotFieldDisplayTextEventHandler(object sender, PivotFieldDisplayTextEventArgs e);
}
