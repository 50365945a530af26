// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridOptionsView, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    /// <summary>Which totals a pivot grid shows.</summary>
    public class PivotGridOptionsView
    {
        public bool ShowColumnTotals { get; set; } = true;
        public bool ShowRowTotals { get; set; } = true;
        public bool ShowColumnGrandTotals { get; set; } = true;
        public bool ShowRowGrandTotals { get; set; } = true;
        public bool ShowTotalsForSingleValues { get; set; }
        public bool ShowGrandTotalsForSingleValues { get; set; }
        public bool ShowFilterHeaders { get; set; } = true;
        public bool ShowRowHeaders { get; set; } = true;
        public bool ShowColumnHeaders { get; set; } = true;
        public bool ShowDataHeaders { get; set; } = true;
        public bool ShowRowGrandTotalHeader { get; set; } = true;
        public bool ShowColumnGrandTotalHeader { get; set; } = true;

    }
}
