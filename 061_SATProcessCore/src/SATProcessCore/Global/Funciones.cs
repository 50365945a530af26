/*
 * Static helpers shared across the process. They cover logging to dated text files, the Windows
 * event log and the console, and wrappers that forward file, user and month helpers to an external
 * class of the same name. They also parse and compare versions for stored procedures and installed
 * builds, and check project configuration to produce flags or user-facing warnings. Log and
 * EventLogWriteEntry call each other, so a thread-static flag stops a failing event-log write from
 * looping back. Timestamps come from GetDateTimeNow, which pins them to Mexico central time
 * whatever the host's zone.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security;
using System.Security.AccessControl;
using System.Security.Principal;
using System.Text.RegularExpressions;
using System.Xml;

using SATProcessCore.DataLayer;
using SATProcessCore.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using ServerZeroCore.BusinessLayer;
using SATProcessCore.ProductsService;
using SATProcessCore.BusinessLayer;
using System.Globalization;
using SATProcessCore.Exceptions.Errors;
using Newtonsoft.Json;
using System.Net.NetworkInformation;
using SATProcessCore.BusinessLayer.Service;
using static LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;

namespace SATProcessCore.Global
{
    public static class Funciones
    {
        /// <summary>
        /// Base folder for the dated ServiceLog folders written by the one- and two-argument Log
        /// overloads. It starts as the application base directory. Reassigning it moves only those
        /// logs, because the other paths here use the base directory directly.
        /// </summary>
        public static string ExecPath { get; set; } = AppDomain.CurrentDomain.BaseDirectory;

        /// <summary>
        /// Per-thread reentrancy guard, set while EventLogWriteEntry runs. Its error path calls
        /// Log, which calls EventLogWriteEntry again; the flag makes that nested call return false
        /// instead of recursing. Being thread-static, it never blocks another thread's write.
        /// </summary>
        [ThreadStatic]
        private static bool writingEventLog;

        /// <summary>
        /// Description attribute of an enum value (its name when it has none).
        /// </summary>
        public static string GetEnumDescription(this Enum value)
        {
            return LORVAVEX.EVRERA.Funciones.GetEnumDescription(value);
        }

        /// <summary>
        /// A fresh random GUID in its default hyphenated text form, so repeated calls give distinct
        /// ids.
        /// </summary>
        public static string GenerateId()
        {
            return Guid.NewGuid().ToString();
        }

        #region Methods

        /// <summary>
        /// Writes one line to ServiceLog/LOG/yyyyMMdd.txt under the base directory: timestamp,
        /// entry-type name, the event id in parentheses, then the trimmed message. The finally
        /// block runs even when SaveLogFiles is false and the early return is taken. So the console
        /// echo and the event-log write happen on every call, and only the file append depends on
        /// the setting.
        /// </summary>
        public static void Log(string msg, EventLogEntryType EntryType, int EventId = 0)
        {
            try
            {
                if (!Convert.ToBoolean(global::SATProcessCore.Properties.Settings.Default.SaveLogFiles))
                    return;
                DateTime fechaHoraLocal = GetDateTimeNow();
                string FullLog = string.Format("{0} - {1}({2}): {3}{4}"
                    , fechaHoraLocal.ToString("yyyy-MM-dd HH:mm:ss")
                    , Enum.GetName(EntryType.GetType(), EntryType)
                    , EventId
                    , msg.Trim()
                    , Environment.NewLine);

                var Dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServiceLog", "LOG");
                var File = string.Format("{0}.txt", fechaHoraLocal.ToString("yyyyMMdd"));
                var FilePath = Path.Combine(Dir, File);
                // The daily file's folder is created on demand. The append goes through the
                // timeout-taking wrapper below rather than straight to File.AppendAllText.
                if (!Directory.Exists(Dir)) Directory.CreateDirectory(Dir);
                FileAppendAllText(FilePath, FullLog);
            }
            catch (Exception ex)
            {
                Console.WriteLine(string.Format("Log: {0}", ex.Message));
            }
            finally
            {
                Console.WriteLine(string.Format("Log: {0}. {1}", EntryType.ToString(), msg));
                // The event-log write comes after the console echo. If it fails, it calls back
                // into this method, and the guard flag makes that nested call's own event-log
                // attempt return at once.
                EventLogWriteEntry(msg, EntryType, EventId);
            }
        }
        /// <summary>
        /// Returns true when the entry was written, and false when the guard was already set on
        /// this thread or the write failed. It registers the event source when it does not exist
        /// yet, which on Windows normally needs administrative rights. A failure there lands in the
        /// catch like any other.
        /// </summary>
        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType, int EventId = 0)
        {
            if (writingEventLog)
                return false;
            // Set before any work, so that the Log call in the catch block finds it already set.
            writingEventLog = true;
            try
            {
                var SourceEvent = global::SATProcessCore.Properties.Resources.EventSource;
                if (!EventLog.SourceExists(SourceEvent))
                    EventLog.CreateEventSource(SourceEvent, SourceEvent);
                using (EventLog eventLog = new EventLog(global::SATProcessCore.Properties.Resources.EventRegisterName)
                {
                    Source = global::SATProcessCore.Properties.Resources.EventSource,
                    Log = global::SATProcessCore.Properties.Resources.EventRegisterName,
                })
                    eventLog.WriteEntry(msg, EntryType, EventId);
                return true;
            }
            catch (Exception ex)
            {
                // This Log call re-enters EventLogWriteEntry, which returns false immediately
                // because the flag is still set. The flag is cleared only in finally, after this
                // call returns.
                Log(string.Format("Error al escribir en registro de eventos de windows. {0}", ex.Message), EntryType);
                return false;
            }
            finally
            {
                writingEventLog = false;
            }
        }

        /// <summary>
        /// The user, file, process and month helpers here only forward to the identically named
        /// class in an external helper namespace. Callers need only reference this class.
        /// </summary>
        public static string GetWindowsCurrentUserName()
        {
            return ServerZeroCore.Global.Funciones.GetWindowsCurrentUserName();
        }
        public static List<string> GetWindowsUsersNames()
        {
            return ServerZeroCore.Global.Funciones.GetWindowsUsersNames();
        }
        /// <summary>
        /// The three file helpers pass a default timeout of 10000 to the external helpers; the unit
        /// and the retry behaviour are defined there.
        /// </summary>
        public static void FileAppendAllText(string FilePath, string Content, double TimeOut = 10000d)
        {
            ServerZeroCore.Global.Funciones.FileAppendAllText(FilePath, Content, TimeOut);
        }
        public static void FileWriteAllText(string FilePath, string Content, double TimeOut = 10000d)
        {
            ServerZeroCore.Global.Funciones.FileWriteAllText(FilePath, Content, TimeOut);
        }
        public static string FileReadAllText(string FilePath, double TimeOut = 10000d)
        {
            return ServerZeroCore.Global.Funciones.FileReadAllText(FilePath, TimeOut);
        }

        /// <summary>
        /// Appends a timestamped line to Service_Log.txt in a ServiceLog subfolder under ExecPath,
        /// named for the current Mexico-time day. Unlike the three-argument overload, nothing
        /// reaches the console or event log unless writing fails. A disabled SaveLogFiles setting
        /// makes it do nothing at all.
        /// </summary>
        public static void Log(string Message)
        {
            try
            {
                DateTime fechaHoraLocal = GetDateTimeNow();
                string headerText = string.Format("{0:yyyy-MM-dd HH:mm:sss fff}", fechaHoraLocal);
                if (!Convert.ToBoolean(global::SATProcessCore.Properties.Settings.Default.SaveLogFiles))
                    return;
                var ServiceLogFolder = Path.Combine(ExecPath, "ServiceLog", string.Format("{0:yyyy-MM-dd}", fechaHoraLocal));
                if (!Directory.Exists(ServiceLogFolder))
                    Directory.CreateDirectory(ServiceLogFolder);
                var LogFile = Path.Combine(ServiceLogFolder, string.Format("Service_Log.txt"));
                var LogText = headerText + " - " + Message + Environment.NewLine;

                File.AppendAllText(LogFile, LogText);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        /// <summary>
        /// Same as Log(string), except the file is the caller's FileName plus .txt. Separate
        /// streams can therefore share one day folder.
        /// </summary>
        public static void Log(string Message, string FileName)
        {
            try
            {
                DateTime fechaHoraLocal = GetDateTimeNow();
                string headerText = string.Format("{0:yyyy-MM-dd HH:mm:sss fff}", fechaHoraLocal);
                if (!Convert.ToBoolean(global::SATProcessCore.Properties.Settings.Default.SaveLogFiles))
                    return;
                var ServiceLogFolder = Path.Combine(ExecPath, "ServiceLog", string.Format("{0:yyyy-MM-dd}", fechaHoraLocal));
                if (!Directory.Exists(ServiceLogFolder))
                    Directory.CreateDirectory(ServiceLogFolder);
                var LogFile = Path.Combine(ServiceLogFolder, FileName + ".txt");
                var LogText = headerText + " - " + Message + Environment.NewLine;

                File.AppendAllText(LogFile, LogText);
            }
            catch (Exception ex)
            {
                Console.WriteLine("LOG: " + ex.Message);
            }
        }

        public static string GetProcessUserName(int ProcessId)
        {
            return ServerZeroCore.Global.Funciones.GetProcessUserName(ProcessId);
        }                

        /// <summary>
        /// Version of the entry assembly. When Assembly.GetEntryAssembly returns null or the lookup
        /// throws, the hard-coded fallback string is returned instead.
        /// </summary>
        public static string GetVersion()
        {
            try
            {
                var assembly = Assembly.GetEntryAssembly();
                if (assembly != null)
                    return assembly.GetName().Version.ToString();
                else
                    return "5.2.3.4";
            }
            catch
            {
                return "5.2.3.4";
            }
        }

        public static string GetMonthString(int month)
        {
            return ServerZeroCore.Global.Funciones.GetMonthString(month);
        }

        /// <summary>
        /// Each *.date file in TEMP/TASKEXEC names a task by its file name without extension. That
        /// task's execution record is loaded through CLS_Execution_BAL, and if Executing is true it
        /// is set false and saved back. A missing folder or no files returns early, a failure on
        /// one file skips just that file, and any other failure is swallowed.
        /// </summary>
        public static void ResetExecutionStatus()
        {
            try
            {
                DirectoryInfo tempDir = new DirectoryInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP", "TASKEXEC"));
                if (!tempDir.Exists)
                    return;
                FileInfo[] tempFiles = tempDir.GetFiles("*.date");
                if (tempFiles.Length == 0)
                    return;
                CLS_Execution_BAL ExecBal = new CLS_Execution_BAL();
                foreach (FileInfo tempFile in tempFiles)
                {
                    try
                    {
                        string TaskKey = Path.GetFileNameWithoutExtension(tempFile.Name);
                        var execInfo = ExecBal.LoadFile(TaskKey);
                        if (!execInfo.Executing)
                            continue;
                        execInfo.Executing = false;
                        ExecBal.SaveFile(execInfo);
                    }
                    catch
                    {
                        continue;
                    }
                }
            }
            catch
            {
                return;
            }
        }

        /// <summary>
        /// Reads the version recorded for a stored procedure through the data layer.
        /// StoredProcedureRequiresUpdate compares it with the tag embedded in new procedure text.
        /// </summary>
        public static string GetStoredProcedureVersion(string sp_name, string connection_string)
        {
            CLS_Funciones_DAL oDAL = new CLS_Funciones_DAL();
            return oDAL.GetSPVersion(sp_name, connection_string);
        }

        public static string GetVersionFromText(string text)
        {
            if (string.IsNullOrWhiteSpace(text))
                return "";
            string Regex = @"\[VERSION=\d+\.\d+\.\d+\.\d+\]";
            var rx = new Regex(Regex);
            var match = rx.Match(text.Trim());
            if (match != null && match.Success)
                return match.Value.Replace("[VERSION=", "").Replace("]", "");
            return "";
        }

        public static bool RequireVersionUpdate(string current_version, string new_version)
        {
            if (string.IsNullOrWhiteSpace(current_version) && string.IsNullOrWhiteSpace(new_version))
                return false;
            if (string.IsNullOrWhiteSpace(current_version))
                return true;
            if (string.IsNullOrWhiteSpace(new_version))
                return false;

            Version currentParsed, newParsed;
            if (Version.TryParse(current_version.Trim(), out currentParsed) && Version.TryParse(new_version.Trim(), out newParsed))
                return newParsed > currentParsed;

            // Fallback when either string is not a valid Version. A one-row DataTable is filtered
            // with [new_version] > 'current', which compares the two as strings rather than
            // numbers, so "b" against "a" returns true. Single quotes in current_version are
            // doubled so they stay inside the filter's string literal.
            using (var dt = new DataTable())
            {
                dt.Columns.Add("new_version", typeof(string));
                dt.Rows.Add(new_version.Trim());

                var rows_found = dt.Select(string.Format("[new_version] > '{0}'", current_version.Trim().Replace("'", "''")));
                return rows_found.Length > 0;
            }
        }

        /// <summary>
        /// A blank recorded version with a tagged new text yields true, while untagged new text
        /// always yields false, whatever is recorded.
        /// </summary>
        public static bool StoredProcedureRequiresUpdate(string sp_name, string sp_text, string connection_string)
        {
            string CurrentVersion = GetStoredProcedureVersion(sp_name, connection_string);
            string NewVersion = GetVersionFromText(sp_text);
            return RequireVersionUpdate(CurrentVersion, NewVersion);
        }

        /// <summary>
        /// Doubles single quotes so the value can sit inside a SQL string literal: d'x becomes
        /// d''x. A null argument throws NullReferenceException.
        /// </summary>
        public static string SQLFormatText(string nombreReceptor)
        {
            return nombreReceptor.Replace("'", "''");
        }

        /// <summary>
        /// Month name of the date's month in the es-MX culture. GeyMonthValue below parses such
        /// names back using es-ES.
        /// </summary>
        public static string GetMonthName(DateTime fechaEmision)
        {
            DateTimeFormatInfo formatInfo = new CultureInfo("es-MX", false).DateTimeFormat;
            return formatInfo.GetMonthName(fechaEmision.Month);
        }

        /// <summary>
        /// Parses a full month name in the es-ES culture and returns its number from 1 to 12; the
        /// Spanish name of March yields 3. Input that is not a full month name in that culture
        /// throws FormatException.
        /// </summary>
        public static int GeyMonthValue(string Month)
        {
            var Date = DateTime.ParseExact(Month, "MMMM", new CultureInfo("es-ES"));
            return Date.Month;
        }

        /// <summary>
        /// Walks the node's descendants depth-first, children before parents, and registers each
        /// one's prefix and namespace URI whenever either is non-blank. The node passed in is not
        /// registered itself. A node in a default namespace contributes an empty prefix with its
        /// URI.
        /// </summary>
        public static void AddXmlNamespaces(XmlNode nodes, XmlNamespaceManager namespaceManager)
        {
            foreach (XmlNode node in nodes)
            {
                if (node.HasChildNodes)
                    AddXmlNamespaces(node, namespaceManager);
                if (!string.IsNullOrWhiteSpace(node.Prefix) || !string.IsNullOrWhiteSpace(node.NamespaceURI))
                    namespaceManager.AddNamespace(node.Prefix, node.NamespaceURI);
            }
        }

        /// <summary>
        /// Current time in Mexico central time, independent of the machine's zone (found by its
        /// Windows id, or by its IANA id where the zones go by those, as under Mono).
        /// </summary>
        public static DateTime GetDateTimeNow()
        {
            TimeZoneInfo infoZona;
            // The Windows id is tried first, and only TimeZoneNotFoundException triggers the IANA
            // lookup. If both ids are missing, the second lookup's exception propagates to the
            // caller.
            try { infoZona = TimeZoneInfo.FindSystemTimeZoneById("Central Standard Time (Mexico)"); }
            catch (TimeZoneNotFoundException) { infoZona = TimeZoneInfo.FindSystemTimeZoneById("America/Mexico_City"); }
            return TimeZoneInfo.ConvertTime(DateTime.Now.ToUniversalTime(), TimeZoneInfo.Utc, infoZona);
        }
        #endregion

        /// <summary>
        /// True only when all three configuration files exist in the application base directory.
        /// The check stops at the first missing one.
        /// </summary>
        public static bool VerifyRequiredFiles()
        {
            string PermisosFileName = "Permisos.cfg";
            string SettingsFileName = "DownloadServiceSettings.xml";
            string SysFileName = "Lorvavex.sys";
            // This local is named Path and hides System.IO.Path, hence the fully qualified calls
            // below.
            string Path = AppDomain.CurrentDomain.BaseDirectory;

            return File.Exists(System.IO.Path.Combine(Path, PermisosFileName))
                && File.Exists(System.IO.Path.Combine(Path, SettingsFileName))
                && File.Exists(System.IO.Path.Combine(Path, SysFileName));
        }

        /// <summary>
        /// Sets three flags on the project from its own database. fiel is false when there is no
        /// FIEL record or when today, by the machine's local clock, is on or after ValidoHasta, so
        /// the expiry day already counts as expired. ciec is true when a SAT password is stored.
        /// path requires the emitted and received invoice folders and the ZIP download folder. Any
        /// exception is swallowed, leaving whichever flags were already assigned.
        /// </summary>
        public static void VerifyResources(global::SATProcessCore.EntityObjects.Permissions.Project project)
        {
            try
            {
                CLS_FielTemporal_BAL FielTemporalBAL = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.CLS_FielTemporal_BAL(project.EbookConnectionString);
                CLS_FielTemporalInfo FielTemporalInfo = null;
                FielTemporalInfo = FielTemporalBAL.GetFIELInfo();
                if (FielTemporalInfo == null || DateTime.Now.Date >= FielTemporalInfo.ValidoHasta.Date)
                    project.fiel = false;
                else
                    project.fiel = true;

                global::SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL ConfigBAL = new global::SATProcessCore.BusinessLayer.CLS_GeneralConfig_BAL(project.EbookConnectionString);
                global::SATProcessCore.EntityObjects.CLS_GeneralConfig_Info config = ConfigBAL.GetGeneralConfigInfo();

                project.ciec = !string.IsNullOrWhiteSpace(config.ContrasenaSAT);
                project.path = !string.IsNullOrWhiteSpace(config.FolderFacturasEmitidas) &&
                               !string.IsNullOrWhiteSpace(config.FolderFacturasRecibidas) &&
                               !string.IsNullOrWhiteSpace(config.DownloadZipPath);
            }
            catch
            { }
        }

        /// <summary>
        /// Returns an empty string when access is allowed, otherwise a user-facing Spanish warning,
        /// and a central project always passes. Otherwise a missing add-on takes precedence over
        /// missing monitoring permission, and a blank CentralConnectionString is reported only when
        /// neither applies. For example, IsCentral false, HasSatProcess true, IsMonitorable true
        /// and an empty connection string yield the centralized-connection message.
        /// </summary>
        public static string VerifyConnection(bool IsCentral, bool IsMonitorable, bool HasSatProcess, string CentralConnectionString)
        {
            try
            {
                string messageWarning = string.Empty;
                if (IsCentral)
                    return messageWarning;

                if (!HasSatProcess)
                    messageWarning = "Lo sentimos, no cuenta con el complemento “SatProcess”. Le invitamos a instalar dicho complemento en un proyecto nuevo para que puede disfrutar de las funcionalidades que este nos brinda.";
                else if (!IsCentral && !IsMonitorable)
                    messageWarning = "Lo sentimos este proyecto no cuenta con los permisos para poder acceder a las funcionalidades de esta ventana.";

                if (string.IsNullOrWhiteSpace(messageWarning) && string.IsNullOrWhiteSpace(CentralConnectionString))
                    messageWarning = "Lo sentimos, no se encontró la conexión al proyecto centralizado.";

                return messageWarning;
            }
            catch (Exception ex)
            {
                // Rethrows as a plain Exception with the method name prefixed. The original
                // exception is not attached as the inner exception.
                throw new Exception("VerifyConnection : " + ex.Message);
            }
        }

        /// <summary>
        /// Verifica si la Versión ocupa Actualizarse
        /// </summary>
        /// <param name="ProjectPermission"></param>
        /// <returns></returns>
        public static string VerifyVersion(global::SATProcessCore.EntityObjects.Permissions.ProjectPermission ProjectPermission)
        {
            try
            {
                string messageWarning = string.Empty;
                if (ProjectPermission == null)
                    return messageWarning;

                // The installed version is read from the central project's database. A null
                // permission or no record there means no warning.
                var currentVersionBAL = new CLS_SatelliteBAL() { ConnectionString = ProjectPermission.ProjectConfig.CentralConnectionString };
                var currentInstalledVersion = currentVersionBAL.GetSatellite(global::SATProcessCore.Properties.Resources.ProgramName);

                if (currentInstalledVersion == null)
                    return messageWarning;

                Version versionInstalada = null;
                Version versionActualizar = null;
                CLS_ProductoInfo productoUpdateInfo = null;

                var satelliteServiceBAL = new CLS_ProductsProcessService();
                string msgToWS = string.Empty;
                // Central projects query the product catalogue with the global license serial and
                // project code, and only they get the extra instructions in msgToWS. Other
                // projects use their own license and central project id.
                if (ProjectPermission.ProjectConfig.IsCentral)
                {
                    productoUpdateInfo = satelliteServiceBAL.GetProductos(LORVAVEX.EVRERA.GLOBAL.CONFIG.LicenseSerial, Convert.ToInt32(LORVAVEX.EVRERA.GLOBAL.CONFIG.ProjectCode)).ToList().Find(x => x.Nombre == global::SATProcessCore.Properties.Resources.ProgramName);
                    msgToWS = "Diríjase al apartado de productos, localice el producto denominado SATProcess y posteriormente realice un clic en el apartado \"Actualizar\".";
                }
                else
                    productoUpdateInfo = satelliteServiceBAL.GetProductos(ProjectPermission.ProjectConfig.License, ProjectPermission.ProjectConfig.CentralProjectId).ToList().Find(x => x.Nombre == global::SATProcessCore.Properties.Resources.ProgramName);

                if (productoUpdateInfo == null)
                    return string.Empty;

                versionInstalada = new Version(currentInstalledVersion.Version);
                versionActualizar = new Version(productoUpdateInfo.Version);

                if (versionActualizar > versionInstalada)
                    messageWarning = "Hay una nueva actualización de SatProcess disponible. Actualiza la versión " + versionInstalada.ToString() + " a la versión " + versionActualizar.ToString() + "." + Environment.NewLine + msgToWS;

                return messageWarning;
            }
            catch (Exception ex)
            {
                throw new Exception("VerifyVersion : " + ex.Message);
            }
        }
    }
}
