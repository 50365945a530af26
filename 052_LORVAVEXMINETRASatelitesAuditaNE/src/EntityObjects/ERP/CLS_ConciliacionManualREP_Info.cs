namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.ERP
{
    /// <summary>
    /// A payment reconciled or un-reconciled by hand, as the payments' reconciliation (CLS_PagoConciliado_DAL) and its
    /// window (xERP140011) fill it; Id is its NUM_DOC.
    /// </summary>
    public class CLS_ConciliacionManualREP_Info
    {
        public int Id { get; set; }
        public string NoDocumentoPago { get; set; }
        public string UUID { get; set; }
        public string Descripcion { get; set; }
        public string MensajeAnterior { get; set; }
        public string ErrorAnterior { get; set; }
        public string Accion { get; set; }
    }
}
