using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer
{
    /// <summary>
    /// The related UUIDs of the SAT CFDI (book of CLS_UUIDRelacionadoCFDI_DAL, columns of CLS_UUIDRelacionadoCFDI_Info), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_UUIDRelacionadoCFDI_BAL
    {
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, new CLS_UUIDRelacionadoCFDI_DAL().BookName, "CFDI relacionados de los CFDI del SAT", "IdTipo:NUMERO", "TipoRelacion", "UUIDMaestra", "IdOperacion:NUMERO", "UUIDRelacionado");
        }
    }
}
