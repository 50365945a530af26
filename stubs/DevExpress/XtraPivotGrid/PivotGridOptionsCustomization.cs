// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridOptionsCustomization, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridOptionsCustomization
    {
        public bool AllowCustomizationForm { get; set; } = true;
        public bool AllowDrag { get; set; } = true;
        public bool AllowDragInCustomizationForm { get; set; } = true;
        public bool AllowEdit { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowGroup { get; set; } = true;
        public bool AllowSort { get; set; } = true;
    }
}
