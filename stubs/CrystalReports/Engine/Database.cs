// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.Database, written from this project's callers.
namespace CrystalDecisions.CrystalReports.Engine
{
    public class Database
    {
        public Tables Tables { get; } = new Tables();
    }
}
