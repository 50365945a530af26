/*
 * Holds one default schedule for a document type. It has identity and key fields, manual,
 * automatic and status flags, and default timing values: execution time, periodicity, monthly
 * rule, day lists, interval, rule text, unit and day-or-date text. It also has a scheduling key.
 * The nested constants give each property's column name, and Clone makes a member-by-member copy.
 */
using ServerZeroCore.Global;
using System;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_DefaultDocumentTypeSchedules_Info : ICloneable
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string DocumentKey { get; set; }
        public bool Manual { get; set; }
        public bool Automatic { get; set; }
        public bool Status { get; set; }
        public DateTime DefaultExecutionTime { get; set; }
        public string DefaultData { get; set; }
        public Enumeradores.ePeriodicidad DefaultPeriodicity { get; set; }
        public Enumeradores.eReglasMensuales DefaultMonthRule { get; set; }
        public int[] DefaultDaysOfMonth { get; set; }
        public DayOfWeek[] DefaultDaysOfWeek { get; set; }
        public int DefaultInterval { get; set; }
        public string DefaultRule { get; set; }
        public string DefaultUnitOfTime { get; set; }
        public string DefaultDayOrDate { get; set; }
        public string SchedulingKey { get; set; }

        /// <summary>
        /// MemberwiseClone copies fields one by one, so the clone shares the same
        /// DefaultDaysOfMonth and DefaultDaysOfWeek arrays. Changing an element in one array
        /// changes it in the other, but assigning a new array to one object does not affect the
        /// other.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }

        public class FieldName
        {
            /// <summary>
            /// Id maps to the lowercase num_doc column; the other constants match their property
            /// names.
            /// </summary>
            public const string Id = "num_doc";
            public const string Name = "Name";
            public const string DocumentKey = "DocumentKey";
            public const string Manual = "Manual";
            public const string Automatic = "Automatic";
            public const string Status = "Status";
            public const string DefaultExecutionTime = "DefaultExecutionTime";
            public const string DefaultData = "DefaultData";
            public const string DefaultPeriodicity = "DefaultPeriodicity";
            public const string DefaultMonthRule = "DefaultMonthRule";
            public const string DefaultDaysOfMonth = "DefaultDaysOfMonth";
            public const string DefaultDaysOfWeek = "DefaultDaysOfWeek";
            public const string DefaultInterval = "DefaultInterval";
            public const string DefaultRule = "DefaultRule";
            public const string DefaultUnitOfTime = "DefaultUnitOfTime";
            public const string DefaultDayOrDate = "DefaultDayOrDate";
            public const string SchedulingKey = "SchedulingKey";
        }
    }
}
