using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.AutomaticDownloadParams;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// Book of the automatic download limits (one row: CFDI limit, request limit, divisions).
    /// </summary>
    public class CLS_BookStructureAutomaticDownloadParameters
    {
        public const string BookName = "automaticDownloadParams";

        public string TemplateVersion = "1.0.0.0";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(AutomaticDownloadParamsInfo));
        }
    }
}
