using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using ServerZeroCore.EntityObjects;
using static ServerZeroCore.Global.Enumeradores;
using Funciones = ServerZeroCore.Global.Funciones;

namespace ServerZeroCore.BusinessLayer
{
    /// <summary>
    /// Decides whether a scheduled task is due and keeps its execution state as JSON in
    /// BaseDirectory\TEMP\TASKEXEC\&lt;key&gt;.date.
    /// </summary>
    public class CLS_Execution_BAL
    {
        private static readonly string FilesPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP", "TASKEXEC");

        /// <summary>
        /// A task that failed (CurrentAttempt above 0, retries allowed) is due again RetryTime
        /// minutes after the last attempt. Otherwise: UNICA once at Date + Time; Horas every
        /// MonitorTime minutes; DIARIO every Frequency days at Time; SEMANAL and MENSUAL at the
        /// latest occurrence of their week days or monthly rule that follows the last run.
        /// </summary>
        public CLS_Execution_Info IsTimeToExecuteTask(CLS_ScheduledTask_Info ScheduledTask)
        {
            CLS_Execution_Info execution = LoadFile(ScheduledTask?.Key);
            if (execution == null)
                return null;

            DateTime now = DateTime.Now;
            execution.HasLastExecution = execution.LastExecution != DateTime.MinValue;

            if (execution.CurrentAttempt > 0 && ScheduledTask.Retries > 0)
            {
                execution.NextExecution = execution.LastExecution.AddMinutes(ScheduledTask.RetryTime);
            }
            else
            {
                switch (ScheduledTask.Periodicity)
                {
                    case ePeriodicidad.UNICA:
                        execution.NextExecution = execution.HasLastExecution ? DateTime.MaxValue : At(ScheduledTask.Date, ScheduledTask.Time);
                        break;
                    case ePeriodicidad.Horas:
                        if (!execution.HasLastExecution)
                        {
                            execution.LastExecution = now;
                            SaveFile(execution);
                        }
                        execution.NextExecution = execution.LastExecution.AddMinutes(ScheduledTask.MonitorTime);
                        break;
                    case ePeriodicidad.SEMANAL:
                        execution.NextExecution = NextAfter(execution.LastExecution, Funciones.GetLastExecutionDateByWeek(now, ScheduledTask));
                        break;
                    case ePeriodicidad.MENSUAL:
                        execution.NextExecution = NextAfter(execution.LastExecution, Funciones.GetLastExecutionDateByMonth(now, ScheduledTask));
                        break;
                    default:
                        DateTime last = execution.HasLastExecution ? execution.LastExecution : now.AddDays(-ScheduledTask.Frequency);
                        execution.NextExecution = At(last, ScheduledTask.Time);
                        if (execution.NextExecution <= last)
                            execution.NextExecution = execution.NextExecution.AddDays(ScheduledTask.Frequency);
                        break;
                }
            }

            execution.IsTimeToExecute = now >= execution.NextExecution;
            if (ScheduledTask.Ocurrences > 0 && execution.Ocurrences >= ScheduledTask.Ocurrences)
                execution.IsTimeToExecute = false;

            return execution;
        }

        /// <summary>
        /// The occurrence is due when it falls after the last run; before the first run the
        /// latest occurrence counts.
        /// </summary>
        private static DateTime NextAfter(DateTime lastExecution, DateTime latestOccurrence)
        {
            if (latestOccurrence == DateTime.MinValue)
                return DateTime.MaxValue;
            return latestOccurrence > lastExecution ? latestOccurrence : DateTime.MaxValue;
        }

        private static DateTime At(DateTime day, DateTime time)
        {
            return new DateTime(day.Year, day.Month, day.Day, time.Hour, time.Minute, time.Second);
        }

        /// <summary>
        /// Writes the state; IsTimeToExecute is stored as false because it is worked out on every
        /// check. Returns false for a state without key or when the file cannot be written.
        /// </summary>
        public bool SaveFile(CLS_Execution_Info ExecutionInfo)
        {
            try
            {
                if (ExecutionInfo == null || string.IsNullOrWhiteSpace(ExecutionInfo.ScheduledTaskKey))
                    return false;

                if (!Directory.Exists(FilesPath))
                    Directory.CreateDirectory(FilesPath);

                ExecutionInfo.IsTimeToExecute = false;
                string json = JsonConvert.SerializeObject(ExecutionInfo);
                Funciones.FileWriteAllText(Path.Combine(FilesPath, ExecutionInfo.ScheduledTaskKey.Trim() + ".date"), json, 10000);
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine("SaveFile: " + ex.Message);
                return false;
            }
        }

        /// <summary>
        /// State of the task; a task never run (no file) gets LastExecution = MinValue. Null for a
        /// blank key or an unreadable file.
        /// </summary>
        public CLS_Execution_Info LoadFile(string ScheduledTaskKey)
        {
            if (string.IsNullOrWhiteSpace(ScheduledTaskKey))
                return null;

            try
            {
                string fileFullName = Path.Combine(FilesPath, ScheduledTaskKey.Trim() + ".date");
                CLS_Execution_Info execution = null;
                if (File.Exists(fileFullName))
                    execution = JsonConvert.DeserializeObject<CLS_Execution_Info>(Funciones.FileReadAllText(fileFullName, 10000));

                if (execution == null)
                    execution = new CLS_Execution_Info { ScheduledTaskKey = ScheduledTaskKey, LastExecution = DateTime.MinValue, CurrentAttempt = 0 };

                execution.IsTimeToExecute = false;
                return execution;
            }
            catch (Exception ex)
            {
                Console.WriteLine("LoadFile: " + ex.Message);
                return null;
            }
        }
    }
}
