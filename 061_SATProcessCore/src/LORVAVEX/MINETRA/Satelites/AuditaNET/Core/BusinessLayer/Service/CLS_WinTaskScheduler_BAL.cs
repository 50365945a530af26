using System;
using System.Linq;
using Microsoft.Win32.TaskScheduler;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// The Windows scheduled task "AuditaNetTray" that starts the AuditaNET tray at the user's
    /// logon (Task Scheduler, through the TaskScheduler library).
    /// </summary>
    public static class CLS_WinTaskScheduler_BAL
    {
        public const string AuditaNetTrayTaskName = "AuditaNetTray";

        public static bool AuditaNetTrayTaskExist()
        {
            using (TaskService service = new TaskService())
                return service.RootFolder.Tasks.Any(x => x.Name.Equals(AuditaNetTrayTaskName, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>
        /// Registers the task: runs the executable with its arguments when the user logs on.
        /// </summary>
        public static void CreateAuditaNetTrayTask(string executablePath, string arguments, string userInitials)
        {
            using (TaskService service = new TaskService())
            {
                TaskDefinition definition = service.NewTask();
                definition.RegistrationInfo.Description = "Bandeja de AuditaNet";
                definition.RegistrationInfo.Author = userInitials;
                definition.Triggers.Add(new LogonTrigger());
                definition.Actions.Add(new ExecAction(executablePath, string.IsNullOrEmpty(arguments) ? null : arguments, System.IO.Path.GetDirectoryName(executablePath)));
                service.RootFolder.RegisterTaskDefinition(AuditaNetTrayTaskName, definition);
            }
        }

        public static void RunAuditaNetTrayTask()
        {
            using (TaskService service = new TaskService())
                service.GetTask(AuditaNetTrayTaskName)?.Run();
        }
    }
}
