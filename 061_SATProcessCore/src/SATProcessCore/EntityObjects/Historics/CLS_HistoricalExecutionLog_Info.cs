/*
 * Log row for one historical run: when it ran, a status flag, who ran it and whether an e-mail was
 * sent. FieldNames names each stored column, with ID kept under NUM_DOC.
 */
using System;

namespace SATProcessCore.EntityObjects.Historics
{
    public class CLS_HistoricalExecutionLog_Info
    {
        public class FieldNames
        {
            public const string ID = "NUM_DOC";
            public const string ExecutionDate = "ExecutionDate";
            public const string Status = "Status";
            public const string WhoExecuted = "WhoExecuted";
            public const string SendedEmail = "SendedEmail";
        }

        public int ID { get; set; }
        public DateTime ExecutionDate { get; set; }
        public bool Status { get; set; }
        public string WhoExecuted { get; set; }
        public bool SendedEmail { get; set; }
    }
}
