using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using SATProcessCore.DataLayer.Books;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Data access for the Estatus catalog book.
    /// </summary>
    public class CLS_EstatusDAL
    {
        public const string BookName = "Estatus";
        private readonly CLS_BookTable Table;

        public string ConnectionString { get { return Table.ConnectionString; } set { Table.ConnectionString = value; } }

        public CLS_EstatusDAL(string ConnectionString = "")
        {
            Table = new CLS_BookTable(BookName, ConnectionString);
        }

        public CLS_EstatusInfo GetEntityObject(int Id)
        {
            return CLS_BookTable.ToObject<CLS_EstatusInfo>(Table.SelectById(Id));
        }

        public int Insert(CLS_EstatusInfo EstatusInfo)
        {
            return EstatusInfo.Id = Table.Insert(CLS_BookTable.ToFields(EstatusInfo));
        }

        public int Update(CLS_EstatusInfo EstatusInfo)
        {
            return Table.Update(EstatusInfo.Id, CLS_BookTable.ToFields(EstatusInfo));
        }

        public int Delete(int Id)
        {
            return Table.Delete(Id);
        }
    }
}
