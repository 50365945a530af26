using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.Articulo69
{
    /// <summary>
    /// The log of the changes of investigation status of the article 69 lists, written from the installer (ChkAuditaNET), which creates its book from GetBookStructure.
    /// </summary>
    public class CLS_HistorialEstatusInvestigacionArticulo69BAL
    {
        public const string BookName = "HistorialEstatusInvestigacionArticulo69";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_SATBookBuilder.Build(AssemblyName, BookName, "Historial de estatus de investigación del artículo 69", "RFC", "EstatusAnterior", "EstatusNuevo", "FechaCambio:FECHA", "Usuario", "Articulo");
        }
    }
}
