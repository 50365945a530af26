using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The relation types of the SAT CFDI (book of CLS_TipoRelacionCFDI_DAL, columns of CLS_TipoRelacionCFDI_Info), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_TipoRelacionCFDI_BAL
    {
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, new CLS_TipoRelacionCFDI_DAL().BookName, "Tipos de relación de los CFDI del SAT", "Tipo", "UUIDMaestra", "IdOperacion:NUMERO");
        }
    }
}
