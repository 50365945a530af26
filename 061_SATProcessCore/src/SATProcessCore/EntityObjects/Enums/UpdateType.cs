/*
 * Update categories, from Standard (0) to Critical (3).
 */
namespace SATProcessCore.EntityObjects.Enums
{
    public enum UpdateType
    {
        Standard,
        Feature,
        Fix,
        Critical
    }
}
