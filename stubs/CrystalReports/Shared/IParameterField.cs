// Stand-in for Crystal Reports CrystalDecisions.Shared.IParameterField, written from this project's callers.
namespace CrystalDecisions.Shared
{
    public interface IParameterField
    {
        string Name { get; }
    }
}
