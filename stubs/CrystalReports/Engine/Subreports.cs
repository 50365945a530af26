// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.Subreports, written from this project's callers.
using System.Collections.Generic;

namespace CrystalDecisions.CrystalReports.Engine
{
    public class Subreports : List<ReportDocument>
    {
    }
}
