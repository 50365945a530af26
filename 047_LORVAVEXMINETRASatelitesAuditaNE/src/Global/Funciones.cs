/*
 * Static helpers for a Windows program: random IDs, text and Windows event-log logging, file I/O
 * with retries, and lookups of the current or a process's Windows user. The severity Log writes a
 * dated line under the base directory's LOG folder through FileAppendAllText, then always echoes
 * it to the console and the event log. If EventLogWriteEntry fails, it calls back into Log, and a
 * per-thread flag stops that loop after one round. The file helpers retry a failing call every
 * millisecond until a timeout passes, then rethrow the last error. The two plain Log overloads
 * write under ExecPath's ServiceLog folder without retry and only report their own failures to the
 * console.
 */
using System;
using System.Linq;
using System.Threading;

using Evrera.Logic.Clases;
using Evrera.CorporateConfig;

using MinetraData.SharedStructures;

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Service;

using Ionic.Zip;
using Oracle.ManagedDataAccess.Client;
using System.IO;
using DevExpress.XtraEditors;
using System.Management;
using System.Diagnostics;
using System.Security.Principal;
using System.Web.Services.Description;
using System.ServiceProcess;
using System.Web;

namespace Global
{
    public static class Funciones
    {
        /// <summary>
        /// Path.Combine with a single argument returns it unchanged, so this starts as the base
        /// directory. Only the plain Log overloads read it; the severity Log always uses the base
        /// directory.
        /// </summary>
        public static string ExecPath { get; set; } = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory);

        /// <summary>
        /// Set for the length of one EventLogWriteEntry call on the current thread. It lets the
        /// error path through Log reach EventLogWriteEntry again without recursing forever, and
        /// other threads keep their own copy.
        /// </summary>
        [ThreadStatic]
        private static bool writingEventLog;

        /// <summary>
        /// Builds a new Random from the seed on every call, so the same seed gives the same letter
        /// each time; with the default of 0 every call returns one fixed letter.
        /// </summary>
        public static char GetRandomLetter(Int32 Seed = 0)
        {
            return GetRandomLetter(new Random(Seed));
        }

        public static char GetRandomLetter(Random rnd)
        {
            // 65 is 'A' and Next(26) yields 0 to 25, so this is 'A' to 'Z'. For example,
            // Next(26)=2 gives 'C', and Next(100)=37 then picks lowercase 'c'.
            char uLetter = (char)(65 + rnd.Next(26));

            return Convert.ToChar(rnd.Next(100) >= 50 ? 
                uLetter.ToString() : 
                uLetter.ToString().ToLower());
        }

        public static string GenerateId()
        {
            // Sleeping 1 ms moves the clock forward, so back-to-back calls on one thread get a
            // different millisecond for the timestamp suffix; the seed does not come from the
            // clock, so calls on two threads in the same millisecond get different letters.
            System.Threading.Thread.Sleep(1);
            // The seed comes from a fresh Guid's hash, so separate calls do not share a sequence.
            Random rnd = new Random(Guid.NewGuid().GetHashCode());

            // Three letters plus a 17-digit local timestamp gives a 20-character ID. ToUpper
            // undoes the random lowercase choice, so the letters always come out uppercase.
            return string.Format("{0}{1}{2}{3}",
                GetRandomLetter(rnd),
                GetRandomLetter(rnd),
                GetRandomLetter(rnd),
                DateTime.Now.ToString("yyyyMMddHHmmssfff")).ToUpper();
        }

