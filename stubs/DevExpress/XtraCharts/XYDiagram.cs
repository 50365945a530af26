// Stand-in for DevExpress DevExpress.XtraCharts.XYDiagram, written from this project's callers.
using System.ComponentModel;

namespace DevExpress.XtraCharts
{
    public class XYDiagram : Diagram, ISupportInitialize
    {
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public void BeginInit() { }
        public void EndInit() { }
    }
}
