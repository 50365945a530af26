using System;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;

namespace SATProcessCore.DataLayer
{
    /// <summary>
    /// Helpers that the data-access classes share for one database.
    /// </summary>
    public class CLS_SQLFunctions
    {
        public string ConnectionString { get; set; }

        public CLS_SQLFunctions(string ConnectionString)
        {
            this.ConnectionString = ConnectionString;
        }

        /// <summary>
        /// Header table of a book in this database; empty when the book is not installed.
        /// </summary>
        public string GetHeaderTableName(string BookName)
        {
            return new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Whether an error message is SQL Server's (or the client's) timeout message, so the
        /// caller can retry instead of failing.
        /// </summary>
        public bool IsATimeOut(string Message)
        {
            return !string.IsNullOrEmpty(Message) &&
                (Message.IndexOf("timeout", StringComparison.OrdinalIgnoreCase) >= 0 || Message.IndexOf("tiempo de espera", StringComparison.OrdinalIgnoreCase) >= 0);
        }
    }
}
