// Stand-in for DevExpress DevExpress.XtraCharts.ScaleType, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public enum ScaleType { Qualitative, DateTime, Auto }
}
