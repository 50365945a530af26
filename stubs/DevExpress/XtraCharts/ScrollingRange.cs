// Stand-in for DevExpress DevExpress.XtraCharts.ScrollingRange, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class ScrollingRange
    {
        public bool SideMarginsEnabled { get; set; }
    }
}
