// Stand-in for DevExpress DevExpress.XtraCharts.PointOptions, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class PointOptions
    {
        public NumericOptions ValueNumericOptions { get; } = new NumericOptions();
        public string Pattern { get; set; }
    }
}
