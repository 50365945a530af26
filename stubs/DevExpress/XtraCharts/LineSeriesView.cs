// Stand-in for DevExpress DevExpress.XtraCharts.LineSeriesView, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class LineSeriesView : SeriesViewBase
    {

    }
}
