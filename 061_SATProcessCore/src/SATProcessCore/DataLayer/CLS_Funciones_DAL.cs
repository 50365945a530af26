using System;
using System.Data.SqlClient;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.Global;

namespace SATProcessCore.DataLayer
{
    /// <summary>
    /// Database look-ups of the general functions.
    /// </summary>
    public class CLS_Funciones_DAL
    {
        /// <summary>
        /// Version ("[VERSION=a.b.c.d]" mark) written in the text of a stored procedure of the
        /// database; empty when the procedure does not exist or carries no mark.
        /// </summary>
        public string GetSPVersion(string sp_name, string connection_string)
        {
            SqlCommand command = new SqlCommand("SELECT OBJECT_DEFINITION(OBJECT_ID(@Name))");
            command.Parameters.AddWithValue("@Name", sp_name);
            object text = SqlHelper.ExecuteScalar(command, connection_string);
            return text == null || text == DBNull.Value ? string.Empty : Funciones.GetVersionFromText(text.ToString());
        }
    }
}
