// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleDataAdapter, written from this project's callers.
// The work is SqlClient's data adapter over the stand-in database (see OracleConnection).
using System.Data;
using System.Data.SqlClient;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleDataAdapter
    {
        internal readonly SqlDataAdapter Sql = new SqlDataAdapter();

        public OracleDataAdapter() { }

        public OracleDataAdapter(OracleCommand selectCommand) { SelectCommand = selectCommand; }

        public OracleCommand SelectCommand { get; set; }

        /// <summary>The command Update runs for each added row (e.g. the one OracleCommandBuilder builds).</summary>
        public OracleCommand InsertCommand { get; set; }

        /// <summary>Fills the table srcTable of the data set with the rows the command returns; opens and closes
        /// the connection when it is closed, as a data adapter does.</summary>
        public int Fill(DataSet dataSet, string srcTable)
        {
            Sql.SelectCommand = SelectCommand.ToSqlCommand();
            return Sql.Fill(dataSet, srcTable);
        }

        /// <summary>Sends the rows added to the table srcTable through InsertCommand.</summary>
        public int Update(DataSet dataSet, string srcTable)
        {
            Sql.SelectCommand = SelectCommand?.ToSqlCommand();
            Sql.InsertCommand = InsertCommand?.ToSqlCommand();
            return Sql.Update(dataSet, srcTable);
        }
    }
}
