using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;

namespace SATProcessCore.BusinessLayer.DownloadCenter.DocumentsTypes
{
    /// <summary>
    /// General log of the SATProcess processes (book Bitacora).
    /// </summary>
    public class BitacoraBAL
    {
        public const string BookName = "Bitacora";
        private readonly string TemplateVersion = "1.0.0.1";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, "Fecha,FECHA,0", "Proceso,TEXTO,200", "Mensaje,TEXTO,4000");
        }
    }
}
