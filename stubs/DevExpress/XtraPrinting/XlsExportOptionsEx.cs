// Stand-in for DevExpress DevExpress.XtraPrinting.XlsExportOptionsEx, written from this project's callers.
namespace DevExpress.XtraPrinting
{
    public class XlsExportOptionsEx : XlsExportOptions
    {
        public DevExpress.Export.ExportType ExportType { get; set; }
    }
}
