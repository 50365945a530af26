// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotArea, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public enum PivotArea { RowArea, ColumnArea, FilterArea, DataArea }
}
