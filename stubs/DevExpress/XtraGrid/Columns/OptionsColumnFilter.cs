// Stand-in for DevExpress DevExpress.XtraGrid.Columns.OptionsColumnFilter, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumnFilter
    {
        public AutoFilterCondition AutoFilterCondition { get; set; }
        public bool AllowFilter { get; set; } = true;
        public bool AllowAutoFilter { get; set; } = true;
        public DevExpress.Utils.DefaultBoolean ImmediateUpdatePopupDateFilterOnDateChange { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public DevExpress.Utils.DefaultBoolean ImmediateUpdatePopupDateFilterOnCheck { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public bool ImmediateUpdateAutoFilter { get; set; } = true;
        public DevExpress.Utils.DefaultBoolean FilterBySortField { get; set; } = DevExpress.Utils.DefaultBoolean.Default;
        public DevExpress.Utils.DefaultBoolean AllowFilterModeChanging { get; set; } = DevExpress.Utils.DefaultBoolean.Default;

    }
}
