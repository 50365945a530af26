// Stand-in for DevExpress DevExpress.XtraCharts.ViewType, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public enum ViewType
    {
        Bar,
        StackedBar,
        Point,
        Line,
        StepLine,
        Spline,
        Area,
        StackedArea,
        Pie,
        Doughnut
    }
}
