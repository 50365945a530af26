// Stand-in for DevExpress DevExpress.XtraCharts.PointSeriesLabel, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraCharts
{
    public class PointSeriesLabel : SeriesLabelBase, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }
}
