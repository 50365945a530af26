// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleCommandBuilder, written from this project's callers:
// SqlClient's command builder makes the INSERT of the adapter's SELECT (one table, with its key).
using System.Data.SqlClient;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleCommandBuilder
    {
        readonly OracleDataAdapter adapter;

        public OracleCommandBuilder(OracleDataAdapter adapter) { this.adapter = adapter; }

        public OracleCommand GetInsertCommand()
        {
            adapter.Sql.SelectCommand = adapter.SelectCommand.ToSqlCommand();
            using (var builder = new SqlCommandBuilder(adapter.Sql))
                return new OracleCommand(builder.GetInsertCommand(true)) { Connection = adapter.SelectCommand.Connection };
        }
    }
}
