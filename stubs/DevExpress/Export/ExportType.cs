// Stand-in for DevExpress DevExpress.Export.ExportType, written from this project's callers.
namespace DevExpress.Export
{
    public enum ExportType { Default, WYSIWYG }
}
