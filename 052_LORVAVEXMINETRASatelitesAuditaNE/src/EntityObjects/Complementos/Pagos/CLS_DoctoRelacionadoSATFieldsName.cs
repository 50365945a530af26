namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.Complementos.Pagos
{
    /// <summary>
    /// Column names of the related documents of the SAT payments: each one the base name with the SAT suffix, as in the other SAT books; Id keeps NUM_DOC, the key column of every book.
    /// </summary>
    public class CLS_DoctoRelacionadoSATFieldsName : LORVAVEX.MINETRA.Satelites.Facturak.Entity.CLS_DoctoRelacionado.FieldNames
    {
        public override string ID { get { return "NUM_DOC"; } }
        public override string IdDocumento { get { return "IdDocumentoSAT"; } }
        public override string Serie { get { return "SerieSAT"; } }
        public override string Folio { get { return "FolioSAT"; } }
        public override string MonedaDR { get { return "MonedaDRSAT"; } }
        public override string TipoCambioDR { get { return "TipoCambioDRSAT"; } }
        public override string MetodoDePagoDR { get { return "MetodoDePagoDRSAT"; } }
        public override string NumParcialidad { get { return "NumParcialidadSAT"; } }
        public override string ImpSaldoAnt { get { return "ImpSaldoAntSAT"; } }
        public override string ImpPagado { get { return "ImpPagadoSAT"; } }
        public override string ImpSaldoInsoluto { get { return "ImpSaldoInsolutoSAT"; } }
        public override string OperacionId { get { return "OperacionIdSAT"; } }
    }
}
