// Stand-in for DevExpress DevExpress.XtraCharts.Diagram, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class Diagram
    {

    }
}
