// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.Sections, written from this project's callers.
using System.Collections.Generic;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class Sections : List<Section>
    {
    }
}
