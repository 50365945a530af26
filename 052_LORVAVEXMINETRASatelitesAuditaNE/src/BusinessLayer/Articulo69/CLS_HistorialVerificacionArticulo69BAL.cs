using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.Articulo69;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    /// <summary>
    /// The log of the article 69 verifications (book of CLS_HistorialVerificacionArticulo69DAL, the columns it reads), written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_HistorialVerificacionArticulo69BAL
    {
        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, CLS_HistorialVerificacionArticulo69DAL.BookName, "Historial de verificaciones del artículo 69", "FechaVerificacion:FECHA", "TotalVericacion:NUMERO", "CantidadEncontrados:NUMERO", "Articulo");
        }
    }
}
