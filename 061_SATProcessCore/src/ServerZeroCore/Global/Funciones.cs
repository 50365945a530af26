using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Management;
using System.Security.Principal;
using ServerZeroCore.EntityObjects;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.Global
{
    /// <summary>
    /// File access with retries, Windows user look-ups and the date rules of weekly and monthly
    /// schedules.
    /// </summary>
    public static class Funciones
    {
        #region Archivos
        /// <summary>
        /// TimeOut is in milliseconds; the write is retried until it succeeds or the time is used
        /// up, and then the last error is thrown.
        /// </summary>
        public static void FileAppendAllText(string FilePath, string Content, double TimeOut = 10000)
        {
            Retry(() => { File.AppendAllText(FilePath, Content); return true; }, TimeOut);
        }

        public static void FileWriteAllText(string FilePath, string Content, double TimeOut = 10000)
        {
            Retry(() => { File.WriteAllText(FilePath, Content); return true; }, TimeOut);
        }

        public static string FileReadAllText(string FilePath, double TimeOut = 10000)
        {
            return Retry(() => File.ReadAllText(FilePath), TimeOut);
        }

        private static T Retry<T>(Func<T> action, double TimeOut)
        {
            if (TimeOut < 0) TimeOut = 0;
            DateTime start = DateTime.Now;
            while (true)
            {
                try
                {
                    return action();
                }
                catch (Exception)
                {
                    if ((DateTime.Now - start).TotalMilliseconds > TimeOut)
                        throw;
                    System.Threading.Thread.Sleep(1);
                }
            }
        }
        #endregion

        #region Usuarios
        public static string GetWindowsCurrentUserName()
        {
            try { return WindowsIdentity.GetCurrent().Name; }
            catch (Exception) { return string.Format(@"{0}\{1}", Environment.UserDomainName, Environment.UserName); }
        }

        /// <summary>
        /// Local user accounts as DOMAIN\user; where WMI is not available, the current user only.
        /// </summary>
        public static List<string> GetWindowsUsersNames()
        {
            List<string> names = new List<string>();
            try
            {
                using (ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT Domain, Name FROM Win32_UserAccount WHERE LocalAccount = True"))
                {
                    foreach (ManagementObject user in searcher.Get())
                        names.Add(string.Format(@"{0}\{1}", user["Domain"], user["Name"]));
                }
            }
            catch (Exception)
            {
                names.Clear();
            }
            if (names.Count == 0)
                names.Add(GetWindowsCurrentUserName());
            return names;
        }

        /// <summary>
        /// Owner of the process as DOMAIN\user, or null when it cannot be told.
        /// </summary>
        public static string GetProcessUserName(int ProcessId)
        {
            try
            {
                using (ManagementObjectSearcher searcher = new ManagementObjectSearcher(string.Format("SELECT * FROM Win32_Process WHERE ProcessID = {0}", ProcessId)))
                {
                    foreach (ManagementObject process in searcher.Get())
                    {
                        string[] owner = new string[] { string.Empty, string.Empty };
                        if (Convert.ToInt32(process.InvokeMethod("GetOwner", owner)) == 0)
                            return string.Format(@"{0}\{1}", owner[1], owner[0]);
                    }
                }
            }
            catch (Exception)
            {
                if (ProcessId == System.Diagnostics.Process.GetCurrentProcess().Id)
                    return GetWindowsCurrentUserName();
            }
            return null;
        }
        #endregion

        /// <summary>
        /// Spanish month name with a capital first letter, e.g. 1 gives "Enero".
        /// </summary>
        public static string GetMonthString(int month)
        {
            string name = new CultureInfo("es-MX").DateTimeFormat.GetMonthName(month);
            return string.IsNullOrEmpty(name) ? string.Empty : char.ToUpper(name[0]) + name.Substring(1);
        }

        #region Programación
        private static DateTime At(DateTime day, DateTime time)
        {
            return new DateTime(day.Year, day.Month, day.Day, time.Hour, time.Minute, time.Second);
        }

        /// <summary>
        /// Week days of the task; the day of its Date when it names none.
        /// </summary>
        private static DayOfWeek[] WeekDays(CLS_ScheduledTask_Info task)
        {
            return task.DaysOfWeek.Length > 0 ? task.DaysOfWeek : new DayOfWeek[] { task.Date.DayOfWeek };
        }

        /// <summary>
        /// Latest run at or before Now on one of the task's week days, at the task's time.
        /// </summary>
        public static DateTime GetLastExecutionDateByWeek(DateTime Now, CLS_ScheduledTask_Info task)
        {
            DayOfWeek[] days = WeekDays(task);
            for (int i = 0; i <= 7; i++)
            {
                DateTime candidate = At(Now.Date.AddDays(-i), task.Time);
                if (days.Contains(candidate.DayOfWeek) && candidate <= Now)
                    return candidate;
            }
            return DateTime.MinValue;
        }

        /// <summary>
        /// Runs on the task's week days that follow LastExecution within Frequency weeks, from
        /// From on. LastExecution itself is included only when includeLastExecution is set.
        /// </summary>
        public static List<DateTime> GetNextExecutionDatesByWeekDays(DateTime From, DateTime LastExecution, CLS_ScheduledTask_Info task, bool includeLastExecution)
        {
            DayOfWeek[] days = WeekDays(task);
            DateTime end = LastExecution.Date.AddDays(7 * task.Frequency).AddDays(1);
            List<DateTime> dates = new List<DateTime>();
            for (DateTime day = LastExecution.Date; day < end; day = day.AddDays(1))
            {
                DateTime candidate = At(day, task.Time);
                if (!days.Contains(candidate.DayOfWeek) || candidate < From)
                    continue;
                if (candidate > LastExecution || (includeLastExecution && candidate == LastExecution))
                    dates.Add(candidate);
            }
            return dates;
        }

        /// <summary>
        /// Days of one month on which the task runs: its days of month (or the day of its Date)
        /// for specific-day rules, or the first to fourth or last of its week day.
        /// </summary>
        private static List<DateTime> MonthDates(int year, int month, CLS_ScheduledTask_Info task)
        {
            int daysInMonth = DateTime.DaysInMonth(year, month);
            List<DateTime> dates = new List<DateTime>();
            DayOfWeek weekDay = WeekDays(task)[0];
            switch (task.MonthRule)
            {
                case eReglasMensuales.PrimerDia:
                case eReglasMensuales.SegundoDia:
                case eReglasMensuales.TercerDia:
                case eReglasMensuales.CuartoDia:
                    int first = Enumerable.Range(1, 7).First(d => new DateTime(year, month, d).DayOfWeek == weekDay);
                    dates.Add(new DateTime(year, month, first + 7 * ((int)task.MonthRule - 1)));
                    break;
                case eReglasMensuales.UltimoDia:
                    int last = Enumerable.Range(daysInMonth - 6, 7).Last(d => new DateTime(year, month, d).DayOfWeek == weekDay);
                    dates.Add(new DateTime(year, month, last));
                    break;
                default:
                    int[] days = task.DaysOfMonth.Length > 0 ? task.DaysOfMonth : new int[] { task.Date.Day };
                    foreach (int day in days.Where(d => d > 0).Select(d => Math.Min(d, daysInMonth)).Distinct().OrderBy(d => d))
                        dates.Add(new DateTime(year, month, day));
                    break;
            }
            return dates.Select(d => At(d, task.Time)).ToList();
        }

        /// <summary>
        /// Latest run at or before Now under the task's monthly rule, looking back one year.
        /// </summary>
        public static DateTime GetLastExecutionDateByMonth(DateTime Now, CLS_ScheduledTask_Info task)
        {
            for (int i = 0; i <= 12; i++)
            {
                DateTime month = new DateTime(Now.Year, Now.Month, 1).AddMonths(-i);
                List<DateTime> past = MonthDates(month.Year, month.Month, task).Where(d => d <= Now).ToList();
                if (past.Count > 0)
                    return past.Max();
            }
            return DateTime.MinValue;
        }

        /// <summary>
        /// Runs under the task's monthly rule that follow LastExecution within Frequency months,
        /// from From on.
        /// </summary>
        public static List<DateTime> GetNextExecutionDatesByMonth(DateTime From, DateTime LastExecution, CLS_ScheduledTask_Info task, bool includeLastExecution)
        {
            DateTime limit = LastExecution.AddMonths(task.Frequency);
            List<DateTime> dates = new List<DateTime>();
            for (DateTime month = new DateTime(LastExecution.Year, LastExecution.Month, 1); month <= limit; month = month.AddMonths(1))
            {
                foreach (DateTime candidate in MonthDates(month.Year, month.Month, task))
                {
                    if (candidate < From || candidate > limit)
                        continue;
                    if (candidate > LastExecution || (includeLastExecution && candidate == LastExecution))
                        dates.Add(candidate);
                }
            }
            return dates;
        }
        #endregion
    }
}
