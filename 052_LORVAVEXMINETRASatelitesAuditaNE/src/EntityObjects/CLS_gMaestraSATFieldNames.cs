namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Column names of the CFDI master read from the SAT: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_gMaestraSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gMaestraInfo.FieldNames
    {
        public override string ID { get { return "NUM_DOC"; } }
        public override string EstatusSAT { get { return "EstatusSAT"; } }
        public override string FechaIniSAT { get { return "FechaIniSAT"; } }
        public override string FechaUltSAT { get { return "FechaUltSAT"; } }
        public override string FechaPago { get { return "FechaPagoSAT"; } }
        public override string FechaFacturacion { get { return "FechaFacturacionSAT"; } }
        public override string PeriodicidadPago { get { return "PeriodicidadPagoSAT"; } }
        public override string TipoNomina { get { return "TipoNominaSAT"; } }
        public override string IsValid { get { return "IsValidSAT"; } }
        public override string Cancelado { get { return "CanceladoSAT"; } }
        public override string AcuseCancelado { get { return "AcuseCanceladoSAT"; } }
        public override string Moneda { get { return "MonedaSAT"; } }
        public override string Informacion { get { return "InformacionSAT"; } }
        public override string Año { get { return "AnioSAT"; } }
        public override string Mes { get { return "MesSAT"; } }
        public override string AgrupacionId { get { return "AgrupacionIdSAT"; } }
        public override string TipoComprobante { get { return "TipoComprobanteSAT"; } }
        public override string FechaTimbrado { get { return "FechaTimbradoSAT"; } }
        public override string Origen { get { return "OrigenSAT"; } }
        public override string uuid { get { return "uuidSAT"; } }
        public override string Serie { get { return "SerieSAT"; } }
        public override string Folio { get { return "FolioSAT"; } }
        public override string RFCEmisor { get { return "RFCEmisorSAT"; } }
        public override string RFCReceptor { get { return "RFCReceptorSAT"; } }
        public override string RazonSocialEmisor { get { return "RazonSocialEmisorSAT"; } }
        public override string RazonSocialReceptor { get { return "RazonSocialReceptorSAT"; } }
        public override string Subtotal { get { return "SubtotalSAT"; } }
        public override string Descuento { get { return "DescuentoSAT"; } }
        public override string Iva { get { return "IvaSAT"; } }
        public override string Total { get { return "TotalSAT"; } }
        public override string XML { get { return "XMLSAT"; } }
        public override string IdPDF { get { return "IdPDFSAT"; } }
        public override string TipoDeCambio { get { return "TipoCambioSAT"; } }
        public override string ClaveNomina { get { return "ClaveNominaSAT"; } }
        public override string PolizaGenerada { get { return "PolizaGeneradaSAT"; } }
        public override string FechaGeneracionPoliza { get { return "FechaGeneracionPolizaSAT"; } }
        public override string CanceladoContabilizado { get { return "CanceladoContabilizadoSAT"; } }
        public override string ISHPorcentaje { get { return "ISHPorcentajeSAT"; } }
        public override string ISHImporte { get { return "ISHImporteSAT"; } }
        public override string Sucursal { get { return "SucursalSAT"; } }
        public override string VersionCFDI { get { return "VersionSAT"; } }
        public override string Version { get { return "VersionSAT"; } }
        public override string FormaDePago { get { return "FormaDePagoSAT"; } }
        public override string MetodoDePago { get { return "MetodoDePagoSAT"; } }
        public override string MontoPago { get { return "MontoPagoSAT"; } }
        public override string FechaCancelacion { get { return "FechaCancelacionSAT"; } }
        public override string FechaCambioEstatus { get { return "FechaCambioEstatusSAT"; } }
        public override string LugarExpedicion { get { return "LugarExpedicionSAT"; } }
        public override string DeduccionImporteSAT { get { return "DeduccionImporteSAT"; } }
        public override string Observaciones1 { get { return "Observaciones1SAT"; } }
        public override string Observaciones2 { get { return "Observaciones2SAT"; } }
        public override string Observaciones3 { get { return "Observaciones3SAT"; } }
        public override string Observaciones4 { get { return "Observaciones4SAT"; } }
        public override string Observaciones5 { get { return "Observaciones5SAT"; } }

        // The columns of the other SAT books that CLS_gMaestraSAT_DAL.Save2 writes, named by these members (nameof).
        public string A { get { return "A"; } }
        public string Base { get { return "Base"; } }
        public string CadPagoSAT { get { return "CadPagoSAT"; } }
        public string Cantidad { get { return "Cantidad"; } }
        public string CantidadConLetraSAT { get { return "CantidadConLetraSAT"; } }
        public string CertPagoSAT { get { return "CertPagoSAT"; } }
        public string CfdiRelacionadoUUIDSAT { get { return "CfdiRelacionadoUUIDSAT"; } }
        public string ClaveProdServ { get { return "ClaveProdServ"; } }
        public string ClaveUnidad { get { return "ClaveUnidad"; } }
        public string CondicionesDePagoSAT { get { return "CondicionesDePagoSAT"; } }
        public string ConfirmacionSAT { get { return "ConfirmacionSAT"; } }
        public string CtaBeneficiarioSAT { get { return "CtaBeneficiarioSAT"; } }
        public string CtaOrdenanteSAT { get { return "CtaOrdenanteSAT"; } }
        public string Descripcion { get { return "Descripcion"; } }
        public string DescuentoConcepto { get { return "DescuentoConcepto"; } }
        public string DescuentoSAT { get { return "DescuentoSAT"; } }
        public string EmisorCalleSAT { get { return "EmisorCalleSAT"; } }
        public string EmisorCodigoPostalSAT { get { return "EmisorCodigoPostalSAT"; } }
        public string EmisorColoniaSAT { get { return "EmisorColoniaSAT"; } }
        public string EmisorEstadoSAT { get { return "EmisorEstadoSAT"; } }
        public string EmisorMunicipioSAT { get { return "EmisorMunicipioSAT"; } }
        public string EmisorNoExteriorSAT { get { return "EmisorNoExteriorSAT"; } }
        public string EmisorPaisSAT { get { return "EmisorPaisSAT"; } }
        public string EmisorRFCSAT { get { return "EmisorRFCSAT"; } }
        public string EmisorRazonSocialSAT { get { return "EmisorRazonSocialSAT"; } }
        public string FechaPagoSAT { get { return "FechaPagoSAT"; } }
        public string FechaTimbradoSAT { get { return "FechaTimbradoSAT"; } }
        public string FolioSAT { get { return "FolioSAT"; } }
        public string FormaDePagoPSAT { get { return "FormaDePagoPSAT"; } }
        public string FormaDePagoSAT { get { return "FormaDePagoSAT"; } }
        public string IdDetalle { get { return "IdDetalle"; } }
        public string IdDocumentoSAT { get { return "IdDocumentoSAT"; } }
        public string IdgMaestraSAT { get { return "IdgMaestraSAT"; } }
        public string ImpPagadoSAT { get { return "ImpPagadoSAT"; } }
        public string ImpSaldoAntSAT { get { return "ImpSaldoAntSAT"; } }
        public string ImpSaldoInsolutoSAT { get { return "ImpSaldoInsolutoSAT"; } }
        public string Importe { get { return "Importe"; } }
        public string ImporteSAT { get { return "ImporteSAT"; } }
        public string Impuesto { get { return "Impuesto"; } }
        public string ImpuestoSAT { get { return "ImpuestoSAT"; } }
        public string IvaSAT { get { return "IvaSAT"; } }
        public string MetodoDePagoDRSAT { get { return "MetodoDePagoDRSAT"; } }
        public string MonedaDRSAT { get { return "MonedaDRSAT"; } }
        public string MonedaPSAT { get { return "MonedaPSAT"; } }
        public string MontoSAT { get { return "MontoSAT"; } }
        public string NomBancoOrdExtSAT { get { return "NomBancoOrdExtSAT"; } }
        public string NumOperacionSAT { get { return "NumOperacionSAT"; } }
        public string NumParcialidadSAT { get { return "NumParcialidadSAT"; } }
        public string OperacionIdSAT { get { return "OperacionIdSAT"; } }
        public string RFCSAT { get { return "RFCSAT"; } }
        public string ReceptorCalleSAT { get { return "ReceptorCalleSAT"; } }
        public string ReceptorCodigoPostalSAT { get { return "ReceptorCodigoPostalSAT"; } }
        public string ReceptorColoniaSAT { get { return "ReceptorColoniaSAT"; } }
        public string ReceptorEstadoSAT { get { return "ReceptorEstadoSAT"; } }
        public string ReceptorMunicipioSAT { get { return "ReceptorMunicipioSAT"; } }
        public string ReceptorNoExteriorSAT { get { return "ReceptorNoExteriorSAT"; } }
        public string ReceptorNumRegIdTribSAT { get { return "ReceptorNumRegIdTribSAT"; } }
        public string ReceptorPaisSAT { get { return "ReceptorPaisSAT"; } }
        public string ReceptorRFCSAT { get { return "ReceptorRFCSAT"; } }
        public string ReceptorRazonSocialSAT { get { return "ReceptorRazonSocialSAT"; } }
        public string ReceptorResidenciafiscalSAT { get { return "ReceptorResidenciafiscalSAT"; } }
        public string ReceptorUsoCFDISAT { get { return "ReceptorUsoCFDISAT"; } }
        public string RfcEmisorCtaBenSAT { get { return "RfcEmisorCtaBenSAT"; } }
        public string RfcEmisorCtaOrdSAT { get { return "RfcEmisorCtaOrdSAT"; } }
        public string SATNoCertificadoSAT { get { return "SATNoCertificadoSAT"; } }
        public string SATSelloSAT { get { return "SATSelloSAT"; } }
        public string SelloCFDSAT { get { return "SelloCFDSAT"; } }
        public string SelloPagoSAT { get { return "SelloPagoSAT"; } }
        public string SerieSAT { get { return "SerieSAT"; } }
        public string SubtotalSAT { get { return "SubtotalSAT"; } }
        public string TasaOCuota { get { return "TasaOCuota"; } }
        public string TasaOCuotaSAT { get { return "TasaOCuotaSAT"; } }
        public string Tipo { get { return "Tipo"; } }
        public string TipoCadPagoSAT { get { return "TipoCadPagoSAT"; } }
        public string TipoCambioDRSAT { get { return "TipoCambioDRSAT"; } }
        public string TipoCambioPSAT { get { return "TipoCambioPSAT"; } }
        public string TipoFactor { get { return "TipoFactor"; } }
        public string TipoFactorSAT { get { return "TipoFactorSAT"; } }
        public string TipoRelacionSAT { get { return "TipoRelacionSAT"; } }
        public string TotalImpuestosRetenidosSAT { get { return "TotalImpuestosRetenidosSAT"; } }
        public string TotalImpuestosTrasladadosSAT { get { return "TotalImpuestosTrasladadosSAT"; } }
        public string TotalSAT { get { return "TotalSAT"; } }
    }
}
