using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The names of the SAT's CFDI groups (book of CLS_GruposNombresSAT_DAL), written from the installer and the SAT viewers
    /// (xANC110012, xANC110013, xANC110312...): eFacturasCore's group names business class over the SAT book, as the
    /// viewers' settings hold it.
    /// </summary>
    public class CLS_GruposNombresSAT_BAL : Facturak.Business.CLS_GruposNombresBAL
    {
        public CLS_GruposNombresSAT_BAL()
        {
            dq = new CLS_GruposNombresSAT_DAL();
        }

        /// <summary>eFacturasCore's book, under the SAT book's name and columns.</summary>
        public new CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.ToSAT(new Facturak.Business.CLS_GruposNombresBAL().GetBookStructure(AssemblyName), dq.BookName);
        }
    }
}
