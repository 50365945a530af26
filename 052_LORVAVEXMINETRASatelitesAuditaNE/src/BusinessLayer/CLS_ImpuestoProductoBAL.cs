using System.Data;
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// Business class of the taxes of each concept of the SAT's CFDI, written from its callers, AuditaNET's product-tax
    /// utilities (xANU210010 by invoicing dates, xANU210011 by year, month and UUIDs): they list the CFDI of the SAT
    /// master and save their concepts' taxes in the background through AuditaNETCore's CLS_ImpuestoProductoDAL. What the
    /// installer and the imports call (the book's structure, the taxes of a saved receipt) stays Guardata.Core's.
    /// </summary>
    public class CLS_ImpuestoProductoBAL : Guardata.Core.BusinessLayer.CLS_ImpuestoProducto_BAL
    {
        private readonly CLS_ImpuestoProductoDAL m_ImpuestoProductoDAL = new CLS_ImpuestoProductoDAL();

        /// <summary>Where the background saves report their progress.</summary>
        public new CLS_BackgroundCallBack CallBack
        {
            get { return m_ImpuestoProductoDAL.CallBack; }
            set { m_ImpuestoProductoDAL.CallBack = value; base.CallBack = value; }
        }

        /// <summary>The CFDI (Num_doc, UUID) invoiced between the two dates, of the origin, without payments.</summary>
        public DataTable GetXMLsRangoFecha(string FhaIni, string FhaFin, string Origin)
        {
            return m_ImpuestoProductoDAL.GetXMLsRangoFecha(FhaIni, FhaFin, Origin);
        }

        /// <summary>The CFDI (Num_doc, UUID, Mensaje) of the origin; a year, a month or UUIDs of 0 or blank leave that filter out.</summary>
        public DataTable GetXMLImport(int Year, int Month, string Origin, string UUIDs)
        {
            return m_ImpuestoProductoDAL.ObtenerXMLS(Year, Month, Origin, UUIDs);
        }

        /// <summary>Saves the taxes of the concepts of the CFDI listed, Buffer CFDI at a time.</summary>
        public void GuardaImpuestosDeLosProductos(DataTable dt, int Buffer)
        {
            m_ImpuestoProductoDAL.GuardaImpuestosDeLosProductos(dt, Buffer);
        }

        /// <summary>Saves every tax of every concept of the CFDI listed as a row of its own.</summary>
        public void GuardaImpuestosPorConcepto(DataTable dt, int MaxImport)
        {
            m_ImpuestoProductoDAL.GuardaImpuestosPorConcepto(dt, MaxImport);
        }
    }
}
