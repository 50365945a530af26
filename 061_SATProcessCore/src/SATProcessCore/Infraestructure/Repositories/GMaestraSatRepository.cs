/*
 * Queries a book's header table of SAT invoice rows for the earliest and latest invoice date in a
 * date range. It selects live rows whose UUID is 36 characters long, once for rows issued by a
 * given RFC and once for rows received by it. The SQL is built as text and run through the
 * inherited query on the connection chosen at construction. Both methods return the single
 * aggregate row, or null, and log then rethrow any error.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Infraestructure.Database.ConsoftDB;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Helpers;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using SATProcessCore.Infraestructure.Database.ConsoftDB.ValueObjects;
using SATProcessCore.Shared.Errors;
using System;
using System.Data;
using System.Text;

namespace SATProcessCore.Infraestructure.Repositories
{
    internal class GMaestraSatRepository : DefaultCrudConsoft
    {
        public GMaestraSatRepository(string bookName, string connectionString = "") : base(bookName, connectionString) { }

        /// <summary>
        /// MIN and MAX always produce one row, so on success the result is not null. When nothing
        /// matches, FechaMinima and FechaMaxima hold DBNull and callers must check for it before
        /// converting.
        /// </summary>
        public DataRow findLast3MonthIssued(string rfc, DateTime fechaInicial, DateTime fechaFinal)
        {
            try
            {
                // Doubling each single quote keeps the value inside the SQL literal; for example,
                // the text A'B is sent as 'A''B'. A null rfc stays null, so the concatenation
                // produces '' and the query matches only RFCs that are empty after trimming.
                string safeRfc = rfc?.Replace("'", "''");
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.Append("SELECT MIN(FechaFacturacionSAT) as FechaMinima, ");
                sqlBuilder.Append("MAX(FechaFacturacionSAT) as FechaMaxima ");
                sqlBuilder.Append("FROM " + TableName + " ");
                sqlBuilder.Append("WHERE NUM_DOC > 0 ");
                // Keeps only rows whose UUIDSAT is exactly 36 characters long.
                sqlBuilder.Append("AND LEN(UUIDSAT) = 36 ");
                // The stored RFC is trimmed on both sides, so rows saved with padding still match
                // an unpadded argument.
                sqlBuilder.Append("AND LTRIM(RTRIM(RFCEmisorSAT)) = '" + safeRfc + "' ");
                // CONVERT(DATE) drops the time of day, so both bounds are whole inclusive days and
                // any time part of fechaInicial or fechaFinal is ignored.
                sqlBuilder.Append("AND CONVERT(DATE,FechaFacturacionSAT) >= '" + $"{fechaInicial:yyyy-MM-dd}" + "' ");
                sqlBuilder.Append("AND CONVERT(DATE,FechaFacturacionSAT) <= '" + $"{fechaFinal:yyyy-MM-dd}" + "';");
                DataRowCollection responseAbsolute = base.query(sqlBuilder);
                if (responseAbsolute != null)
                {
                    return responseAbsolute[0];
                }
                else
                {
                    return null;
                }
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(findLast3MonthIssued));
                throw;
            }
        }

        /// <summary>
        /// The extra condition on RFCEmisorSAT excludes invoices a company issued to itself, so
        /// those count only as issued.
        /// </summary>
        public DataRow findLast3MonthReceived(string rfc, DateTime fechaInicial, DateTime fechaFinal)
        {
            try
            {
                string safeRfc = rfc?.Replace("'", "''");
                StringBuilder sqlBuilder = new StringBuilder();
                sqlBuilder.Append("SELECT MIN(FechaFacturacionSAT) as FechaMinima, ");
                sqlBuilder.Append("MAX(FechaFacturacionSAT) as FechaMaxima ");
                sqlBuilder.Append("FROM " + TableName + " ");
                sqlBuilder.Append("WHERE NUM_DOC > 0 ");
                sqlBuilder.Append("AND LEN(UUIDSAT) = 36 ");
                sqlBuilder.Append("AND LTRIM(RTRIM(RFCReceptorSAT)) = '" + safeRfc + "' ");
                sqlBuilder.Append("AND LTRIM(RTRIM(RFCEmisorSAT)) <> '" + safeRfc + "' ");
                sqlBuilder.Append("AND CONVERT(DATE,FechaFacturacionSAT) >= '" + $"{fechaInicial:yyyy-MM-dd}" + "' ");
                sqlBuilder.Append("AND CONVERT(DATE,FechaFacturacionSAT) <= '" + $"{fechaFinal:yyyy-MM-dd}" + "';");
                DataRowCollection responseAbsolute = base.query(sqlBuilder);
                if (responseAbsolute != null)
                {
                    return responseAbsolute[0];
                }
                else
                {
                    return null;
                }
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación " + nameof(findLast3MonthReceived));
                throw;
            }
        }
    }
}
