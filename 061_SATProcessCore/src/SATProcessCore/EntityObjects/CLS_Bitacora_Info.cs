/*
 * Holds one log entry for a scheduled task run: the task and schedule keys, group, periodicity,
 * execution date, status, success flag, message, attempt number and owning project. Entries can
 * nest through Detalles.
 */
using System;
using System.Collections.Generic;

namespace SATProcessCore.EntityObjects
{
    public class CLS_Bitacora_Info
    {
        public string ScheduledTaskKey { get; set; }
        public string TaskKey { get; set; }
        public string GroupName { get; set; }
        public string Description { get; set; }
        public string Periodicity { get; set; }
        public DateTime ExecutionDate { get; set; }
        public string Status { get; set; }
        public bool Success { get; set; }
        public string Message { get; set; }
        public string ExecutionKey { get; set; }
        public int AttemptNumber { get; set; }
        public int StatusId { get; set; }

        public int IdProject { get; set; }
        public string ProyectName { get; set; }
        public string IdInterno { get; set; }
        /// <summary>
        /// Child entries of the same type, so one run can carry its detail records. This is the one
        /// property with no key in FielName.
        /// </summary>
        public List<CLS_Bitacora_Info> Detalles { get; set; }

        /// <summary>
        /// Constant keys for all fifteen scalar properties. Each key's text equals the name of the
        /// property it pairs with.
        /// </summary>
        public class FielName
        {
            public const string ScheduledTaskKey = "ScheduledTaskKey";
            public const string TaskKey = "TaskKey";
            public const string GroupName = "GroupName";
            public const string Description = "Description";
            public const string Periodicity = "Periodicity";
            public const string ExecutionDate = "ExecutionDate";
            public const string Status = "Status";
            public const string Success = "Success";
            public const string Message = "Message";
            public const string ExecutionKey = "ExecutionKey";
            public const string AttemptNumber = "AttemptNumber";
            public const string StatusId = "StatusId";

            public const string IdProject = "IdProject";
            public const string ProyectName = "ProyectName";
            public const string IdInterno = "IdInterno";
        }
    }
}
