/*
 * Runs SQL text against SQL Server, opening a new connection for each call and closing it when the
 * call ends. The static overloads without a connection string use SysFunctions.Global's ebook
 * connection, so SysFunctions must be configured first. The instance members use the Global handed
 * to the constructor. Every operation sets a 999-second command timeout. On any failure it writes
 * a message naming the query to the console and throws a plain Exception with that text, without
 * keeping the original exception.
 */
using System;
using System.Data;
using System.Data.SqlClient;

namespace SATDownloaderCore.Classes
{
    public class SQLFunctions
    {
        /// <summary>
        /// The static members run on the project that SysFunctions configured; an instance runs on
        /// the project it is given.
        /// </summary>
        private static Global Global => SysFunctions.Global;

        private readonly Global _global;

        public SQLFunctions(Global global)
        {
            _global = global;
        }

        /// <summary>
        /// This goes through the static ExecuteScalar, so it gets the same empty-argument check and
        /// error wrapping.
        /// </summary>
        internal object ExecuteScalarOnProject(string query)
        {
            return ExecuteScalar(query, _global.EbookConnectionString);
        }

        /// <summary>
        /// The caller builds and owns the command. It is not disposed here, and once the using ends
        /// its Connection points to a closed connection.
        /// </summary>
        internal object ExecuteNonQueryOnProject(SqlCommand command)
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(_global.EbookConnectionString))
                {
                    connection.Open();
                    command.Connection = connection;
                    command.CommandTimeout = 999;
                    return command.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                // The error text comes first in the message, for example Error: Timeout expired.
                // Al intentar ejecutar el siguiente query: ...
                var errorMessage = string.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - ExecuteNonQuery", command.CommandText, ex.Message);
                Console.WriteLine(errorMessage);
                throw new Exception(errorMessage);
            }
        }

        public static DataTable ExecuteDataTable(string query)
        {
            return ExecuteDataTable(query, Global.EbookConnectionString);
        }

        /// <summary>
        /// Método que permite ejecutar una consulta SQL que regresa valores
        /// </summary>
        /// <param name="query">instrucción SQL</param>
        /// <param name="connectionString">Cadena de conexión a la base de datos</param>
        public static DataTable ExecuteDataTable(string query, string connectionString)
        {
            try
            {
                // This check sits inside the try, so the message for incomplete parameters is
                // itself wrapped by the catch below.
                if (string.IsNullOrEmpty(query) || string.IsNullOrEmpty(connectionString))
                {
                    throw new Exception("No recibí los parámetros completos.");
                }
                using (SqlConnection connection = new SqlConnection(connectionString))
                {
                    connection.Open();
                    using (var command = new SqlCommand(query, connection))
                    {
                        command.CommandTimeout = 999;
                        var table = new DataTable();
                        // The adapter uses the connection that is already open and leaves it open;
                        // the using around the connection closes it.
                        var adapter = new SqlDataAdapter(command);
                        adapter.Fill(table);
                        return table;
                    }
                }
            }
            catch (Exception ex)
            {
                var errorMessage = "Error: " + ex.Message + ". Al intentar ejecutar el siguiente query: " + query + " - ExecuteDataTable";
                Console.WriteLine(errorMessage);
                throw new Exception(errorMessage);
            }
        }

        public static object ExecuteNonQuery(string query)
        {
            return ExecuteNonQuery(query, Global.EbookConnectionString);
        }

        public static object ExecuteNonQuery(string query, string connectionString)
        {
            try
            {
                if (string.IsNullOrEmpty(query) || string.IsNullOrEmpty(connectionString))
                {
                    throw new Exception("No recibí los parámetros completos.");
                }
                using (SqlConnection connection = new SqlConnection(connectionString))
                {
                    connection.Open();
                    using (var command = new SqlCommand(query))
                    {
                        command.Connection = connection;
                        command.CommandTimeout = 999;
                        // The boxed int is the number of affected rows, or -1 for statements that
                        // change no rows.
                        return command.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                var errorMessage = string.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - ExecuteNonQuery", query, ex.Message);
                Console.WriteLine(errorMessage);
                throw new Exception(errorMessage);
            }
        }

        public static object ExecuteScalar(string query)
        {
            return ExecuteScalar(query, Global.EbookConnectionString);
        }

        public static object ExecuteScalar(string query, string connectionString)
        {
            try
            {
                if (string.IsNullOrEmpty(query) || string.IsNullOrEmpty(connectionString))
                {
                    throw new Exception("No recibí los parámetros completos.");
                }
                using (SqlConnection connection = new SqlConnection(connectionString))
                {
                    connection.Open();
                    using (var command = new SqlCommand(query))
                    {
                        command.Connection = connection;
                        command.CommandTimeout = 999;
                        // This returns the first column of the first row: null when there are no
                        // rows, and DBNull when that value is NULL.
                        return command.ExecuteScalar();
                    }
                }
            }
            catch (Exception ex)
            {
                var errorMessage = string.Format("Error: {1}. Al intentar ejecutar el siguiente query: {0} - ExecuteScalar", query, ex.Message);
                Console.WriteLine(errorMessage);
                throw new Exception(errorMessage);
            }
        }
    }
}
