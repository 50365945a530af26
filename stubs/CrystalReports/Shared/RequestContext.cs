// Stand-in for Crystal Reports CrystalDecisions.Shared.RequestContext, written from this project's callers.
namespace CrystalDecisions.Shared
{
    /// <summary>The request a cached report is asked for under (the callers read nothing from it).</summary>
    public class RequestContext
    {
    }
}
