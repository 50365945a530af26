// Stand-in for DevExpress DevExpress.XtraCharts.NumericOptions, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class NumericOptions
    {
        public NumericFormat Format { get; set; }
        public int Precision { get; set; } = 2;
    }
}
