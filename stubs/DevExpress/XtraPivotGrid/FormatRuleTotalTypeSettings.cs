// Stand-in for DevExpress DevExpress.XtraPivotGrid.FormatRuleTotalTypeSettings, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    /// <summary>Which cells (data, totals, grand totals) a pivot format rule applies to.</summary>
    public class FormatRuleTotalTypeSettings
    {
        public bool ApplyToCell { get; set; } = true;
        public bool ApplyToTotalCell { get; set; }
        public bool ApplyToGrandTotalCell { get; set; }
    }
}
