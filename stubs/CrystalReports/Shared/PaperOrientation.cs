// Stand-in for Crystal Reports CrystalDecisions.Shared.PaperOrientation, written from this project's callers.
namespace CrystalDecisions.Shared
{
    public enum PaperOrientation
    {
        DefaultPaperOrientation = 0,
        Portrait = 1,
        Landscape = 2
    }
}
