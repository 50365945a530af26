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
        /// <summary>The headers of the vouchers of the given UUIDs, separated by commas (Talvatec's export by UUID).</summary>
        public DataTable GetEncabezadoComprobantesSATByUuid(string UuidList)
        {
            return m_gMaestraSATDAL.GetEncabezadoComprobantesSATByUuid(UuidList);
        }

        /// <summary>The payroll receipts' lines of the vouchers issued in the period (Talvatec's payroll export by issue date).</summary>
        public DataTable GetNominaSAT(DateTime Fecha_inicial, DateTime fecha_final, string EntFed, string FhaPago)
        {
            return m_gMaestraSATDAL.GetNominaSAT(Fecha_inicial, fecha_final, EntFed, FhaPago);
        }
    }
}
