using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.Properties;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATWSProcess
{
    /// <summary>
    /// Catalog of the actions the SAT request engine can take (book Accion).
    /// </summary>
    public class CLS_AccionBAL
    {
        public const string BookName = "Accion";
        private readonly string TemplateVersion = "1.0.0.1";

        public CLS_AccionBAL(string ConnectionString = "")
        {
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_AccionInfo));
        }

        public DataTable GetDefaultData()
        {
            return CLS_DefaultCatalog.Load("Acciones_Default.xlsx", Resources.Acciones_Default);
        }
    }
}
