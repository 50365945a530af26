// Stand-in for DevExpress DevExpress.XtraCharts.SeriesLabelBase, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class SeriesLabelBase
    {
        public PointOptions PointOptions { get; set; } = new PointOptions();
        public bool LineVisible { get; set; }
    }
}
