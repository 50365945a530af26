// Stand-in for Crystal Reports CrystalDecisions.Shared.ExportOptions, written from this project's callers.
namespace CrystalDecisions.Shared
{
    /// <summary>Where and in which format ReportDocument.Export writes the report.</summary>
    public class ExportOptions
    {
        public ExportDestinationType ExportDestinationType { get; set; }

        public ExportFormatType ExportFormatType { get; set; }

        public object ExportFormatOptions { get; set; }

        public object FormatOptions { get; set; }

        public object DestinationOptions { get; set; }
    }
}
