using System;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.Historics;

namespace SATProcessCore.BusinessLayer.Historics
{
    /// <summary>
    /// Executions of the historic process (book HistoricalExecutionLog, in the central database).
    /// </summary>
    public class CLS_HistoricalExecutionLog_BAL
    {
        public const string BookName = "HistoricalExecutionLog";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_HistoricalExecutionLog_BAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public CLS_HistoricalExecutionLog_Info GetEntityObject(int ID)
        {
            return CLS_BookTable.ToObject<CLS_HistoricalExecutionLog_Info>(Table.SelectById(ID));
        }

        /// <summary>
        /// The latest execution, or null when there has been none.
        /// </summary>
        public CLS_HistoricalExecutionLog_Info GetLastEntityObject()
        {
            return CLS_BookTable.ToObject<CLS_HistoricalExecutionLog_Info>(Table.SelectFirst(orderBy: "NUM_DOC DESC"));
        }

        public int Save(CLS_HistoricalExecutionLog_Info execution)
        {
            if (execution == null)
                throw new ArgumentNullException(nameof(execution));
            execution.ID = Table.Save(execution.ID, CLS_BookTable.ToFields(execution));
            return execution.ID;
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_HistoricalExecutionLog_Info));
        }
    }
}
