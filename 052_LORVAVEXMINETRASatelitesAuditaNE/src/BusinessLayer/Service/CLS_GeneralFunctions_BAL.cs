/*
 * Provides two kinds of helpers: writing entries to the Windows event log, and managing a Windows
 * service whose name is built from the configured project code. Event log writes create the event
 * source on first use and report failure through a false return instead of throwing. Each service
 * operation first calls IsServiceInstalled as a precondition. Install, uninstall, start and stop
 * run sc.exe hidden and wait for it to exit. Install and uninstall then query the service again to
 * confirm the result. Status questions read a ServiceController directly.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Security.Principal;
using System.ServiceProcess;

///<summary>
///Descripción: Funciones necesarias para el buen funcionamiento de AuditaNet.
///</summary>

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service
{
    /// <summary>
    /// All members are static, so every call recomputes the service name from the global config
    /// rather than caching it.
    /// </summary>
    public class CLS_GeneralFunctions_BAL
    {
        /// <summary>
        /// Nombre collidad para el servicio windows
        /// </summary>
        public const string ServiceName = "AuditaNetService";

        #region EventLogWriteEntry
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType)
        {
            // Uses event id 0 when the caller supplies none.
            return EventLogWriteEntry(msg, EntryType, 0);
        }
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType, int EventId)
        {
            try
            {
                // Crear origen de evento si no existe
                // El origen del evento no debe ser el mismo nombre del registro de eventos
                if (!EventLog.SourceExists(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.EventSource))
                {
                    // Registering a source usually needs administrative rights; if it fails, the
                    // catch below turns that into a false return.
                    EventLog.CreateEventSource(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.EventSource
                                                , LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.EventRegisterName);
                }

                using (EventLog evLog = new EventLog(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.EventRegisterName))
                {
                    // WriteEntry needs both Source and Log set to the registered pair, or the
                    // entry may not land in the intended log.
                    evLog.Source = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.EventSource;
                    evLog.Log = LORVAVEX.MINETRA.Satelites.AuditaNET.Core.Properties.Resources.EventRegisterName;
                    evLog.WriteEntry(msg, EntryType, EventId);
                }
                return true;
            }
            catch (Exception ex)
            {
                // The error goes only to the console, so callers must check the returned bool to
                // learn that nothing was logged.
                Console.WriteLine("EventLogWriteEntry: " + ex.Message);
                return false;
            }
        }
        #endregion

        #region Services

        public static void InstallService()
        {
            try
            {
                // The name has the form base$code: for a project code of P01 this gives
                // AuditaNetService$P01, so several projects can each install their own instance.
                string serviceName = string.Format("{0}${1}", ServiceName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                if (IsServiceInstalled()) { throw new Exception("El servicio de AuditaNet ya está instalado en su sistema."); }

                // The service executable is expected next to the running application, in its base
                // directory.
                string servicePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AuditaNetService.exe");
                if (!File.Exists(servicePath)) { throw new Exception("No se encontró AuditaNetService.exe reinstale o actualice a una versión mas actual."); }

                // Double quotes are stripped because the name is embedded in the quoted
                // displayname argument, where a quote would end the value early.
                string projectName = (LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName ?? string.Empty).Replace("\"", string.Empty);

                using (Process process = new Process())
                {
                    process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    process.StartInfo.FileName = "sc.exe";
                    // sc.exe needs a space after each "=" (binpath= , start= , displayname= );
                    // start= auto makes the service start with Windows.
                    process.StartInfo.Arguments = "create " + serviceName + " binpath= \"" + servicePath + "\" start= auto displayname= \"AuditaNetService (" + projectName + ")\"";
                    // The runas verb asks Windows to run sc.exe elevated, since creating,
                    // deleting, starting and stopping services need administrator rights.
                    process.StartInfo.Verb = "runas";
                    process.Start();
                    process.WaitForExit();
                }

                // The exit code of sc.exe is never read, so querying the service again is the only
                // success check.
                if (!IsServiceInstalled())
                {
                    throw new Exception("El servicio no se a instalado correctamente.\nFavor de reintentar.");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public static void UninstallService()
        {
            try
            {
                if (!IsServiceInstalled()) { throw new Exception("El servicio de AuditaNet no está instalado en su sistema."); }

                string serviceName = string.Format("{0}${1}", ServiceName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                using (Process process = new Process
                {
                    StartInfo =
                {
                    WindowStyle = ProcessWindowStyle.Hidden,
                    FileName = "sc.exe",
                    Arguments = "delete " + serviceName,
                    Verb = "runas"
                }
                })
                {
                    process.Start();
                    process.WaitForExit();
                }

                // If the service is still visible after the delete, the removal is reported as
                // failed.
                if (IsServiceInstalled())
                {
                    throw new Exception("Servicio no se ha desinstalado correctamente.\nFavor de reintentar.");
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public static void StartService()
        {
            try
            {
                if (!IsServiceInstalled()) { throw new Exception("El servicio de AuditaNet no está instalado en su sistema."); }

                string serviceName = string.Format("{0}${1}", ServiceName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                using (Process process = new Process
                {
                    StartInfo =
                {
                    WindowStyle = ProcessWindowStyle.Hidden,
                    FileName = "sc.exe",
                    Arguments = "start " + serviceName,
                    Verb = "runas"
                }
                })
                {
                    // Nothing is checked after sc.exe returns, so callers that need the service up
                    // should confirm with IsServiceRunning.
                    process.Start();
                    process.WaitForExit();
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        public static void StopService()
        {
            try
            {
                if (!IsServiceInstalled()) { throw new Exception("El servicio de AuditaNet no está instalado en su sistema."); }
               
                string serviceName = string.Format("{0}${1}", ServiceName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                using (Process process = new Process
                {
                    StartInfo =
                {
                    WindowStyle = ProcessWindowStyle.Hidden,
                    FileName = "sc.exe",
                    Arguments = "stop " + serviceName,
                    Verb = "runas"
                }
                })
                {
                    // As with start, success is not verified here; IsServiceStopped can confirm
                    // the result.
                    process.Start();
                    process.WaitForExit();
                }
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
                // Checking installation first makes a missing service raise the AuditaNet message
                // instead of a ServiceController error.
                if (!IsServiceInstalled()) { throw new Exception("El servicio de AuditaNet no está instalado en su sistema."); }

                string serviceName = string.Format("{0}${1}", ServiceName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                ServiceController ctrl = new ServiceController(serviceName);
                // Only the Running state gives true; a service in StartPending, for example,
                // returns false here and false from IsServiceStopped too.
                return ctrl.Status == ServiceControllerStatus.Running ? true : false;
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
                if (!IsServiceInstalled()) { throw new Exception("El servicio de AuditaNet no está instalado en su sistema."); }

                string serviceName = string.Format("{0}${1}", ServiceName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                ServiceController ctrl = new ServiceController(serviceName);
                // Only the Stopped state gives true, so StopPending or Paused also count as not
                // stopped.
                return ctrl.Status == ServiceControllerStatus.Stopped ? true : false;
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
                string serviceName = string.Format("{0}${1}", ServiceName, LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode);
                ServiceController ctrl = new ServiceController(serviceName);
                // Reading Status forces a lookup of the service; for a service that does not exist
                // this throws, and the catch below turns any exception into false.
                ServiceControllerStatus status = ctrl.Status;

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
        #endregion

    }
}
