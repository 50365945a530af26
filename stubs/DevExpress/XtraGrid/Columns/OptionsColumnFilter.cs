// Stand-in for DevExpress DevExpress.XtraGrid.Columns.OptionsColumnFilter, written from this project's callers.
namespace DevExpress.XtraGrid.Columns
{
    public class OptionsColumnFilter
    {
        public AutoFilterCondition AutoFilterCondition { get; set; }
        public bool AllowFilter { get; set; } = true;
        public bool AllowAutoFilter { get; set; } = true;
    }
}
