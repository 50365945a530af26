// Stand-in for DevExpress DevExpress.XtraCharts.XYDiagram, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class XYDiagram : Diagram
    {
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
    }
}
