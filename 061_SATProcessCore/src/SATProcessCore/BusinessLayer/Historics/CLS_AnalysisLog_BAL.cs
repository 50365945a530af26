using System;
using System.Collections;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.Historics;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// Progress log of each historic analysis (book HistoricalAnalysisLog).
    /// </summary>
    public class CLS_AnalysisLog_BAL
    {
        public const string BookName = "HistoricalAnalysisLog";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_AnalysisLog_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        /// <summary>
        /// The analysis's log; IsNullObject when it has none yet.
        /// </summary>
        public CLS_AnalysisLog_Info GetEntityObjectByAnalysisID(int AnalysisID)
        {
            return CLS_BookTable.ToObject<CLS_AnalysisLog_Info>(Table.SelectFirst("AnalysisID = @AnalysisID", new Hashtable { { "@AnalysisID", AnalysisID } }, "NUM_DOC DESC"))
                ?? new CLS_AnalysisLog_Info { IsNullObject = true };
        }

        public int Save(CLS_AnalysisLog_Info log)
        {
            if (log == null)
                throw new ArgumentNullException(nameof(log));
            log.ID = Table.Save(log.ID, CLS_BookTable.ToFields(log));
            return log.ID;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_AnalysisLog_Info));
        }
    }
}
