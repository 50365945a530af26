using System;
using System.Collections.Generic;
using SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// A scheduled download of one document type (book SchedulingDocument) and the companies it
    /// runs for.
    /// </summary>
    public class CLS_SchedulingDocument_Info
    {
        public int Id { get; set; }
        public DateTime ExecutionDate { get; set; }
        public string DocumentKey { get; set; }
        public string Result { get; set; }
        public eStatus Status { get; set; }
        public bool Automatic { get; set; }
        public bool Manual { get; set; }
        public eExecutionType ExecutionType { get; set; }
        public string Information { get; set; }
        public int RescheduledDocumentId { get; set; }
        public string SchedulingKey { get; set; }
        public bool Sent { get; set; }
        public eProcessAs ProcessAs { get; set; }
        public List<CLS_SchedulingCompanies_Info> Companies { get; set; }
    }
}
