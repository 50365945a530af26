/*
 * Looks up a single customer row, by RFC or by project id, in the table bound through
 * DefaultCrudConsoft. Both methods build a SELECT TOP 1 statement as text and run it through the
 * inherited query method. They return its first row, or null when query returns null, and any
 * error is logged and rethrown.
 */
using System;
using System.Data;
using System.Text;
using SATProcessCore.Infraestructure.Database.ConsoftDB;
using SATProcessCore.Shared.Errors;

namespace SATProcessCore.Infraestructure.Repositories
{
    public class CustomerRepository : DefaultCrudConsoft
    {
        public CustomerRepository(string bookName, string connectionString = "") : base(bookName, connectionString) {}

        public DataRow findByRfc(string rfc)
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.Append("SELECT TOP 1 * FROM ");
                sql.Append(TableName);
                sql.Append(" WHERE Rfc = '");
                // Doubling single quotes keeps the value inside the SQL literal, so A'B becomes
                // 'A''B'. A null rfc appends nothing and compares against an empty string.
                sql.Append(rfc == null ? null : rfc.Replace("'", "''"));
                sql.Append("'");
                // Only rows whose NUM_DOC is above zero can match.
                sql.Append(" AND NUM_DOC > 0;");

                var rows = query(sql);

                if (rows != null)
                {
                    return rows[0];
                }
                
                return null;
            }
            catch (Exception err)
            {
                HandlerError.Message(err, "Ocurrió un error durante la operación findByRfc");
                throw;
            }
        }

        public DataRow findByProject(int projectId)
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.Append("SELECT TOP 1 * FROM ");
                sql.Append(TableName);
                sql.Append(" WHERE ProjectId = ");
                // projectId is an int, so it is appended as a bare number without quotes.
                sql.Append(projectId);
                sql.Append(" AND NUM_DOC > 0;");

                var rows = query(sql);

                if (rows != null)
                {
                    return rows[0];
                }
                
                return null;
            }
            catch (Exception err)
            {
                HandlerError.Message(err, "Ocurrió un error durante la operación findByRfc");
                throw;
            }
        }
    }
}
