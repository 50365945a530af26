/*
 * Records a monthly closing for a project: the closed year and month, the closing and reopening
 * dates, the CFDI and metadata totals, and whether the month is currently closed. FieldNames maps
 * each property to a column, with ID stored as NUM_DOC.
 */
using System;

namespace SATProcessCore.EntityObjects.SATProcess
{
    public class CLS_GlobalClosings_Info
    {
        public int ID { get; set; }
        public int ProjectID { get; set; }
        public string ProjectName { get; set; }
        public int ClosedYear { get; set; }
        public int ClosedMonth { get; set; }
        public DateTime ClosingDate { get; set; }
        /// <summary>
        /// ReopeningDate is a non-nullable DateTime, so a closing that was never reopened still
        /// holds a value, which is DateTime.MinValue unless it is set.
        /// </summary>
        public DateTime ReopeningDate { get; set; }
        public double TotalCFDI { get; set; }
        public double TotalMetadata { get; set; }
        public bool IsClosed { get; set; }

        public class FieldNames
        {
            public const string ID = "NUM_DOC";
            public const string ProjectID = "ProjectID";
            public const string ProjectName = "ProjectName";
            public const string ClosedYear = "ClosedYear";
            public const string ClosedMonth = "ClosedMonth";
            public const string ClosingDate = "ClosingDate";
            public const string ReopeningDate = "ReopeningDate";
            public const string TotalCFDI = "TotalCFDI";
            public const string TotalMetadata = "TotalMetadata";
            public const string IsClosed = "IsClosed";
        }
    }
}
