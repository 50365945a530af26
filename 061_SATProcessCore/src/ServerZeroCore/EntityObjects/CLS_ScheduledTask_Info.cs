using System;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// When and how often a task runs: a one-time date, every day, on week days, on a monthly
    /// rule or every MonitorTime minutes (Horas).
    /// </summary>
    public class CLS_ScheduledTask_Info : ICloneable
    {
        private DayOfWeek[] m_DaysOfWeek = new DayOfWeek[0];
        private int[] m_DaysOfMonth = new int[0];
        private int m_Frequency = 1;
        private int m_Ocurrences = 0;
        private int m_Retries = 3;
        private int m_RetryTime = 15;
        private int m_MonitorTime = 1;

        public int Id { get; set; }
        public string Key { get; set; }
        public string TaskKey { get; set; }
        public ePeriodicidad Periodicity { get; set; } = ePeriodicidad.DIARIO;
        public eReglasMensuales MonthRule { get; set; } = eReglasMensuales.SIN_REGLA;
        public DateTime Date { get; set; } = DateTime.Now.Date;
        public DateTime Time { get; set; } = DateTime.Now;

        public DayOfWeek[] DaysOfWeek
        {
            get { return m_DaysOfWeek ?? new DayOfWeek[0]; }
            set { m_DaysOfWeek = value ?? new DayOfWeek[0]; }
        }

        public int[] DaysOfMonth
        {
            get { return m_DaysOfMonth ?? new int[0]; }
            set { m_DaysOfMonth = value ?? new int[0]; }
        }

        /// <summary>
        /// Days, weeks or months between runs; never below 1.
        /// </summary>
        public int Frequency
        {
            get { return m_Frequency < 1 ? 1 : m_Frequency; }
            set { m_Frequency = value < 1 ? 1 : value; }
        }

        /// <summary>
        /// Most runs allowed; 0 means no limit.
        /// </summary>
        public int Ocurrences
        {
            get { return m_Ocurrences < 0 ? 0 : m_Ocurrences; }
            set { m_Ocurrences = value < 0 ? 0 : value; }
        }

        public int Retries
        {
            get { return m_Retries < 0 ? 0 : m_Retries; }
            set { m_Retries = value < 0 ? 0 : value; }
        }

        /// <summary>
        /// Minutes between retries; at least 1.
        /// </summary>
        public int RetryTime
        {
            get { return m_RetryTime < 1 ? 1 : m_RetryTime; }
            set { m_RetryTime = value < 1 ? 1 : value; }
        }

        /// <summary>
        /// Minutes between runs of an Horas task; at least 1.
        /// </summary>
        public int MonitorTime
        {
            get { return m_MonitorTime < 1 ? 1 : m_MonitorTime; }
            set { m_MonitorTime = value < 1 ? 1 : value; }
        }

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
