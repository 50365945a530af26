// Stand-in for Crystal Reports CrystalDecisions.CrystalReports.Engine.Table, written from this project's callers.
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    /// <summary>A database table a report reads, with the logon it uses.</summary>
    public class Table
    {
        public Table(string location)
        {
            Location = location;
        }

        public string Location { get; set; }

        public TableLogOnInfo LogOnInfo { get; private set; } = new TableLogOnInfo();

        public void ApplyLogOnInfo(TableLogOnInfo logOnInfo)
        {
            LogOnInfo = logOnInfo;
        }
    }
}
