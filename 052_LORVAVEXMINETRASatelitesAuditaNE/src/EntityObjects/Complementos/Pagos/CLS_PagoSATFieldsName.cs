namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    /// <summary>
    /// Column names of the payments of the SAT payment complements: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_PagoSATFieldsName : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Pago.FieldNames
    {
        public override string ID { get { return "NUM_DOC"; } }
        public override string FechaPago { get { return "FechaPagoSAT"; } }
        public override string FormaDePagoP { get { return "FormaDePagoPSAT"; } }
        public override string MonedaP { get { return "MonedaPSAT"; } }
        public override string TipoCambioP { get { return "TipoCambioPSAT"; } }
        public override string Monto { get { return "MontoSAT"; } }
        public override string NumOperacion { get { return "NumOperacionSAT"; } }
        public override string RfcEmisorCtaOrd { get { return "RfcEmisorCtaOrdSAT"; } }
        public override string NomBancoOrdExt { get { return "NomBancoOrdExtSAT"; } }
        public override string CtaOrdenante { get { return "CtaOrdenanteSAT"; } }
        public override string RfcEmisorCtaBen { get { return "RfcEmisorCtaBenSAT"; } }
        public override string CtaBeneficiario { get { return "CtaBeneficiarioSAT"; } }
        public override string TipoCadPago { get { return "TipoCadPagoSAT"; } }
        public override string CertPago { get { return "CertPagoSAT"; } }
        public override string CadPago { get { return "CadPagoSAT"; } }
        public override string SelloPago { get { return "SelloPagoSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
        public override string RFC { get { return "RFCSAT"; } }
        public override string IsGenerated { get { return "IsGeneratedSAT"; } }
        public override string ComprobanteId { get { return "ComprobanteIdSAT"; } }
        public override string ComprobanteBookId { get { return "ComprobanteBookIdSAT"; } }
    }
}
