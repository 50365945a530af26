/*
 * Describes one scheduled task: its key, name, process type, retry settings, run time, and a
 * periodicity with optional weekdays or month days. Each overloaded constructor chains to the
 * daily one and then overrides Periodicity according to which day list it receives. ExecutionTime
 * is tagged as local time on both read and write. The two day arrays never return null and fall
 * back to empty arrays.
 */
using System;
using Microsoft.Win32.TaskScheduler;
using SATProcessCore.EntityObjects.Enums;
using ServerZeroCore.Global;
using static ServerZeroCore.Global.Enumeradores;
using XmlSerializable = System.Xml.Serialization;

namespace SATProcessCore.EntityObjects.Configuration.Service
{
    public class CLS_Task_Info
    {
        [XmlSerializable.XmlIgnore]
        private DateTime _ExecutionTime;
        [XmlSerializable.XmlIgnore]
        private DayOfWeek[] _DaysOfWeek;
        [XmlSerializable.XmlIgnore]
        private int[] _DaysOfMonth;

        public CLS_Task_Info() { }

        /// <summary>
        /// Sets Periodicity to Diario; the other two constructors call this one first and then
        /// replace that value.
        /// </summary>
        public CLS_Task_Info(string name, DateTime executionTime, eProcessType processType)
        {
            Name = name;
            Periodicity = ePeriodicidad.Diario;
            ExecutionTime = executionTime;
            ProcessType = processType;
        }

        /// <summary>
        /// A weekday list means Semanal; a null list is stored as an empty array by the DaysOfWeek
        /// setter.
        /// </summary>
        public CLS_Task_Info(string name, DateTime executionTime, eProcessType processType, DayOfWeek[] daysOfWeek): this(name, executionTime, processType)
        {
            Periodicity = ePeriodicidad.Semanal;
            DaysOfWeek = daysOfWeek;
        }

        /// <summary>
        /// A month-day list means Mensual; a null list becomes an empty array.
        /// </summary>
        public CLS_Task_Info(string name, DateTime executionTime, eProcessType processType, int[] daysOfMoth): this(name, executionTime, processType)
        {
            Periodicity = ePeriodicidad.Mensual;
            DaysOfMonth = daysOfMoth;
        }

        public string Key { get; set; }
        public string Name { get; set; }
        public string Description
        {
            get
            {
                // For Name "Backup" and ProcessType Analisis_Historico this yields "Backup -
                // Analisis_Historico", because a named enum value formats as its name.
                return string.Format("{0} - {1}", Name, ProcessType);
            }
        }
        public eProcessType ProcessType { get; set; }
        public int Retries { get; set; }
        public int RetryTime { get; set; }
        public DateTime ExecutionTime
        {
            get
            {
                // SpecifyKind only changes the Kind label and does not shift the clock value, so
                // 08:00 marked UTC comes back as 08:00 Local.
                return DateTime.SpecifyKind(_ExecutionTime, DateTimeKind.Local);
            }
            set
            {
                _ExecutionTime = DateTime.SpecifyKind(value, DateTimeKind.Local);
            }
        }
        public ePeriodicidad Periodicity { get; set; }
        public DayOfWeek[] DaysOfWeek
        {
            get
            {
                return _DaysOfWeek ?? new DayOfWeek[0];
            }
            set
            {
                _DaysOfWeek = value ?? new DayOfWeek[0];
            }
        }
        public int[] DaysOfMonth
        {
            get
            {
                return _DaysOfMonth ?? new int[0];
            }
            set
            {
                _DaysOfMonth = value ?? new int[0];
            }
        }
        public int DaysAgo { get; set; }
    }
}
