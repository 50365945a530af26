// Stand-in for Crystal Reports CrystalDecisions.Shared.PrinterDuplex, written from this project's callers.
namespace CrystalDecisions.Shared
{
    public enum PrinterDuplex
    {
        Default = 0,
        Simplex = 1,
        Vertical = 2,
        Horizontal = 3
    }
}
