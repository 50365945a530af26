// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleTransaction, written from this project's callers:
// a SqlClient transaction on the stand-in database.
using System.Data.SqlClient;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleTransaction
    {
        internal readonly SqlTransaction Sql;

        internal OracleTransaction(SqlTransaction sql) { Sql = sql; }

        public void Commit() { Sql.Commit(); }

        public void Rollback() { Sql.Rollback(); }
    }
}
