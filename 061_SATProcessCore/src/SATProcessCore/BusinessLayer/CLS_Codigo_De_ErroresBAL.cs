using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects;
using SATProcessCore.Properties;

namespace SATProcessCore.BusinessLayer
{
    /// <summary>
    /// Catalog of the codes the SAT services answer with (book CodigoDeErrores).
    /// </summary>
    public class CLS_Codigo_De_ErroresBAL
    {
        public const string BookName = "CodigoDeErrores";
        private readonly string TemplateVersion = "1.0.0.1";

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_Codigo_De_ErroresInfo));
        }

        public DataTable GetDefaultData()
        {
            return CLS_DefaultCatalog.Load("CodigoDeErrores_Default.xlsx", Resources.CodigoDeErrores_Default);
        }
    }
}
