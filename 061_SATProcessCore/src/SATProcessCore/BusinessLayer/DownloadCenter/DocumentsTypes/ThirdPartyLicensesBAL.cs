using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;

namespace SATProcessCore.BusinessLayer.DownloadCenter.DocumentsTypes
{
    /// <summary>
    /// Licences of the third-party products the project uses (book ThirdPartyLicenses).
    /// </summary>
    public class ThirdPartyLicensesBAL
    {
        public const string BookName = "ThirdPartyLicenses";
        private readonly string TemplateVersion = "1.0.0.1";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, "Producto,TEXTO,200", "Licencia,TEXTO,200", "Vigencia,FECHA,0");
        }
    }
}
