using System;
using EnumDC = SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    /// <summary>
    /// One step of the log of a scheduled document, for one request; the columns are the ones
    /// the download center log window shows.
    /// </summary>
    public class CLS_ScheduledDocumentLog_Info
    {
        public int Id { get; set; }
        public int ScheduledDocumentId { get; set; }
        public int ProjectId { get; set; }
        public string RFC { get; set; }
        public string Request { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public DateTime Date { get; set; }
        public string DescriptionStep { get; set; }
        public string ErrorMessage { get; set; }
        public int NumberAttempt { get; set; }
        public EnumDC.eLogType LogType { get; set; }
        public EnumDC.eLogLevel LogLevel { get; set; }
    }
}
