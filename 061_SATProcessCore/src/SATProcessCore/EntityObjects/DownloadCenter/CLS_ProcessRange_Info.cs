using System.Collections.Generic;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// Month ranges of a scheduled document for one project, each marked with the way it is
    /// downloaded.
    /// </summary>
    public class CLS_ProcessRange_Info
    {
        public int ProjectId { get; set; }
        public List<RequestRange> DateRanges { get; set; } = new List<RequestRange>();
    }
}
