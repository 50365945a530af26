/*
 * Describes one invoice recorded as an incident of an analysis detail, joined through
 * AnalysisDetailID: its UUID, parties, dates, total, status, type, origin, XML and import message.
 * FieldNames gives the column for every property except IsNullObject.
 */
using SATProcessCore.EntityObjects.Enums;
using static SATProcessCore.EntityObjects.Enums.SolicitudSAT;
using System;

namespace SATProcessCore.EntityObjects.Historics
{
    public class CLS_Incidents_Info
    {
        public class FieldNames
        {
            public const string ID = "NUM_DOC";
            public const string AnalysisDetailID = "AnalysisDetailID";
            public const string IdentificationDate = "IdentificationDate";
            public const string UUID = "UUID";
            public const string RFCSender = "RFCSender";
            public const string RFCReceiver = "RFCReceiver";
            public const string BillingDate = "BillingDate";
            public const string CertificationDate = "CertificationDate";
            public const string CancellationDate = "CancellationDate";
            public const string Total = "Total";
            public const string InvoiceStatus = "InvoiceStatus";
            public const string InvoiceType = "InvoiceType";
            public const string InvoiceOrigin = "InvoiceOrigin";
            public const string Incorporated = "Incorporated";
            public const string Xml = "Xml";
            public const string ImportationMessage = "ImportationMessage";
        }

        public int ID { get; set; }
        public int AnalysisDetailID { get; set; }
        /// <summary>
        /// These dates are non-nullable, so an unset one holds DateTime.MinValue rather than null.
        /// </summary>
        public DateTime IdentificationDate { get; set; }
        public string UUID { get; set; }
        public string RFCSender { get; set; }
        public string RFCReceiver { get; set; }
        public DateTime BillingDate { get; set; }
        public DateTime CertificationDate { get; set; }
        public DateTime CancellationDate { get; set; }
        /// <summary>
        /// Total is a Double, so amounts carry binary floating-point rounding.
        /// </summary>
        public Double Total { get; set; }
        public InvoiceStatus InvoiceStatus { get; set; }
        public InvoiceType InvoiceType { get; set; }
        /// <summary>
        /// InvoiceOrigin is free text, unlike the enum-typed status and type.
        /// </summary>
        public String InvoiceOrigin { get; set; }
        public bool Incorporated { get; set; }
        /// <summary>
        /// Xml carries the invoice document as text and is stored under the Xml column.
        /// </summary>
        public string Xml { get; set; }
        public string ImportationMessage { get; set; }
        public bool IsNullObject { get; set; }
    }
}
