namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    /// <summary>
    /// Column names of the payment complements read from the SAT: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_ComplementosPagosSATFieldsName : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_ComplementosPagosInfo.FieldNames
    {
        public override string Id { get { return "NUM_DOC"; } }
        public override string Version { get { return "VersionSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
        public override string OperacionBookId { get { return "OperacionBookIdSAT"; } }
        public override string OperacionGenericId { get { return "OperacionGenericIdSAT"; } }
    }
}
