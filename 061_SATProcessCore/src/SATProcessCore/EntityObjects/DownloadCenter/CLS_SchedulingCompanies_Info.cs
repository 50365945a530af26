using System;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// A company (project) of a scheduled document, with its own status and run dates.
    /// </summary>
    public class CLS_SchedulingCompanies_Info
    {
        public int Id { get; set; }
        public int SchedulingDocumentId { get; set; }
        public int CompanyId { get; set; }
        public string Rfc { get; set; }
        public string Company { get; set; }
        public eStatus Status { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public string Result { get; set; }
        public string Information { get; set; }
    }
}
