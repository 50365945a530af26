using System;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// A date range of a request; ByWebService false means it is downloaded by web scraping.
    /// </summary>
    public class RequestRange
    {
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public bool ByWebService { get; set; }
    }
}
