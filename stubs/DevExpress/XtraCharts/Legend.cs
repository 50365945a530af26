// Stand-in for DevExpress DevExpress.XtraCharts.Legend, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class Legend
    {
        public double MaxHorizontalPercentage { get; set; } = 100;
        public bool Visible { get; set; } = true;
    }
}
