// Stand-in for DevExpress DevExpress.XtraCharts.LineSeriesView, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraCharts
{
    public class LineSeriesView : SeriesViewBase, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}
