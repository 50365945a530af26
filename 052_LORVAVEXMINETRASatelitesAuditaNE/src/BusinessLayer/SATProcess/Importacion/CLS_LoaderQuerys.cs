/*
 * Answers UUID lookups against one table and column chosen at construction, each through a single
 * scalar SQL query. The table and column names are written straight into the SQL text, while the
 * UUID is sent as the @uuid parameter. Every call opens and disposes its own connection. Only rows
 * whose num_doc is greater than zero count as found.
 */
namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.BusinessLayer.SATProcess.Importacion
{
    using System;
    using System.Data.SqlClient;

    public class CLS_LoaderQuerys
    {
        /// <summary>
        /// These three values are set only by the constructor. TableName and FieldName are pasted
        /// into the query text unquoted, so they must be valid SQL identifiers.
        /// </summary>
        private string TableName { get; set; } = string.Empty;
        private string FieldName { get; set; } = string.Empty;
        private string ConnectionString { get; set; } = string.Empty;

        public CLS_LoaderQuerys(string _connectionString, string _TableName, string _FieldName)
        {
            ConnectionString = _connectionString;
            TableName = _TableName;
            FieldName = _FieldName;
        }

        /// <summary>
        /// Indica si existe el registro en sqlServer con el uuid indicado
        /// </summary>
        /// <param name="_uuid"></param>
        /// <returns></returns>
        public bool ExistByUUID(string _uuid)
        {
            try
            {
                string query = $"if exists(select num_doc from {TableName} where {FieldName}=@uuid and num_doc>0) select cast(1 as bit) as [RESULTADO]; else " +
                               $"\tselect cast(0 as bit) AS [RESULTADO]; ";
                return (bool)ExecuteScalar(query, ConnectionString, 30, _uuid);
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Regresa el id del registro en sqlServer, una llave string
        /// </summary>
        /// <param name="_uuid"></param>
        /// <returns></returns>
        public int GetIdByUUID(string _uuid)
        {
            try
            {
                // With no match, @num_doc stays NULL, and isnull turns it into 0 so the else
                // branch returns 0.
                string query = $"declare @num_doc integer; select @num_doc = num_doc from {TableName} where {FieldName}=@uuid and num_doc>0; if (isnull(@num_doc,0)>0) select @num_doc as [RESULTADO]; else " +
                               $"\tselect 0 AS [RESULTADO]; ";
                return (int)ExecuteScalar(query, ConnectionString, 30, _uuid);
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
        }

        /// <summary>
        /// Throws when the query or connection string is null or empty. Every error, including that
        /// one, is written to the console and rethrown with the query text appended.
        /// </summary>
        private object ExecuteScalar(string Query, string ConnectionString, int CommandTimeout, string Uuid)
        {
            try
            {
                if (!string.IsNullOrEmpty(Query) && !string.IsNullOrEmpty(ConnectionString))
                {
                    using (SqlConnection SQLDBconnection = new SqlConnection(ConnectionString))
                    {
                        SQLDBconnection.Open();
                        using (SqlCommand SQLQuery = new SqlCommand(Query))
                        {
                            SQLQuery.Connection = SQLDBconnection;
                            SQLQuery.CommandTimeout = CommandTimeout;
                            // A null UUID is sent as an empty string, which can only match rows
                            // whose column holds an empty string.
                            SQLQuery.Parameters.AddWithValue("@uuid", (object)Uuid ?? string.Empty);
                            object objResult = SQLQuery.ExecuteScalar();
                            SQLDBconnection.Close();
                            return objResult;
                        }
                    }
                }
                else
                {
                    throw new Exception("No recibí los parámetros completos.");
                }
            }
            catch (Exception ex)
            {
                string MsgError = "Error: " + ex.Message + ". Al intentar ejecutar el siguiente query: " + Query + " - SQLConnectedSchema.ExecuteScalar";
                Console.WriteLine(MsgError);
                throw new Exception(MsgError);
            }
        }
    }
}
