// Stand-in for DevExpress DevExpress.XtraCharts.Axis, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class Axis
    {
        public string VisibleInPanesSerializable { get; set; }
        public AxisRange Range { get; } = new AxisRange();
        public NumericOptions NumericOptions { get; } = new NumericOptions();
        public AxisTitle Title { get; } = new AxisTitle();
        public AxisLabel Label { get; } = new AxisLabel();
    }
}
