/*
 * How often a historic run repeats, from Monthly (0) to Annual (5).
 */
namespace SATProcessCore.EntityObjects.Enums.Historics
{
    public enum ExecutionType
    {
        Monthly,
        Bimonthly,
        Quarterly,
        ThreeExecutionsPerYear,
        Semiannual,
        Annual
    }
}
