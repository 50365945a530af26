// Stand-in for ODP.NET's Oracle.ManagedDataAccess.Client.OracleDataAdapter, written from this project's callers.
using System.Data;
using System.Data.SqlClient;

namespace Oracle.ManagedDataAccess.Client
{
    public sealed class OracleDataAdapter
    {
        readonly OracleCommand selectCommand;

        public OracleDataAdapter(OracleCommand selectCommand) { this.selectCommand = selectCommand; }

        /// <summary>Fills the table srcTable of the data set with the rows the command returns; opens and closes
        /// the connection when it is closed, as a data adapter does.</summary>
        public int Fill(DataSet dataSet, string srcTable)
        {
            using (var command = selectCommand.ToSqlCommand())
            using (var adapter = new SqlDataAdapter(command))
                return adapter.Fill(dataSet, srcTable);
        }
    }
}
