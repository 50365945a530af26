// Stand-in for DevExpress DevExpress.Data.UnboundColumnType, written from this project's callers.
namespace DevExpress.Data
{
    public enum UnboundColumnType { Bound, Integer, Decimal, DateTime, String, Boolean, Object }
}
