/*
 * Records one dated period of an analysis: counts of metadata and invoices, difference flags,
 * progress step and the incidents found. FieldNames maps each stored property to its column;
 * TotalIncidents, Incidents and IsNullObject have no column and live only in memory.
 */
using SATProcessCore.EntityObjects.Enums.Historics;
using System;
using System.Collections.Generic;

namespace SATProcessCore.EntityObjects.Historics
{
    public class CLS_AnalysisDetail_Info
    {
        public class FieldNames
        {
            public const string ID = "NUM_DOC";
            public const string AnalysisID = "AnalysisID";
            public const string StartDate = "StartDate";
            public const string EndDate = "EndDate";
            public const string Metadata = "Metadata";
            /// <summary>
            /// The property is plural but its column name is singular, Invoice.
            /// </summary>
            public const string Invoices = "Invoice";
            public const string WhoSolved = "WhoSolved";
            public const string Solved = "Solved";
            public const string Result = "Result";
            public const string Year = "Year";
            public const string Month = "Month";
            public const string MonthNumber = "MonthNumber";
            public const string DifferencesInEmited = "DifferencesInEmited";
            public const string DifferencesInReceived = "DifferencesInReceived";
            public const string Step = "Step";
            public const string DownloadedMetadata = "DownloadedMetadata";
            public const string Downloaded = "Downloaded";
            public const string Updated = "Updated";
        }

        public int ID { get; set; }
        public int AnalysisID { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public int Metadata { get; set; }
        public int Invoices { get; set; }
        public bool Solved { get; set; }
        public string WhoSolved { get; set; }
        public string Result { get; set; }
        public int Year { get; set; }
        public string Month { get; set; }
        public int MonthNumber { get; set; }
        public bool DifferencesInEmited { get; set; }
        public bool DifferencesInReceived { get; set; }
        /// <summary>
        /// TotalIncidents is separate from Incidents.Count; nothing here keeps the two in step.
        /// </summary>
        public int TotalIncidents { get; set; }
        public List<CLS_Incidents_Info> Incidents { get; set; }
        public eHistoricStep Step { get; set; }
        public bool DownloadedMetadata { get; set; }
        public bool Downloaded { get; set; }
        public bool Updated { get; set; }
        public bool IsNullObject { get; set; }

        /// <summary>
        /// True only when metadata outnumbers invoices and at least one invoice exists: Metadata 10
        /// with Invoices 7 gives true, Metadata 10 with Invoices 0 gives false, and equal counts
        /// give false.
        /// </summary>
        public bool HasIncidents => ((Metadata - Invoices) > 0 && Invoices > 0);

        public CLS_AnalysisDetail_Info()
        {
            // A new detail starts with an empty incident list, never null.
            Incidents = new List<CLS_Incidents_Info>();
        }
    }
}