        /// <summary>
        /// Escritura en el registro de eventos usando archivos TXT con el siguiente formato: aaaammdd.txt
        /// </summary>
        public static void Log(string msg, EventLogEntryType EntryType, int EventId = 0)
        {
            try
            {
                // The line looks like "yyyy-MM-dd HH:mm:ss - Warning(5): text", with the enum name
                // of the severity and the event id in brackets.
                string evMsg = string.Format("{0} - {1}({2}): {3}{4}" ,
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"),
                    Enum.GetName(EntryType.GetType(), EntryType),
                    EventId,
                    msg.Trim(),
                    Environment.NewLine);

                string logFolderName    = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "LOG");
                // A new file is started per local calendar day.
                string logFileName      = string.Format("{0}.txt", DateTime.Now.ToString("yyyyMMdd"));
                string logFilePath      = System.IO.Path.Combine(logFolderName, logFileName);

                // Crear el directorio
                if (!Directory.Exists(logFolderName))
                    Directory.CreateDirectory(logFolderName);

                FileAppendAllText(logFilePath, evMsg);

                // The finally block still runs after this return, so the console echo and
                // event-log write happen on success as well as on failure.
                return;
            }
            catch(Exception exp)
            {
                Console.WriteLine(string.Format("Log: {0}", exp.Message));
            }
            finally
            {
                Console.WriteLine(string.Format("Log: {0}. {1}", EntryType.ToString(), msg));

                // When this is reached from EventLogWriteEntry's own catch, the thread-static flag
                // is still set and the call returns false at once.
                EventLogWriteEntry(msg, EntryType, EventId);
            }
        }

        public static bool EventLogWriteEntry(string msg, EventLogEntryType EntryType, int EventId = 0)
        {
            // This guard is reached on re-entry from Log while an earlier call on this thread is
            // still in progress.
            if (writingEventLog) return false;

            writingEventLog = true;

            try
            {
                // Creating a source registers it with the system and usually needs administrator
                // rights; any failure falls to the catch below.
                if (!EventLog.SourceExists("SourceAuditaNet"))
                    EventLog.CreateEventSource("SourceAuditaNet", "LogAuditaNet");

                using (EventLog oLog = new EventLog("LogAuditaNet"))
                {
                oLog.Source = "SourceAuditaNet";
                oLog.Log = "LogAuditaNet";
                oLog.WriteEntry(msg, EntryType, EventId);
                }

                return true;
            }
            catch(Exception exp)
            {
                // The failure is written to the text log; Log's finally then calls back here,
                // which returns at the guard.
                Log(string.Format("Error al escribir en registro de eventos de windows. {0}", exp.Message), EntryType);

                return false;
            }
            finally
            {
                // The flag is cleared on every exit path, so the next top-level call can write
                // again.
                writingEventLog = false;
            }
        }

        public static string GetWindowsCurrentUserName()
        {
            try { return WindowsIdentity.GetCurrent().Name; }

            catch (Exception exp) { throw new Exception(string.Format("GetWindowsCurrentUserName: {0}", exp.Message)); }
        }

        public static void SaveCurrentWinUser(string dir)
        {
            try
            {
                string TempFolder = System.IO.Path.Combine(dir, "TEMP");

                if (!Directory.Exists(TempFolder)) Directory.CreateDirectory(TempFolder);

                // Overwrites the file with just the current user name, creating the TEMP subfolder
                // first if needed.
                FileWriteAllText(System.IO.Path.Combine(TempFolder, "UserToExecApps.txt"), GetWindowsCurrentUserName());
            }
            catch (Exception exp) { throw new Exception(string.Format("SaveCurrentWinUser: {0}", exp.Message)); }
        }

        /// <summary>
        /// TimeOut is in milliseconds. Because elapsed time starts at 0 and TimeOut is clamped to
        /// at least 0, at least one write attempt is always made.
        /// </summary>
        public static void FileAppendAllText(string FilePath, string Content, double TimeOut = 10000)
        {
            double elapsedTime = 0;

            if (TimeOut < 0) TimeOut = 0;

            DateTime? uTime = DateTime.Now;

            Exception wException = new Exception(string.Format("No fue posible escribir en el archivo: {0}", FilePath));
            
            while(elapsedTime <= TimeOut)
            {
                try
                {
                    File.AppendAllText(FilePath, Content);
                    return;
                }
                catch (Exception exp)
                {
                    wException = exp;
                    System.Threading.Thread.Sleep(1);

                    continue;
                }
                finally
                {
                    // Elapsed time is measured from the start of the method after each attempt, so
                    // the loop ends once the total, including the 1 ms sleeps, exceeds TimeOut.
                    elapsedTime = (DateTime.Now - uTime)?.TotalMilliseconds ?? 0;
                }
            }

            // The exception thrown here is the one from the last failed attempt.
            throw wException;
        }

        /// <summary>
        /// Same retry loop as FileAppendAllText, but each attempt replaces the whole file.
        /// </summary>
        public static void FileWriteAllText(string FilePath, string Content, double TimeOut = 10000)
        {
            double elapsedTime = 0;

            if (TimeOut < 0) TimeOut = 0;

            DateTime? uTime = DateTime.Now;

            Exception wException = new Exception(string.Format("No fue posible leer el archivo: {0}", FilePath));

            while (elapsedTime <= TimeOut)
            {
                try
                {
                    File.WriteAllText(FilePath, Content);
                    return;
                }
                catch (Exception exp)
                {
                    wException = exp;
                    System.Threading.Thread.Sleep(1);

                    continue;
                }
                finally
                {
                    elapsedTime = (DateTime.Now - uTime)?.TotalMilliseconds ?? 0;
                }
            }

            throw wException;
        }

        /// <summary>
        /// Same retry loop, for reading; it returns the file's contents from the first attempt that
        /// succeeds.
        /// </summary>
        public static string FileReadAllText(string FilePath, double TimeOut = 10000)
        {
            double elapsedTime = 0;

            if (TimeOut < 0) TimeOut = 0;

            DateTime? uTime = DateTime.Now;

            Exception wException = new Exception(string.Format("No fue posible leer el archivo: {0}", FilePath));

            while (elapsedTime <= TimeOut)
            {
                try
                {
                    return File.ReadAllText(FilePath);
                }
                catch (Exception exp)
                {
                    wException = exp;
                    System.Threading.Thread.Sleep(1);

                    continue;
                }
                finally
                {
                    elapsedTime = (DateTime.Now - uTime)?.TotalMilliseconds ?? 0;
                }
            }

            throw wException;
        }

        /// <summary>
        /// Escritura en archivo de log.
        /// Los archivos son escritos en el directorio ServiceLog en el mismo directorio del Servicio.
        /// </summary>
        public static void Log(string Message)
        {
            try
            {
                string FolderLog = System.IO.Path.Combine(ExecPath, "ServiceLog");

                if (!Directory.Exists(FolderLog)) Directory.CreateDirectory(FolderLog);

                // Unlike the severity Log, this writes directly with no retry. The timestamp
                // carries milliseconds.
                string filePath = System.IO.Path.Combine(FolderLog, string.Format("Service_Log_{0}.txt", DateTime.Now.ToString("yyyyMMdd")));
                string MessageToWrite = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), Message, Environment.NewLine);

                File.AppendAllText(filePath, MessageToWrite);
            }
            catch(Exception exp)
            {
                Console.WriteLine("LOG: " + exp.Message);
            }
        }

        public static void Log(string Message, string FileName)
        {
            try
            {
                string FolderLog = System.IO.Path.Combine(ExecPath, "ServiceLog");

                if (!Directory.Exists(FolderLog)) Directory.CreateDirectory(FolderLog);

                // The caller's name comes first: FileName "Audit" gives a file named Audit_
                // followed by the yyyyMMdd date and .txt.
                string filePath = System.IO.Path.Combine(FolderLog, string.Format("{1}_{0}.txt", DateTime.Now.ToString("yyyyMMdd"), FileName));
                string MessageToWrite = string.Format("{0} - {1}{2}", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss fff"), Message, Environment.NewLine);

                File.AppendAllText(filePath, MessageToWrite);
            }
            catch (Exception exp)
            {
                Console.WriteLine("LOG: " + exp.Message);
            }
        }

        /// <summary>
        /// Mediante la existencia del archivo MinetraCorp.sys dentro del directorio de ejecución
        /// se determina si el producto es multiempresa, en caso de que no exista, se considera que el producto es multigiro
        /// </summary>
        public static bool EsMultiEmpresa()
        {
            try
            {
                // Only the file's existence is checked, never its contents; File.Exists returns
                // false instead of throwing for most access problems.
                return File.Exists(Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "MinetraCorp.sys"));
            }

            catch(Exception exp) { throw new Exception("EsMultiEmpresa: " + exp.Message); }
        }

        public static string GetProcessUserName(int ProcessId)
        {
            try
            {
                // Queries Win32_Process through WMI for the single process with this id. The id is
                // an int, so it drops straight into the query text.
                using (ManagementObjectSearcher  oMgt = new ManagementObjectSearcher(string.Format("Select * From Win32_process Where ProcessID = {0}", ProcessId)))
                using (ManagementObjectCollection ret = oMgt.Get())
                {

                // A missing process gives null rather than an error.
                if (ret.Count <= 0) return null;

                foreach (ManagementObject mo in ret)
                {
                    try 
                    {
                        // GetOwner fills this array in place: index 0 receives the user and index
                        // 1 the domain.
                        String[] argList = new string[] { string.Empty, string.Empty };

                        if (Convert.ToInt32(mo.InvokeMethod("GetOwner", argList)) == 0)
                            return string.Format(@"{0}\{1}", argList[1].ToString(), argList[0].ToString());
                    }
                    catch (Exception exp) { Console.WriteLine("GetProcessUserName: " + exp.Message); }
                }

                return null;
                }
            }
            catch (Exception exp)
            {
                throw new Exception("GetProcessUserName: " + exp.Message);
            }
        }
    }
}
