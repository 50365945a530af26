// Stand-in for DevExpress DevExpress.XtraCharts.PointSeriesLabel, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class PointSeriesLabel : SeriesLabelBase
    {

    }
}
