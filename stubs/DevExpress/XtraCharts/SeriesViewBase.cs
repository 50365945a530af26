// Stand-in for DevExpress DevExpress.XtraCharts.SeriesViewBase, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class SeriesViewBase
    {

    }
}
