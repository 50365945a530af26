// Stand-in for DevExpress DevExpress.XtraCharts.ChartControl, written from this project's callers.
using System.ComponentModel;
using System.Windows.Forms;

namespace DevExpress.XtraCharts
{
    /// <summary>A chart: DevExpress draws it; the stand-in is an empty control that lets the code run.</summary>
    public class ChartControl : Control, ISupportInitialize
    {
        public object DataSource { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }
}
