/*
 * Manages one Windows service and writes to the Windows event log. The service name is built by
 * joining ServiceName and the configured project code with a '$', and each method rebuilds that
 * name the same way. Install, uninstall, start and stop each run sc.exe with the runas verb and
 * wait for it to exit. IsServiceInstalled is the guard the other service methods call first.
 * servicePath and TipoServicio are shared static state, and both should be set before
 * InstallService runs.
 */
using System;
using System.Diagnostics;
using System.ServiceProcess;
using SATProcessCore.Properties;

namespace SATProcessCore.BusinessLayer.Service
{
    /// <summary>
    /// Clase para el manejo del servicio de windows
    /// </summary>
    public class CLS_GeneralFunctions_BAL
    {
        #region Variables Globales
        /// <summary>
        /// Base of every service name, so a project code of 7 gives "SATProcessService$7". Each
        /// method declares a local variable of the same name that hides this constant.
        /// </summary>
        public const string ServiceName = "SATProcessService";
        /// <summary>
        /// Ruta de el ejecutable de Servicio
        /// </summary>
        public static string servicePath;
        /// <summary>
        /// Executable file name that InstallService appends when servicePath does not already end
        /// with it.
        /// </summary>
        private const string _ServiceExe = "SATProcessService.exe";
        /// <summary>
        /// Tipo de servicio
        /// </summary>
        public static string TipoServicio;
        #endregion Variables Globales        
        #region Eventos

        /// <summary>
        /// Escribe en el log del sistema
        /// </summary>
        /// <param name="msg">El mensaje</param>
        /// <param name="EntryType">Tipo de mensaje</param>
        /// <returns></returns>
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType)
        {
            // Uses event id 0.
            return EventLogWriteEntry(msg, EntryType, 0);
        }

