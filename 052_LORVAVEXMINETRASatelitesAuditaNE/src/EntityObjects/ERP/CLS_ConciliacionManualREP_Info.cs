using System.Collections.Generic;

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
        /// <summary>The payment's invoices that the action marked, with the messages it gave them.</summary>
        public List<CLS_ConciliacionManualFacturasREP_Info> Detalles { get; set; } = new List<CLS_ConciliacionManualFacturasREP_Info>();
    }

    /// <summary>An invoice of a payment reconciled by hand, as the manual reconciliation window (xERP140011) reads it back.</summary>
    public class CLS_ConciliacionManualFacturasREP_Info
    {
        public string FacturaUUID { get; set; }
        public string Mensajes { get; set; }
        public string Errores { get; set; }
    }
}
