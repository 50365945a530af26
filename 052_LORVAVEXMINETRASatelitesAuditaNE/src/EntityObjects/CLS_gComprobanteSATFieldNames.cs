namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Column names of the CFDI header read from the SAT: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_gComprobanteSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteInfo.FieldNames
    {
        public override string Id { get { return "NUM_DOC"; } }
        public override string IdgMaestra { get { return "IdgMaestraSAT"; } }
        public override string Serie { get { return "SerieSAT"; } }
        public override string Folio { get { return "FolioSAT"; } }
        public override string UUID { get { return "UUIDSAT"; } }
        public override string NoCertificadoSAT { get { return "NoCertificadoSATSAT"; } }
        public override string InvoiceDate { get { return "InvoiceDateSAT"; } }
        public override string FechaTimbrado { get { return "FechaTimbradoSAT"; } }
        public override string Confirmacion { get { return "ConfirmacionSAT"; } }
        public override string CfdiRelacionadoTipoRelacion { get { return "CfdiRelacionadoTipoRelacionSAT"; } }
        public override string CfdiRelacionadoUUID { get { return "CfdiRelacionadoUUIDSAT"; } }
        public override string EmisorRFC { get { return "EmisorRFCSAT"; } }
        public override string EmisorRazonSocial { get { return "EmisorRazonSocialSAT"; } }
        public override string EmisorCalle { get { return "EmisorCalleSAT"; } }
        public override string EmisorNoExterior { get { return "EmisorNoExteriorSAT"; } }
        public override string EmisorColonia { get { return "EmisorColoniaSAT"; } }
        public override string EmisorCodigoPostal { get { return "EmisorCodigoPostalSAT"; } }
        public override string EmisorMunicipio { get { return "EmisorMunicipioSAT"; } }
        public override string EmisorEstado { get { return "EmisorEstadoSAT"; } }
        public override string EmisorPais { get { return "EmisorPaisSAT"; } }
        public override string ReceptorRFC { get { return "ReceptorRFCSAT"; } }
        public override string ReceptorRazonSocial { get { return "ReceptorRazonSocialSAT"; } }
        public override string ReceptorCalle { get { return "ReceptorCalleSAT"; } }
        public override string ReceptorNoExterior { get { return "ReceptorNoExteriorSAT"; } }
        public override string ReceptorColonia { get { return "ReceptorColoniaSAT"; } }
        public override string ReceptorCodigoPostal { get { return "ReceptorCodigoPostalSAT"; } }
        public override string ReceptorMunicipio { get { return "ReceptorMunicipioSAT"; } }
        public override string ReceptorEstado { get { return "ReceptorEstadoSAT"; } }
        public override string ReceptorPais { get { return "ReceptorPaisSAT"; } }
        public override string ReceptorResidenciafiscal { get { return "ReceptorResidenciafiscalSAT"; } }
        public override string ReceptorNumRegIdTrib { get { return "ReceptorNumRegIdTribSAT"; } }
        public override string ReceptorUsoCFDI { get { return "ReceptorUsoCFDISAT"; } }
        public override string PeriodicidadSAT { get { return "PeriodicidadSATSAT"; } }
        public override string Meses { get { return "MesesSAT"; } }
        public override string Exportacion { get { return "ExportacionSAT"; } }
        public override string EmisorFacAtrAdquerente { get { return "EmisorFacAtrAdquerenteSAT"; } }
        public override string DomicilioFiscalReceptor { get { return "DomicilioFiscalReceptorSAT"; } }
        public override string RegimenFiscalReceptor { get { return "RegimenFiscalReceptorSAT"; } }
        public override string CondicionesDePago { get { return "CondicionesDePagoSAT"; } }
        public override string FormaDePago { get { return "FormaDePagoSAT"; } }
        public override string CantidadConLetra { get { return "CantidadConLetraSAT"; } }
        public override string Subtotal { get { return "SubtotalSAT"; } }
        public override string Descuento { get { return "DescuentoSAT"; } }
        public override string Iva { get { return "IvaSAT"; } }
        public override string Total { get { return "TotalSAT"; } }
        public override string SelloCFD { get { return "SelloCFDSAT"; } }
        public override string SelloSAT { get { return "SelloSATSAT"; } }
    }
}
