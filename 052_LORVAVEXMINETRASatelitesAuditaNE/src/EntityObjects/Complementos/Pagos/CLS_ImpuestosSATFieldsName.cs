namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    /// <summary>
    /// Column names of the taxes of the SAT payments: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_ImpuestosSATFieldsName : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_Impuestos.FieldNames
    {
        public override string ID { get { return "NUM_DOC"; } }
        public override string TotalImpuestosRetenidos { get { return "TotalImpuestosRetenidosSAT"; } }
        public override string TotalImpuestosTrasladados { get { return "TotalImpuestosTrasladadosSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
    }
}
