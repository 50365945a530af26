using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;

namespace SATProcessCore.BusinessLayer.DownloadCenter.DocumentsTypes
{
    /// <summary>
    /// Tax status certificates downloaded for the project's companies (book ConstanciaSituacionFiscal).
    /// </summary>
    public class ConstanciaSituacionFiscalBAL
    {
        public const string BookName = "ConstanciaSituacionFiscal";
        private readonly string TemplateVersion = "1.0.0.1";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, "RFC,TEXTO,13", "Fecha,FECHA,0", "SchedulingDocumentId,NUMERO,0", "Archivo,TEXTO,4000");
        }
    }
}
