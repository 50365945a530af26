namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Column names of the CFDI lines read from the SAT: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_gComprobanteDetalleSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_gComprobanteDetalleInfo.FieldNames
    {
        public override string Id { get { return "NUM_DOC"; } }
        public override string ComprobanteId { get { return "ComprobanteIdSAT"; } }
        public override string Importe { get { return "ImporteSAT"; } }
        public override string Cantidad { get { return "CantidadSAT"; } }
        public override string Descripcion { get { return "DescripcionSAT"; } }
        public override string NoIdentificacion { get { return "NoIdentificacionSAT"; } }
        public override string Unidad { get { return "UnidadSAT"; } }
        public override string ValorUnitario { get { return "ValorUnitarioSAT"; } }
        public override string Clave { get { return "ClaveSAT"; } }
        public override string ClaveProdServ { get { return "ClaveProdServSAT"; } }
        public override string ClaveUnidad { get { return "ClaveUnidadSAT"; } }
        public override string ObjetoImp { get { return "ObjetoImpSAT"; } }
        public override string DescuentoC { get { return "DescuentoCSAT"; } }
        public override string Tras_Base { get { return "Tras_BaseSAT"; } }
        public override string Tras_Impuesto { get { return "Tras_ImpuestoSAT"; } }
        public override string Tras_TipoFactor { get { return "Tras_TipoFactorSAT"; } }
        public override string Tras_TasaoCuota { get { return "Tras_TasaoCuotaSAT"; } }
        public override string Tras_Importe { get { return "Tras_ImporteSAT"; } }
        public override string Tras_Iva { get { return "Tras_IvaSAT"; } }
        public override string Tras_IEPS { get { return "Tras_IEPSSAT"; } }
        public override string Ret_Base { get { return "Ret_BaseSAT"; } }
        public override string Ret_Impuesto { get { return "Ret_ImpuestoSAT"; } }
        public override string Ret_TipoFactor { get { return "Ret_TipoFactorSAT"; } }
        public override string Ret_TasaoCuota { get { return "Ret_TasaoCuotaSAT"; } }
        public override string Ret_Importe { get { return "Ret_ImporteSAT"; } }
    }
}
