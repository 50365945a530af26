/*
 * Log entry for one analysis step, linked to its analysis through AnalysisID, holding when it was
 * registered, the span it covers, the step name and a message. FieldNames names each stored
 * column, with ID kept under NUM_DOC; IsNullObject has no column.
 */
using SATProcessCore.EntityObjects.Enums.Historics;
using System;

namespace SATProcessCore.EntityObjects.Historics
{
    public class CLS_AnalysisLog_Info
    {
        public class FieldNames
        {
            public const string ID = "NUM_DOC";
            public const string AnalysisID = "AnalysisID";
            public const string RegisterDate = "RegisterDate";
            public const string StartDate = "StartDate";
            public const string EndDate = "EndDate";
            public const string ProcessStep = "ProcessStep";
            public const string Message = "Message";
        }

        public int ID { get; set; }
        public int AnalysisID { get; set; }
        public DateTime RegisterDate { get; set; }
        public DateTime StartDate { get; set; }
        public DateTime EndDate { get; set; }
        public string ProcessStep { get; set; }
        public string Message { get; set; }
        public bool IsNullObject { get; set; }
    }
}
