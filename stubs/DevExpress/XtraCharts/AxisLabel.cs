// Stand-in for DevExpress DevExpress.XtraCharts.AxisLabel, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class AxisLabel
    {
        public bool Staggered { get; set; }
    }
}