        /// <summary>
        /// Escribe en el log del sistema
        /// </summary>
        /// <param name="msg">El mensaje</param>
        /// <param name="EntryType">Tipo de mensaje</param>
        /// <param name="EventId">Identificador del evento</param>
        /// <returns></returns>
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType, int EventId)
        {
            try
            {
                // The source is created only the first time it is missing. Creating it needs
                // rights that ordinary users may lack, and that failure lands in the catch below.
                if (!EventLog.SourceExists(Resources.EventSource))
                {
                    EventLog.CreateEventSource(Resources.EventSource, Resources.EventRegisterName);
                }
                // Source and Log are set in the initializer so the entry goes to the configured
                // log under the configured source.
                using (EventLog el = new EventLog(Resources.EventRegisterName) { Source = Resources.EventSource, Log = Resources.EventRegisterName })
                    el.WriteEntry(msg, EntryType, EventId);
                return true;
            }
            catch (Exception ex)
            {
                // Errors are written to the console and reported as false, so logging never throws
                // to the caller.
                Console.WriteLine("EventLogWriteEntry: " + ex.Message);
                return false;
            }
        }
        #endregion Eventos
        #region Manejo de Servicio

        /// <summary>
        /// Instala el servicio SATProcess
        /// </summary>
        public static void InstallService()
        {
            try
            {
                // This local name hides the constant and adds the project code, so each project
                // gets its own service.
                string ServiceName = $"{CLS_GeneralFunctions_BAL.ServiceName}${LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode}";

                // Installing stops early if a service with this name already exists.
                if (IsServiceInstalled())
                {
                    throw new Exception("El servicio de " + ServiceName + " ya está instalado en su sistema.");
                }

                // An empty path falls back to the application's base folder. A path that does not
                // end with the executable name is treated as a folder, so "C:\Svc" becomes
                // "C:\Svc\SATProcessService.exe". The resolved path is kept in servicePath for
                // later calls.
                if (string.IsNullOrWhiteSpace(CLS_GeneralFunctions_BAL.servicePath))
                {
                    CLS_GeneralFunctions_BAL.servicePath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, CLS_GeneralFunctions_BAL._ServiceExe);
                }
                else if (!CLS_GeneralFunctions_BAL.servicePath.EndsWith(CLS_GeneralFunctions_BAL._ServiceExe, StringComparison.OrdinalIgnoreCase)) { CLS_GeneralFunctions_BAL.servicePath = System.IO.Path.Combine(CLS_GeneralFunctions_BAL.servicePath, CLS_GeneralFunctions_BAL._ServiceExe); }


                // Without this check, sc.exe would register a service that points at a file that
                // is not there.
                if (!System.IO.File.Exists(servicePath))
                {
                    throw new Exception("No se encontró SATProcessService.exe reinstale o actualice a una versión mas actual.");
                }
                using (Process p = new Process())
                {
                    p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    p.StartInfo.FileName = "sc.exe";
                    // sc.exe needs no space before the '=' and one space after it in binpath=,
                    // start= and displayname=. Quotes are removed from the project name and
                    // TipoServicio so they cannot close the quoted displayname early.
                    p.StartInfo.Arguments = "create " + ServiceName + " binpath= \"" + CLS_GeneralFunctions_BAL.servicePath + "\" start= auto "
                        + "displayname= \"SATProcessService (" + (LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectName ?? string.Empty).Replace("\"", string.Empty) + " - " + (CLS_GeneralFunctions_BAL.TipoServicio ?? string.Empty).Replace("\"", string.Empty) + ")\"";
                    // The runas verb asks Windows to run sc.exe elevated, because creating a
                    // service needs administrator rights.
                    p.StartInfo.Verb = "runas";
                    p.Start();
                    // Waiting lets the check below see the result of sc.exe.
                    p.WaitForExit();
                }

                // The exit code of sc.exe is not read. Success is judged only by whether the
                // service can now be found.
                if (!IsServiceInstalled())
                {
                    throw new Exception("El servicio no se a instalado correctamente.\nFavor de reintentar.");
                }
            }
            catch (Exception ex) { throw ex; }
        }

        /// <summary>
        /// Desintala el servicio de control de SATProcess
        /// </summary>
        public static void UninstallService()
        {
            try
            {
                // This check runs before the name is built. It still looks up the project-suffixed
                // name, even though the message names only SATProcess.
                if (!IsServiceInstalled())
                {
                    throw new Exception("El servicio de SATProcess no está instalado en su sistema.");
                }

                string ServiceName = $"{CLS_GeneralFunctions_BAL.ServiceName}${LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode}";
                using (Process p = new Process())
                {
                    p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    p.StartInfo.FileName = "sc.exe";
                    p.StartInfo.Arguments = "delete " + ServiceName;
                    p.StartInfo.Verb = "runas";
                    p.Start();
                    p.WaitForExit();
                }
                // As with install, success is judged by looking up the service again and not by
                // the exit code of sc.exe.
                if (IsServiceInstalled())
                {
                    throw new Exception("Servicio no se ha desinstalado correctamente.\nFavor de reintentar.");
                }
            }
            catch (Exception ex) { throw ex; }
        }

        /// <summary>
        /// Inicia el servicio de SATProcess
        /// </summary>
        public static void StartService()
        {
            try
            {
                if (!IsServiceInstalled())
                {
                    throw new Exception("El servicio de SATProcess no está instalado en su sistema.");
                }

                // The name is built the same way as in InstallService, so start only reaches a
                // service that install created with the current project code.
                string ServiceName = $"{CLS_GeneralFunctions_BAL.ServiceName}${LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode}";
                using (Process p = new Process())
                {
                    p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    p.StartInfo.FileName = "sc.exe";
                    p.StartInfo.Arguments = "start " + ServiceName;
                    p.StartInfo.Verb = "runas";
                    p.Start();
                    // The service state is not checked after sc.exe exits. Callers that need it
                    // can poll IsServiceRunning.
                    p.WaitForExit();
                }
            }
            catch (Exception ex) { throw ex; }
        }

        /// <summary>
        /// Detiene el servicio de SATProcess
        /// </summary>
        public static void StopService()
        {
            try
            {
                if (!IsServiceInstalled())
                {
                    throw new Exception("El servicio de SATProcess no está instalado en su sistema.");
                }

                // The stop request is also not checked afterwards. IsServiceStopped can confirm
                // the final state.
                string ServiceName = $"{CLS_GeneralFunctions_BAL.ServiceName}${LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode}";
                using (Process p = new Process())
                {
                    p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    p.StartInfo.FileName = "sc.exe";
                    p.StartInfo.Arguments = "stop " + ServiceName;
                    p.StartInfo.Verb = "runas";
                    p.Start();
                    p.WaitForExit();
                }
            }
            catch (Exception ex) { throw ex; }
        }

        /// <summary>
        /// Validad si el servicio se encuentra corriendo
        /// </summary>
        /// <returns></returns>
        public static bool IsServiceRunning()
        {
            try
            {
                // Throws instead of returning false when the service is missing, so callers must
                // tell "not installed" apart from "not running".
                if (!IsServiceInstalled())
                {
                    throw new Exception("El servicio de SATProcess no está instalado en su sistema.");
                }
                string ServiceName = $"{CLS_GeneralFunctions_BAL.ServiceName}${LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode}";
                using (ServiceController sc = new ServiceController(ServiceName))
                {
                    // Only Running counts. StartPending, Paused and the other states return false.
                    return (sc.Status == ServiceControllerStatus.Running);
                }
            }
            catch (Exception ex) { throw ex; }
        }

        /// <summary>
        /// Valida si el servicio esta detenido
        /// </summary>
        /// <returns></returns>
        public static bool IsServiceStopped()
        {
            try
            {
                if (!IsServiceInstalled())
                {
                    throw new Exception("El servicio de SATProcess no está instalado en su sistema.");
                }

                string ServiceName = $"{CLS_GeneralFunctions_BAL.ServiceName}${LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode}";
                using (ServiceController sc = new ServiceController(ServiceName))
                {
                    // Only Stopped counts, so a service that is stopping makes both this method
                    // and IsServiceRunning return false.
                    return (sc.Status == ServiceControllerStatus.Stopped);
                }
            }
            catch (Exception ex) { throw ex; }
        }

        /// <summary>
        /// Valida si el servicio esta instalado
        /// </summary>
        /// <returns></returns>
        public static bool IsServiceInstalled()
        {
            try
            {
                // Same project-suffixed name as every other method here.
                string ServiceName = $"{CLS_GeneralFunctions_BAL.ServiceName}${LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode}";
                using (ServiceController sc = new ServiceController(ServiceName))
                {
                    // The constructor alone does not show that the service exists. Reading Status
                    // queries the service manager and throws for an unknown name, and the catch
                    // turns that into false.
                    ServiceControllerStatus status = sc.Status;
                    return true;
                }
            }
            catch (Exception) { return false; }
        }

        /// <summary>
        /// Inicia la aplicación como administrador
        /// </summary>
        public static void StartWindowAsAdministrator(string Parameters)
        {
            try
            {
                // Another copy of the application is started elevated, and the method does not
                // wait for it to finish.
                Process p = new Process();
                p.StartInfo.WindowStyle = ProcessWindowStyle.Normal;
                // A bare file name is used, so where the executable is found depends on how the
                // process is launched and on its current folder.
                p.StartInfo.FileName = "SATProcess.exe";
                // A null parameter string becomes an empty argument list.
                p.StartInfo.Arguments = Parameters ?? string.Empty;
                p.StartInfo.Verb = "runas";
                p.Start();
            }
            catch (Exception ex) { throw ex; }
        }
        #endregion Manejo de Servicio
    }
}
