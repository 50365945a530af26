// Stand-in for DevExpress DevExpress.XtraCharts.NumericFormat, written from this project's callers.
namespace DevExpress.XtraCharts
{
    public enum NumericFormat { General, Currency, Percent, Number }
}
