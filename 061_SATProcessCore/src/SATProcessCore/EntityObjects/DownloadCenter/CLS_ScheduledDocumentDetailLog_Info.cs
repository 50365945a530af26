/*
 * Records one detail log entry linked to a parent scheduled-document log through
 * ScheduledDocumentLogId. It holds start and end times, the RFC, the log type and level, the step
 * name, an attempt count, a message and a processed flag. The nested FieldNames constants give
 * each property's column.
 */
using System;
using EnumDC = SATProcessCore.EntityObjects.Enums.DownloadCenter;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_ScheduledDocumentDetailLog_Info
    {
        public int Id { get; set; }
        public int ScheduledDocumentLogId { get; set; }
        public DateTime InitialDate { get; set; }
        public DateTime EndDate { get; set; }
        public string RFC { get; set; }
        public EnumDC.eLogType LogType { get; set; }
        public string Step { get; set; }
        public int Attempts { get; set; }
        public string Message { get; set; }
        public bool Processed { get; set; }
        public EnumDC.eLogLevel LogLevel { get; set; }

        public class FieldNames
        {
            /// <summary>
            /// Id is stored in the NUM_DOC column, unlike the other names, which match their
            /// properties.
            /// </summary>
            public const string Id = "NUM_DOC";
            public const string ScheduledDocumentLogId = "ScheduledDocumentLogId";
            public const string InitialDate = "InitialDate";
            public const string EndDate = "EndDate";
            public const string RFC = "RFC";
            public const string LogType = "LogType";
            public const string Step = "Step";
            public const string Attempts = "Attempts";
            public const string Message = "Message";
            public const string Processed = "Processed";
            public const string LogLevel = "LogLevel";
        }
    }
}
