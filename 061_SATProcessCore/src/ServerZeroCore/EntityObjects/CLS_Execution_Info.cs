using System;

namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// Execution state of one scheduled task, kept in TEMP\TASKEXEC\&lt;key&gt;.date.
    /// </summary>
    public class CLS_Execution_Info
    {
        public string ScheduledTaskKey { get; set; }
        public DateTime LastExecution { get; set; }
        public DateTime NextExecution { get; set; }
        public int CurrentAttempt { get; set; }
        public bool IsTimeToExecute { get; set; }
        public int Ocurrences { get; set; }
        public bool HasLastExecution { get; set; } = true;
        public bool Executing { get; set; }
    }
}
