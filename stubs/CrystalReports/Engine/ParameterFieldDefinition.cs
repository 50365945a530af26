// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinition, written from this project's callers.
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ParameterFieldDefinition : IParameterField
    {
        public ParameterFieldDefinition(string name)
        {
            Name = name;
        }

        public string Name { get; }

        public object CurrentValue { get; set; }
    }
}
