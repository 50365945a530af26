// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.Section, written from this project's callers.
namespace CrystalDecisions.CrystalReports.Engine
{
    public class Section
    {
        public string Name { get; set; } = string.Empty;
    }
}
