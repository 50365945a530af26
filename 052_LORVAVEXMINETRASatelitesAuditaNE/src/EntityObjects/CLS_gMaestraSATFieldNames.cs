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
        public override string Año { get { return "AñoSAT"; } }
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
        public override string TipoDeCambio { get { return "TipoDeCambioSAT"; } }
        public override string ClaveNomina { get { return "ClaveNominaSAT"; } }
        public override string PolizaGenerada { get { return "PolizaGeneradaSAT"; } }
        public override string FechaGeneracionPoliza { get { return "FechaGeneracionPolizaSAT"; } }
        public override string CanceladoContabilizado { get { return "CanceladoContabilizadoSAT"; } }
        public override string ISHPorcentaje { get { return "ISHPorcentajeSAT"; } }
        public override string ISHImporte { get { return "ISHImporteSAT"; } }
        public override string Sucursal { get { return "SucursalSAT"; } }
        public override string VersionCFDI { get { return "VersionCFDISAT"; } }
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
    }
}
