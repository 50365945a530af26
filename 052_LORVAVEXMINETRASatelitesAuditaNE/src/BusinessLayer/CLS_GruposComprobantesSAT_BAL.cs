using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The CFDI of the SAT's named groups: eFacturasCore's group business class over the SAT book (CLS_GruposComprobantesSAT_DAL),
    /// written from the installer and the SAT viewers (xANC110012, xANC110013, xANC110312...).
    /// </summary>
    public class CLS_GruposComprobantesSAT_BAL : Facturak.Business.CLS_GruposComprobantesBAL
    {
        public CLS_GruposComprobantesSAT_BAL()
        {
            m_GruposComprobantesDAL = new CLS_GruposComprobantesSAT_DAL();
        }

        /// <summary>eFacturasCore's book, under the SAT book's name and columns.</summary>
        public override CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.ToSAT(base.GetBookStructure(AssemblyName), m_GruposComprobantesDAL.BookName);
        }
    }
}
