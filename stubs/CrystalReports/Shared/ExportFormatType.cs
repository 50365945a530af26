// Stand-in for Crystal Reports CrystalDecisions.Shared.ExportFormatType, written from this project's callers.
namespace CrystalDecisions.Shared
{
    /// <summary>The file kinds a report is exported to.</summary>
    public enum ExportFormatType
    {
        WordForWindows = 3,
        PortableDocFormat = 5
    }
}
