// Stand-in for DevExpress DevExpress.XtraPrinting.TextExportMode, written from this project's callers.
namespace DevExpress.XtraPrinting
{
    public enum TextExportMode { Value, Text }
}
