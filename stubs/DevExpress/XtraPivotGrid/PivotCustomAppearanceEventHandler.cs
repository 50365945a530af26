// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotCustomAppearanceEventHandler, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public delegate void PivotCustomAppearanceEventHandler(object sender, PivotCustomAppearanceEventArgs e);
}
