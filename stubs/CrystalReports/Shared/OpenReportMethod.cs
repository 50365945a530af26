// Stand-in for Crystal Reports CrystalDecisions.Shared.OpenReportMethod, written from this project's callers.
namespace CrystalDecisions.Shared
{
    public enum OpenReportMethod
    {
        OpenReportByDefault = 0,
        OpenReportByTempCopy = 1
    }
}
