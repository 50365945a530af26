using System.Collections;
using System.Data;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.DownloadCenter;

namespace SATProcessCore.BusinessLayer.DownloadCenter.DocumentsTypes
{
    /// <summary>
    /// Per-company log of the tax status certificate downloads of the scheduled documents (book BitacoraSituacionFiscal, same
    /// columns as the scheduled document log).
    /// </summary>
    public class BitacoraSituacionFiscalBAL
    {
        public const string BookName = "BitacoraSituacionFiscal";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public BitacoraSituacionFiscalBAL(string ConnectionString)
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public DataTable GetLogBySchedulingDocumentId(int SchedulingDocumentId)
        {
            return Table.Select("ScheduledDocumentId = @Id", new Hashtable { { "@Id", SchedulingDocumentId } }, "NUM_DOC");
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_ScheduledDocumentLog_Info));
        }
    }
}
