// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.ReportDefinition, written from this project's callers.
namespace CrystalDecisions.CrystalReports.Engine
{
    /// <summary>Layout of a report. The stand-in reads no report layout, so it holds no sections.</summary>
    public class ReportDefinition
    {
        public Sections Sections { get; } = new Sections();
    }
}
