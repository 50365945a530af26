// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridValueType, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public enum PivotGridValueType { Value, Total }
}
