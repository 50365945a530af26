// Stand-in for DevExpress DevExpress.XtraPrinting.XlsxExportOptions, written from this project's callers.
namespace DevExpress.XtraPrinting
{
    public class XlsxExportOptions
    {
        public XlsxExportOptions() { }
        public XlsxExportOptions(TextExportMode textExportMode) { TextExportMode = textExportMode; }

        public TextExportMode TextExportMode { get; set; }
        public XlsxExportMode ExportMode { get; set; }
        public string SheetName { get; set; }
        public bool ShowGridLines { get; set; } = true;

    }
}
