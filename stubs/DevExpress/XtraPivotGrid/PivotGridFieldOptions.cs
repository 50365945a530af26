// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridFieldOptions, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridFieldOptions
    {
        public bool AllowEdit { get; set; } = true;
        public bool ReadOnly { get; set; }
    }
}
