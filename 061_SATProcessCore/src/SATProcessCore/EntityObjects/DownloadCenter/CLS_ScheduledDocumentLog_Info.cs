using System;
using EnumDC = SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// One step of the log of a scheduled document, for one user request.
    /// </summary>
    public class CLS_ScheduledDocumentLog_Info
    {
        public int Id { get; set; }
        public int ScheduledDocumentId { get; set; }
        public string UserRequestId { get; set; }
        public int ProjectId { get; set; }
        public string ProjectName { get; set; }
        public DateTime InitialDate { get; set; }
        public DateTime EndDate { get; set; }
        public EnumDC.eLogType LogType { get; set; }
        public string Step { get; set; }
        public string Message { get; set; }
        public EnumDC.eLogLevel LogLevel { get; set; }
    }
}
