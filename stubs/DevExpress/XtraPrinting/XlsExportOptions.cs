// Stand-in for DevExpress DevExpress.XtraPrinting.XlsExportOptions, written from this project's callers.
namespace DevExpress.XtraPrinting
{
    public class XlsExportOptions
    {
        public XlsExportOptions() { }
        public XlsExportOptions(TextExportMode textExportMode) { TextExportMode = textExportMode; }

        public TextExportMode TextExportMode { get; set; }
        public string SheetName { get; set; }
    }
}
