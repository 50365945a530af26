// Stand-in for DevExpress DevExpress.Export.ExportSettings, written from this project's callers.
namespace DevExpress.Export
{
    public static class ExportSettings
    {
        public static ExportType DefaultExportType { get; set; }
    }
}
