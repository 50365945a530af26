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
        public SeriesBase SeriesTemplate { get; } = new SeriesBase();
        public Series[] SeriesSerializable { get; set; } = new Series[0];
        public string SeriesDataMember { get; set; }
        public Legend Legend { get; } = new Legend();
        public Diagram Diagram { get; set; }
        public DevExpress.Utils.DefaultBoolean CrosshairEnabled { get; set; }
        public void RefreshData() { Invalidate(); }

    }
}
