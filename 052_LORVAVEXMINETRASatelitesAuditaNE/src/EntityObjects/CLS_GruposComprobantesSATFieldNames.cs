namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects
{
    /// <summary>
    /// Column names of the CFDIs of each group of SAT CFDIs: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_GruposComprobantesSATFieldNames : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_GruposComprobantesInfo.FieldNames
    {
        public override string Id { get { return "NUM_DOC"; } }
        public override string GruposNombreId { get { return "GruposNombreIdSAT"; } }
        public override string UUID { get { return "UUIDSAT"; } }
        public override string gMaestraId { get { return "gMaestraIdSAT"; } }
        public override string Mes { get { return "MesSAT"; } }
        public override string Año { get { return "AñoSAT"; } }
        public override string RFC { get { return "RFCSAT"; } }
        public override string Monto { get { return "MontoSAT"; } }
    }
}
