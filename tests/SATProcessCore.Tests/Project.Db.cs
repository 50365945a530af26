using System.Data.SqlClient;

namespace SATProcessCore.Tests
{
    public sealed partial class ProjectDb
    {
        /// <summary>Runs a statement on the project's System database; returns its first value.</summary>
        public static object Run(string connectionString, string sql, params (string Name, object Value)[] parameters)
        {
            using (var connection = new SqlConnection(connectionString))
            using (var command = new SqlCommand(sql, connection))
            {
                foreach (var (name, value) in parameters)
                    command.Parameters.AddWithValue(name, value);
                connection.Open();
                return command.ExecuteScalar();
            }
        }
    }
}
