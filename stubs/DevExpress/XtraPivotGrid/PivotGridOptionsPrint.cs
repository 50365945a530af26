// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridOptionsPrint, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridOptionsPrint
    {
        public bool PrintColumnHeaders { get; set; } = true;
        public bool PrintDataHeaders { get; set; } = true;
        public bool PrintFilterHeaders { get; set; } = true;
        public bool PrintHorzLines { get; set; } = true;
        public bool PrintRowHeaders { get; set; } = true;
        public bool PrintUnusedFilterFields { get; set; } = true;
    }
}
