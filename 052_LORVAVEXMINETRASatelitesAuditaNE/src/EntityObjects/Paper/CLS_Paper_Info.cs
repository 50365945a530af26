using System;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Paper
{
    /// <summary>
    /// A row of the Paper documents book (CLS_Paper_DAL); Id is its NUM_DOC.
    /// </summary>
    public class CLS_Paper_Info
    {
        public int Id { get; set; }
        public string DocumentCode { get; set; }
        public DateTime ReceptionDate { get; set; }
        public int BatchNumber { get; set; }
        public string CompanyCode { get; set; }
        public string CompanyName { get; set; }
        public string CompanyRFC { get; set; }
        public string CustomerNumber { get; set; }
        public string CustomerName { get; set; }
        public string CustomerRFC { get; set; }
        public string VendorNumber { get; set; }
        public string VendorName { get; set; }
        public string VendorRFC { get; set; }
        public string CfdiDocumentType { get; set; }
        public string CfdiUUID { get; set; }
        public decimal CfdiMontoTotal { get; set; }
        public string CfdiMoneda { get; set; }
        public decimal CfdiTipodeCambio { get; set; }
        public int CfdiTaxCode { get; set; }
        public string CfdiPaymentTerms { get; set; }
        public string CfdiNumRegistroSAP { get; set; }
        public DateTime CfdiFechaRegistroSAP { get; set; }
        public string PaymentBanckName { get; set; }
        public string PaymentUUID { get; set; }
        public decimal PaymentMontoTotal { get; set; }
        public string PaymentMoneda { get; set; }
        public decimal PaymentTipodeCambio { get; set; }
        public string PaymentNumRegistroSAP { get; set; }
        public DateTime PaymentFechaRegistroSAP { get; set; }
        public string ProfitCenter { get; set; }
        public string InvoiceDocNum { get; set; }
        public string MotivoCambio { get; set; }
    }
}
