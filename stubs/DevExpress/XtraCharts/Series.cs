// Stand-in for DevExpress DevExpress.XtraCharts.Series, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public class Series : SeriesBase
    {
        public string Name { get; set; }
    }
}
