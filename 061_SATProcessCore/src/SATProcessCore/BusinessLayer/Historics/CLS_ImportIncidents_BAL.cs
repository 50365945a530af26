using SATProcessCore.BusinessLayer.SATProcess;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// Whether the incidents of a month can still be imported into a project: a month stays open
    /// until it is closed (GlobalClosings).
    /// </summary>
    public class CLS_ImportIncidents_BAL
    {
        private readonly CLS_GlobalClosings_BAL GlobalClosingsBAL;

        public CLS_ImportIncidents_BAL(string ConnectionString)
        {
            GlobalClosingsBAL = new CLS_GlobalClosings_BAL(ConnectionString);
        }

        public bool OpenMonth(int Month, int Year, int ProjectID)
        {
            CLS_GlobalClosings_Info closing = GlobalClosingsBAL.GetEntityObjectByYearMonthAndProjectID(Year, Month, ProjectID);
            return closing == null || !closing.IsClosed;
        }
    }
}
