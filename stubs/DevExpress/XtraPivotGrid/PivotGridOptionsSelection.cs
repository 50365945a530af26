// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridOptionsSelection, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridOptionsSelection
    {
        public bool EnableAppearanceFocusedCell { get; set; } = true;
        public int MaxHeight { get; set; }
        public bool MultiSelect { get; set; } = true;

    }
}
