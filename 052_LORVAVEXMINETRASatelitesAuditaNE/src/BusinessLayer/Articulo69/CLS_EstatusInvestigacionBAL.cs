using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    /// <summary>
    /// The investigation statuses of the listed taxpayers (book of CLS_EstatusInvestigacionDAL, the columns it reads), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure,
    /// and from the article 69 windows, which list the statuses they offer.
    /// </summary>
    public class CLS_EstatusInvestigacionBAL
    {
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_EstatusInvestigacionDAL.BookName, "Estatus de investigación", "Estatus", "Descripcion");
        }

        /// <summary>The statuses (NUM_DOC, Estatus, descripcion).</summary>
        public DataTable ListaEstatusInvestigacion()
        {
            return new CLS_EstatusInvestigacionDAL().ListaEstatusInvestigacion();
        }
    }
}
