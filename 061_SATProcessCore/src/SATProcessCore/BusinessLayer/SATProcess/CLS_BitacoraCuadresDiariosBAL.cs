using System;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer;
using SATProcessCore.DataLayer.Books;
using SATProcessCore.EntityObjects.SATProcess;

namespace SATProcessCore.BusinessLayer.SATProcess
{
    /// <summary>
    /// Log of the daily reconciliation runs (book BitacoraCuadresDiarios).
    /// </summary>
    public class CLS_BitacoraCuadresDiariosBAL
    {
        public const string BookName = "BitacoraCuadresDiarios";
        private readonly string TemplateVersion = "1.0.0.1";
        private readonly CLS_BookTable Table;

        public CLS_BitacoraCuadresDiariosBAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public int Insert(CLS_BitacoraCuadresDiariosInfo BitacoraInfo)
        {
            if (BitacoraInfo == null)
                throw new ArgumentNullException(nameof(BitacoraInfo));
            return BitacoraInfo.ID = Table.Insert(CLS_BookTable.ToFields(BitacoraInfo));
        }

        public CLS_BookStructure GetBookStructure(string AssemblyName)
        {
            return CLS_BookTable.GetBookStructure(AssemblyName, BookName, TemplateVersion, typeof(CLS_BitacoraCuadresDiariosInfo));
        }
    }
}
