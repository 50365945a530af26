/*
 * Top-level analysis for a project that holds its per-period Details; AllProcessed and AllStopped
 * summarise the Step of every detail. FieldNames gives the stored columns, and Details and
 * IsNullObject have none.
 */
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects.Enums.Historics;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SATProcessCore.EntityObjects.Historics
{
    public class CLS_Analysis_Info
    {
        public class FieldNames
        {
            public const string ID = "NUM_DOC";
            public const string ProjectID = "ProjectID";
            public const string ProjectName = "ProjectName";
            public const string AnalysisMode = "AnalysisMode";
            public const string ExecutedAnalysis = "ExecutedAnalysis";
            public const string Result = "Result";
            public const string Solved = "Solved";
            public const string ExecutionID = "ExecutionID";
        }

        public int ID { get; set; }
        public int ProjectID { get; set; }
        public string ProjectName { get; set; }
        public AnalysisType AnalysisMode { get; set; }
        public AnalysisType ExecutedAnalysis { get; set; }
        public string Result { get; set; }
        public bool Solved { get; set; }
        public int ExecutionID { get; set; }
        public List<CLS_AnalysisDetail_Info> Details { get; set; }
        public bool IsNullObject { get; set; }

        /// <summary>
        /// Counts the details whose Step is Processed or Done and compares that with the total:
        /// three details, two Processed and one Done, give true; one Stopped among them gives
        /// false.
        /// </summary>
        public bool AllProcessed
        {
            get
            {
                if (Details.Any())
                {
                    return Details.Count == Details.Count(x => x.Step == eHistoricStep.Processed || x.Step == eHistoricStep.Done);
                }
                else
                {
                    // With no details the analysis is not counted as processed, so an empty list
                    // never reads as finished.
                    return false;
                }
            }
        }

        public bool AllStopped
        {
            get
            {
                if (Details.Any())
                {
                    // Only Stopped counts here, so a mix of Stopped and Done details gives false.
                    return Details.Count == Details.Count(x => x.Step == eHistoricStep.Stopped);
                }
                else
                {
                    return false;
                }
            }
        }

        public CLS_Analysis_Info()
        {
            // Details starts empty so both summaries can run on a new instance.
            Details = new List<CLS_AnalysisDetail_Info>();
        }
    }
}
