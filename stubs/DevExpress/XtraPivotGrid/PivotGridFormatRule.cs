// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridFormatRule, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    /// <summary>A conditional format of the cells of one data field (Measure).</summary>
    public class PivotGridFormatRule
    {
        public string Name { get; set; }
        public PivotGridField Measure { get; set; }
        public DevExpress.XtraEditors.FormatConditionRuleBase Rule { get; set; }
        public FormatRuleTotalTypeSettings Settings { get; set; } = new FormatRuleTotalTypeSettings();
    }
}
