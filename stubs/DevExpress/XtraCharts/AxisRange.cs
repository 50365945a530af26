// Stand-in for DevExpress DevExpress.XtraCharts.AxisRange, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class AxisRange
    {
        public bool SideMarginsEnabled { get; set; }
        public ScrollingRange ScrollingRange { get; } = new ScrollingRange();
    }
}
