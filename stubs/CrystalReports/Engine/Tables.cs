// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.Tables, written from this project's callers.
using System.Collections.Generic;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class Tables : List<Table>
    {
    }
}
