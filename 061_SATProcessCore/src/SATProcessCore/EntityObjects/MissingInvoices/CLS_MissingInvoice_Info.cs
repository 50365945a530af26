/*
 * One invoice missing from a comparison, with its UUID, billing date, issued or received type and
 * a status flag. FieldNames maps to Spanish column names, for example BillingDate to FechaEmision;
 * RFCSender and RFCReceiver have columns but no properties here.
 */
using System;

namespace SATProcessCore.EntityObjects.MissingInvoices
{
    public class CLS_MissingInvoice_Info
    {
        public class FieldNames
        {
            public const string UUID = "UUID";
            public const string BillingDate = "FechaEmision";
            public const string InvoiceType = "InvoiceType";
            public const string Status = "Estatus";
            public const string RFCSender = "RFCEmisor";
            public const string RFCReceiver = "RFCReceptor";
        }

        /// <summary>
        /// Issued is 0 and Received is 1, by declaration order.
        /// </summary>
        public enum InvoiceType
        {
            Issued,
            Received
        }

        public String UUID { get; set; }
        public DateTime BillingDate { get; set; }
        public InvoiceType Type { get; set; }
        public bool Status { get; set; }

        public CLS_MissingInvoice_Info() { }

        public CLS_MissingInvoice_Info(String uuid, DateTime billingDate, InvoiceType type, bool status)
        {
            UUID = uuid;
            BillingDate = billingDate;
            Type = type;
            Status = status;
        }
    }
}
