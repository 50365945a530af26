using System;
using System.Data;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    public partial class CLS_gMaestraSAT_BAL
    {
        /// <summary>The headers of the period's vouchers of an origin and document type (the Talvatec exports).</summary>
        public DataTable GetEncabezadoComprobantesSAT(DateTime Fecha_inicial, DateTime fecha_final, string origen, string TDocumento, string RFCEmisor, string RFCReceptor)
        {
            return m_gMaestraSATDAL.GetEncabezadoComprobantesSAT(Fecha_inicial, fecha_final, origen, TDocumento, RFCEmisor, RFCReceptor);
        }
    }
}
