namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    /// <summary>
    /// Column names of the withholdings of the SAT payments: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_RetencionSATFieldsName : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Retencion.FieldNames
    {
        public override string ID { get { return "NUM_DOC"; } }
        public override string Impuesto { get { return "ImpuestoSAT"; } }
        public override string Importe { get { return "ImporteSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
    }
}
