using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter
{
    /// <summary>
    /// Per-company detail of the scheduled document log.
    /// </summary>
    public class CLS_ScheduledDocumentDetailLog_BAL
    {
        public const string BookName = "ScheduledDocumentDetailLog";
        private readonly string TemplateVersion = "1.0.0.1";

        public CLS_ScheduledDocumentDetailLog_BAL(string ConnectionString = "")
        {
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_ScheduledDocumentDetailLog_Info));
        }
    }
}
