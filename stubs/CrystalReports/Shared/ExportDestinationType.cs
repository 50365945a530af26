// Stand-in for Crystal Reports CrystalDecisions.Shared.ExportDestinationType, written from this project's callers.
namespace CrystalDecisions.Shared
{
    public enum ExportDestinationType
    {
        NoDestination = 0,
        DiskFile = 1
    }
}
