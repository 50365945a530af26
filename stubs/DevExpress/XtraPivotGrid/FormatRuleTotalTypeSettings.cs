// Stand-in for DevExpress DevExpress.XtraPivotGrid.FormatRuleTotalTypeSettings, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    /// <summary>Which cells (data, totals, grand totals) a pivot format rule applies to.</summary>
    public class FormatRuleTotalTypeSettings
    {
        internal bool ApplyToCell { get; set; } = true;
        internal bool ApplyToTotalCell { get; set; }
        internal bool ApplyToGrandTotalCell { get; set; }
    }
}
