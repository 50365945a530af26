/*
 * Static helpers that write entries to the Windows event log and manage a Windows service instance
 * named AuditaNetService$ followed by CONFIG.ProjectCode. Install, uninstall, start and stop each
 * launch sc.exe hidden with the runas verb and wait for it to exit. Only install and uninstall
 * check the outcome, and they do so through IsServiceInstalled. IsServiceInstalled detects the
 * service by reading its status and treating any exception as "not installed". The status queries
 * and the control methods first require the service to be installed and throw otherwise.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.Hosting; 
using System.ServiceProcess;
using System.Xml.Serialization;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.EVRERA.IODevicesClasses;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    // Process here is the system's: the library's namespace BusinessLayer.Process would hide it from the usings above
    using Process = System.Diagnostics.Process;

    public class CLS_GeneralFunctions_BAL
    {
        public const string ServiceName = "AuditaNetService";
        private const string _ServiceExe = "AuditaNetService.exe";
        /// <summary>
        /// Optional folder (or full path) of the service executable; InstallService resolves and
        /// stores the final path here.
        /// </summary>
        public static string servicePath;

        #region Event Log Functions

        //Writes an entry to the Windows event log.
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType)
        {
            // Uses event id 0.
            return EventLogWriteEntry(msg, EntryType, 0);
        }

        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType, int EventId)
        {
            try
            {
                // The event source is created on first use, under the log named by
                // Resources.EventRegisterName. Any failure, such as missing rights to create it,
                // is written to the console and returns false.
                if (!EventLog.SourceExists(Resources.EventSource))
                {//In case it not exists it is created one
                    EventLog.CreateEventSource(Resources.EventSource, Resources.EventRegisterName);
                }
                using (EventLog myLog = 
                    new EventLog(Resources.EventRegisterName) { Source = Resources.EventSource, Log = Resources.EventRegisterName })
                    myLog.WriteEntry(msg, EntryType, EventId);
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine("EventLogWriteEntry: " + ex.Message);
                return false;
            }
        }

        #endregion

        #region Service Functions

        public static void InstallService()
        {
            try
            {
                // Every method builds the same instance name, so several projects can each have
                // their own service instance.
                string ServiceInstanceName = $"{ServiceName}${CONFIG.ProjectCode}";
                #region Check if service is installed

                // Installing twice is refused before sc.exe runs.
                if (IsServiceInstalled())
                    throw new Exception("El servicio de AuditaNet ya está instalado en su sistema.");
                #endregion

                #region Check if executable service exists

                // servicePath, when set, is a folder, and the executable name is appended to it.
                // It is a static field that this method overwrites, so a path that already ends
                // with the name (a second call in the same process) is kept.
                if (string.IsNullOrWhiteSpace(servicePath))
                    servicePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, _ServiceExe);
                else if (!servicePath.EndsWith(_ServiceExe, StringComparison.OrdinalIgnoreCase))
                    servicePath = Path.Combine(servicePath, _ServiceExe);
                // sc.exe is never called with a path to a file that does not exist.
                if (!File.Exists(servicePath))
                    throw new Exception("No se encontró AuditaNetService.exe reinstale o actualice a una versión mas actual.");
                #endregion

                #region Install Service

                using (Process process = new Process())
                {
                    process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    process.StartInfo.FileName = "sc.exe";
                    // sc.exe needs a space after "binpath=", "start=" and "displayname=". The result
                    // is checked only through IsServiceInstalled afterwards, not through the exit code.
                    process.StartInfo.Arguments = "create " + ServiceInstanceName + " binpath= \"" + servicePath + "\" start= auto displayname= \"AuditaNetService (" + CONFIG.ProjectName + ")\"";
                    // The runas verb asks the shell to elevate sc.exe; it applies only when
                    // UseShellExecute is true, which this code leaves at its default.
                    process.StartInfo.Verb = "runas";
                    process.Start();
                    // Waiting for exit lets the next check see the result of the create command.
                    process.WaitForExit();
                }

                // Installation is confirmed by querying the service again, not by the exit code of
                // sc.exe.
                if (!IsServiceInstalled())
                    throw new Exception("El servicio no se a instalado correctamente.\nFavor de reintentar.");
                #endregion
            }
            catch (Exception ex)
            {
                // Errors reach the caller with their messages.
                throw ex;
            }
        }

        public static void UninstallService()
        {
            try
            {
                string ServiceInstanceName = $"{ServiceName}${CONFIG.ProjectCode}";
                #region Check if service is installed

                // Uninstalling a service that does not exist is refused before sc.exe runs.
                if (!IsServiceInstalled())
                    throw new Exception("El servicio de AuditaNet no está instalado en su sistema.");
                #endregion

                #region Uninstall Service

                using (Process process = new Process()
                {
                    StartInfo =
                {
                    WindowStyle = ProcessWindowStyle.Hidden,
                    FileName = "sc.exe",
                    Arguments = "delete " + ServiceInstanceName,
                    Verb = "runas"
                }
                })
                {
                    process.Start();
                    process.WaitForExit();
                }

                // A service that still answers after the delete command counts as a failure.
                if (IsServiceInstalled())
                    throw new Exception("Servicio no se ha desinstalado correctamente.\nFavor de reintentar.");
                #endregion
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// The outcome of the start command is not checked here; IsServiceRunning can confirm it
        /// afterwards.
        /// </summary>
        public static void StartService()
        {
            try
            {
                #region Check if service is installed

                if (!IsServiceInstalled())
                    throw new Exception("El servicio de AuditaNet no está instalado en su sistema.");
                #endregion
                string ServiceInstanceName = $"{ServiceName}${CONFIG.ProjectCode}";
                #region Start Service

                using (Process process = new Process()
                {
                    StartInfo =
                {
                    WindowStyle = ProcessWindowStyle.Hidden,
                    FileName = "sc.exe",
                    Arguments = "start " + ServiceInstanceName,
                    Verb = "runas"
                }
                })
                {
                    process.Start();
                    process.WaitForExit();
                }
                #endregion
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// The outcome of the stop command is not checked here; IsServiceStopped can confirm it
        /// afterwards.
        /// </summary>
        public static void StopService()
        {
            try
            {
                #region Check if service is installed

                if (!IsServiceInstalled())
                    throw new Exception("El servicio de AuditaNet no está instalado en su sistema.");
                #endregion
                string ServiceInstanceName = $"{ServiceName}${CONFIG.ProjectCode}";
                #region Stop Service

                using (Process process = new Process()
                {
                    StartInfo =
                {
                    WindowStyle = ProcessWindowStyle.Hidden,
                    FileName = "sc.exe",
                    Arguments = "stop " + ServiceInstanceName,
                    Verb = "runas"
                }
                })
                {
                    process.Start();
                    process.WaitForExit();
                }
                #endregion
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public static bool IsServiceRunning()
        {
            try
            {
                #region Check if service is installed

                // A missing service raises an exception instead of returning false.
                if (!IsServiceInstalled())
                    throw new Exception("El servicio de AuditaNet no está instalado en su sistema.");
                #endregion

                string ServiceInstanceName = $"{ServiceName}${CONFIG.ProjectCode}";

                using (ServiceController sc = new ServiceController(ServiceInstanceName))
                    return (sc.Status == ServiceControllerStatus.Running);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public static bool IsServiceStopped()
        {
            try
            {
                #region Check if service is installed

                if (!IsServiceInstalled())
                    throw new Exception("El servicio de AuditaNet no está instalado en su sistema.");
                #endregion

                string ServiceInstanceName = $"{ServiceName}${CONFIG.ProjectCode}";

                using (ServiceController sc = new ServiceController(ServiceInstanceName))
                    return (sc.Status == ServiceControllerStatus.Stopped);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public static bool IsServiceInstalled()
        {
            try
            {
                string ServiceInstanceName = $"{ServiceName}${CONFIG.ProjectCode}";

                using (ServiceController sc = new ServiceController(ServiceInstanceName))
                {
                    // Reading Status throws when no service of this name exists, so reaching the
                    // return means it is installed. Any exception, for any reason, yields false.
                    ServiceControllerStatus scs = sc.Status;
                    return true;
                }
            }
            catch (Exception ex)
            {
                return false;
            }
        }
        #endregion
    }
}
