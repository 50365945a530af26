// Stand-in for DevExpress DevExpress.Utils.FormatType, written from this project's callers.
namespace DevExpress.Utils
{
    public enum FormatType { None, Numeric, DateTime, Custom }
}
