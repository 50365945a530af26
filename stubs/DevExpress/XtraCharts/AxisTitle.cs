// Stand-in for DevExpress DevExpress.XtraCharts.AxisTitle, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class AxisTitle
    {
        public string Text { get; set; }
    }
}
