// Stand-in for DevExpress DevExpress.XtraPivotGrid.PivotGridOptionsOLAP, written from this project's callers.
namespace DevExpress.XtraPivotGrid
{
    public class PivotGridOptionsOLAP
    {
        public bool SortByCustomFieldValueDisplayText { get; set; }
    }
}
