/*
 * Runs SQL text against SQL Server and returns a DataTable, a single value, or nothing. Each call
 * opens its own connection and disposes it before returning. The string overloads check their
 * input, wrap the text in a SqlCommand and pass it to the SqlCommand overloads. Failures are
 * printed to the console and rethrown as a plain Exception that holds only the built message.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace NorlaTix.Common
{
    internal class SqlHelper
    {
        public static DataTable ExecuteDataTable(string query, string connectionString)
        {
            try
            {
                // This check sits inside the try, so an empty query or connection string comes
                // back wrapped in the "Error: ..." message, while the other methods throw it
                // unwrapped.
                if (string.IsNullOrEmpty(query) || string.IsNullOrEmpty(connectionString))
                {
                    throw new Exception("No recibí los parámetros completos.");
                }

                using (SqlConnection sqlConnection = new SqlConnection(connectionString))
                {
                    sqlConnection.Open();

                    using (SqlCommand sqlCommand = new SqlCommand(query, sqlConnection))
                    {
                        // CommandTimeout is in seconds, so a query may run for about 16.6 minutes
                        // before it times out.
                        sqlCommand.CommandTimeout = 999;
                        DataTable dt = new DataTable();
                        // Fill loads every returned row into dt, so the whole result is held in
                        // memory.
                        new SqlDataAdapter(sqlCommand).Fill(dt);
                        return dt;
                    }
                }
            }
            catch (Exception ex)
            {
                string strEx = "Error: " + ex.Message + ". Al intentar ejecutar el siguiente query: " + query + " - ExecuteDataTable";
                Console.WriteLine(strEx);
                // The new Exception replaces the caught one, so its type and stack trace do not
                // reach callers.
                throw new Exception(strEx);
            }
        }

        public static void ExecuteNonQuery(string query, string connectionString)
        {
            if (string.IsNullOrEmpty(query) || string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("No recibí los parámetros completos.");
            }

            using (SqlCommand command = new SqlCommand(query))
            {
                ExecuteNonQuery(command, connectionString);
            }
        }

        public static void ExecuteNonQuery(SqlCommand command, string connectionString)
        {
            try
            {
                using (SqlConnection sqlConnection = new SqlConnection(connectionString))
                {
                    sqlConnection.Open();
                    // The caller's command gets its Connection replaced by this call's connection,
                    // which is disposed when the method returns.
                    command.Connection = sqlConnection;
                    command.CommandTimeout = 999;
                    command.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                string strEx = "Error: " + ex.Message;
                Console.WriteLine(strEx);
                throw new Exception(strEx);
            }
        }

        public static object ExecuteScalar(string query, string connectionString)
        {
            if (string.IsNullOrEmpty(query) || string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("No recibí los parámetros completos.");
            }

            using (SqlCommand command = new SqlCommand(query))
            {
                return ExecuteScalar(command, connectionString);
            }
        }

        public static object ExecuteScalar(SqlCommand command, string connectionString)
        {
            try
            {
                using (SqlConnection sqlConnection = new SqlConnection(connectionString))
                {
                    sqlConnection.Open();
                    command.Connection = sqlConnection;
                    command.CommandTimeout = 999;
                    // Returns the first column of the first row, or null when there are no rows.
                    return command.ExecuteScalar();
                }
            }
            catch (Exception ex)
            {
                string strEx = "Error: " + ex.Message + " - ExecuteScalar";
                Console.WriteLine(strEx);
                throw new Exception(strEx);
            }
        }
    }
}
