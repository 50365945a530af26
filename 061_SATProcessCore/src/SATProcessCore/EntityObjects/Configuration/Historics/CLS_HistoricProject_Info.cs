/*
 * Describes one project in a historic run: its id, code and name, whether to process it, a start
 * month and year, an end month and year, and the UntilActualDate and ImportIncidents flags.
 */
using SATProcessCore.SATProcessWS;

namespace SATProcessCore.EntityObjects.Configuration.Historics
{
    public class CLS_HistoricProject_Info
    {
        public int ID { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public bool Process {  get; set; }
        public int StartMonth { get; set; }
        public int StartYear { get; set; }
        public bool UntilActualDate { get; set; }
        public int EndMonth { get; set; }
        public int EndYear { get; set; }
        public bool ImportIncidents { get; set; }
    }
}
