// Stand-in for DevExpress DevExpress.XtraGrid.Columns.OptionsColumnFilter, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumnFilter
    {
        public AutoFilterCondition AutoFilterCondition { get; set; }
        public bool AllowFilter { get; set; } = true;
        public bool AllowAutoFilter { get; set; } = true;
        public bool ImmediateUpdatePopupDateFilterOnDateChange { get; set; }
        public bool ImmediateUpdatePopupDateFilterOnCheck { get; set; }
        public bool ImmediateUpdateAutoFilter { get; set; } = true;
        public bool FilterBySortField { get; set; }
        public bool AllowFilterModeChanging { get; set; }

    }
}
