// Stand-in for Crystal Reports CrystalDecisions.Shared.DiskFileDestinationOptions, written from this project's callers.
namespace CrystalDecisions.Shared
{
    /// <summary>The file an export to disk writes.</summary>
    public class DiskFileDestinationOptions
    {
        public string DiskFileName { get; set; } = string.Empty;
    }
}
