// Stand-in for DevExpress DevExpress.XtraPrinting.XlsxExportOptionsEx, written from this project's callers.
namespace DevExpress.XtraPrinting
{
    public class XlsxExportOptionsEx : XlsxExportOptions
    {
        public XlsxExportOptionsEx() { }
        public XlsxExportOptionsEx(TextExportMode textExportMode) : base(textExportMode) { }

        public DevExpress.Export.ExportType ExportType { get; set; }
        public bool SuppressMaxRowsWarning { get; set; }
    }
}
