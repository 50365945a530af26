/*
 * Holds the recalculated default timing values for a scheduled document. It has the same timing
 * fields as the default schedule type but only an Id for identity, with no name, key or flags. The
 * nested constants give the column name for each property.
 */
using ServerZeroCore.Global;
using System;

namespace SATProcessCore.EntityObjects.DownloadCenter
{
    public class CLS_RecalculatedValuesScheduledDocuments_Info : ICloneable
    {
        public int Id { get; set; }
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
        /// Member-by-member copy: the original and the clone share the day arrays, so editing an
        /// element of either array affects both objects.
        /// </summary>
        public object Clone()
        {
            return MemberwiseClone();
        }

        public class FieldName
        {
            /// <summary>
            /// Id maps to num_doc; every other constant equals its property name.
            /// </summary>
            public const string Id = "num_doc";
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
