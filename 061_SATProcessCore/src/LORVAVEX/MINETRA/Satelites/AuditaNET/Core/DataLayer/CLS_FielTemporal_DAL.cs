using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects;
using SATProcessCore.DataLayer.Books;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer
{
    /// <summary>
    /// Data access for the project's FIEL (book Aud_FielTemporal, one row).
    /// </summary>
    public class CLS_FielTemporal_DAL
    {
        public const string BookName = "Aud_FielTemporal";
        private readonly CLS_BookTable Table = new CLS_BookTable(BookName);

        /// <summary>
        /// Book database; the system database unless set.
        /// </summary>
        public string ConnectionString { get { return Table.ConnectionString; } set { Table.ConnectionString = value; } }

        /// <summary>
        /// The latest FIEL saved, or null.
        /// </summary>
        public CLS_FielTemporalInfo GetFIEL()
        {
            return CLS_BookTable.ToObject<CLS_FielTemporalInfo>(Table.SelectFirst(orderBy: "NUM_DOC DESC"));
        }

        public int Insert(CLS_FielTemporalInfo FielInfo)
        {
            return FielInfo.Id = Table.Insert(CLS_BookTable.ToFields(FielInfo));
        }

        public int Update(CLS_FielTemporalInfo FielInfo)
        {
            return Table.Update(FielInfo.Id, CLS_BookTable.ToFields(FielInfo));
        }
    }
}
