// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.ParameterFieldDefinitions, written from this project's callers.
using System.Collections.Generic;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class ParameterFieldDefinitions : List<ParameterFieldDefinition>
    {
    }
}
