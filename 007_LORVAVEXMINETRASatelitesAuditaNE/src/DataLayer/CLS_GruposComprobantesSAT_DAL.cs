/*
 * Redirects the inherited voucher-group data access to a SAT variant: the book name gets an "_SAT"
 * suffix and field names come from a SAT-specific set, while everything else is inherited.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Clase de acceso a datos para los grupos de comprobantes SAT
    /// </summary>
    public class CLS_GruposComprobantesSAT_DAL : LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.CLS_GruposComprobantesDAL
    {
        public override string BookName
        {
            get
            {
                // Built from the base name rather than fixed, so it follows whatever the base
                // class returns.
                return base.BookName + "_SAT";
            }
        }

        /// <summary>
        /// A single instance per DAL, handed out by FieldName on every call.
        /// </summary>
        EntityObjects.CLS_GruposComprobantesSATFieldNames m_field = new EntityObjects.CLS_GruposComprobantesSATFieldNames();

        public override LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.CLS_GruposComprobantesInfo.FieldNames FieldName
        {
            get
            {
                return m_field;
            }
        }
    }
}
