// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.DataDefinition, written from this project's callers.
namespace CrystalDecisions.CrystalReports.Engine
{
    /// <summary>Data side of a report: the parameters given a value so far.</summary>
    public class DataDefinition
    {
        public ParameterFieldDefinitions ParameterFields { get; } = new ParameterFieldDefinitions();
    }
}
