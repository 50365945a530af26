// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleCommand, written from this project's callers.
// A stored function "owner.package.function" is called by that name, which SQL Server reads as
// database.schema.procedure (the SQL Server stand-in runs the procedure "function" of the connection's
// database); its RefCursor return value is the procedure's result set.
using System;
using System.Data;
using System.Data.SqlClient;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleCommand
    {
        readonly SqlCommand built;

        public OracleCommand() { }

        /// <summary>A command that SqlClient built (OracleCommandBuilder).</summary>
        internal OracleCommand(SqlCommand built) { this.built = built; }

        public OracleTransaction Transaction { get; set; }
        public OracleConnection Connection { get; set; }
        public string CommandText { get; set; } = string.Empty;
        public CommandType CommandType { get; set; } = CommandType.Text;
        /// <summary>Kept for the callers: SQL Server binds a procedure's parameters by name, whatever it says.</summary>
        public bool BindByName { get; set; }
        public OracleParameterCollection Parameters { get; } = new OracleParameterCollection();

        /// <summary>The same call for SqlClient; RefCursor parameters are not sent, the result sets stand for them.</summary>
        internal SqlCommand ToSqlCommand()
        {
            if (built != null)
            {
                built.Connection = Connection?.Sql;
                built.Transaction = Transaction?.Sql;
                return built;
            }
            var command = new SqlCommand(CommandText, Connection?.Sql) { CommandType = CommandType };
            foreach (var p in Parameters)
            {
                if (p.OracleDbType == OracleDbType.RefCursor) continue;
                command.Parameters.Add(new SqlParameter("@" + p.ParameterName, SqlDbType.Decimal)
                {
                    Direction = p.Direction,
                    Value = p.Value ?? DBNull.Value,
                });
            }
            command.Transaction = Transaction?.Sql;
            return command;
        }
    }
}
