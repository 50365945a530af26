// Stand-in for DevExpress DevExpress.XtraPrinting.XlsxExportMode, written from this project's callers.
namespace DevExpress.XtraPrinting
{
    public enum XlsxExportMode { SingleFile }
}
