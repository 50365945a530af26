namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    /// <summary>
    /// Column names of the transferred taxes of the SAT payments: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_TrasladoSATFieldsName : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Traslado.FieldNames
    {
        public override string ID { get { return "NUM_DOC"; } }
        public override string Impuesto { get { return "ImpuestoSAT"; } }
        public override string TipoFactor { get { return "TipoFactorSAT"; } }
        public override string TasaOCuota { get { return "TasaOCuotaSAT"; } }
        public override string Importe { get { return "ImporteSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
    }
}
