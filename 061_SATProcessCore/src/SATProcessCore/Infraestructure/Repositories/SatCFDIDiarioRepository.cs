/*
 * Reads a daily CFDI summary table (Fecha, Cantidad, TipoComprobante) for a date range. It returns
 * either the earliest and latest day, or one row per stored record. There are two variants for
 * each purpose, one for TipoComprobante 0 and one for 1. The SQL is built as text and run through
 * the inherited query on the connection chosen at construction. None of these queries filters on
 * NUM_DOC, so rows made negative by delete are still included. Errors are logged with the class
 * name and rethrown.
 */
using System;
using System.Data;
using System.Text;
using SATProcessCore.Exceptions.Errors;
using SATProcessCore.Infraestructure.Database.ConsoftDB;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Helpers;
using SATProcessCore.Infraestructure.Database.ConsoftDB.Interfaces;
using SATProcessCore.Shared.Errors;

namespace SATProcessCore.Infraestructure.Repositories
{
    public class SatCFDIDiarioRepository : DefaultCrudConsoft
    {
        public SatCFDIDiarioRepository(string bookName, string connectionString = "") : base(bookName, connectionString) { }

        /// <summary>
        /// The inner query turns Fecha into a date, so the outer MIN and MAX return days without a
        /// time part. As an aggregate it always returns one row on success, with DBNull in both
        /// columns when no row matches.
        /// </summary>
        public DataRow findLast3MonthIssued(DateTime fechaInicial, DateTime fechaFinal)
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("SELECT");
                sql.AppendLine("    MIN(Fecha) AS FechaMinima,");
                sql.AppendLine("    MAX(Fecha) AS FechaMaxima");
                sql.AppendLine("FROM");
                sql.AppendLine("    (");
                sql.AppendLine("        SELECT");
                sql.AppendLine("            CONVERT(DATE, Fecha) AS Fecha,");
                sql.AppendLine("            Cantidad");
                sql.AppendLine("        FROM");
                sql.AppendLine("            " + TableName);
                sql.AppendLine("        WHERE");
                sql.AppendLine("            TipoComprobante = 0");
                // Bounds are sent as yyyy-MM-dd literals and compared against whole dates. A
                // record at 23:59 on the final day is therefore included.
                sql.AppendLine($"            AND CONVERT(DATE, Fecha) >= '{fechaInicial:yyyy-MM-dd}'");
                sql.AppendLine($"            AND CONVERT(DATE, Fecha) <= '{fechaFinal:yyyy-MM-dd}'");
                sql.AppendLine("    ) AS subconsulta;");

                DataRowCollection responseAbsolute = query(sql);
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
                HandlerError.Message(e, "Ocurrió un error durante la operación [SatCFDIDiarioRepository] -> " + nameof(findLast3MonthIssued));
                throw;
            }
        }

        /// <summary>
        /// Same query as findLast3MonthIssued, restricted to TipoComprobante 1.
        /// </summary>
        public DataRow findLast3MonthReceived(DateTime fechaInicial, DateTime fechaFinal)
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("SELECT");
                sql.AppendLine("    MIN(Fecha) AS FechaMinima,");
                sql.AppendLine("    MAX(Fecha) AS FechaMaxima");
                sql.AppendLine("FROM");
                sql.AppendLine("    (");
                sql.AppendLine("        SELECT");
                sql.AppendLine("            CONVERT(DATE, Fecha) AS Fecha,");
                sql.AppendLine("            Cantidad");
                sql.AppendLine("        FROM");
                sql.AppendLine("            " + TableName);
                sql.AppendLine("        WHERE");
                sql.AppendLine("            TipoComprobante = 1");
                sql.AppendLine($"            AND CONVERT(DATE, Fecha) >= '{fechaInicial:yyyy-MM-dd}'");
                sql.AppendLine($"            AND CONVERT(DATE, Fecha) <= '{fechaFinal:yyyy-MM-dd}'");
                sql.AppendLine("    ) AS subconsulta;");

                DataRowCollection responseAbsolute = query(sql);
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
                HandlerError.Message(e, "Ocurrió un error durante la operación [SatCFDIDiarioRepository] -> " + nameof(findLast3MonthReceived));
                throw;
            }
        }

        /// <summary>
        /// Returns one row per stored record, without grouping, so two records on the same day
        /// appear as two rows. Rows are ordered by Fecha. It returns null, not an empty collection,
        /// when the range has no rows.
        /// </summary>
        public DataRowCollection consultarEmitidosBD(DateTime fechaInicial, DateTime fechaFinal)
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("SELECT");
                sql.AppendLine("    CONVERT(DATE, Fecha) AS Fecha,");
                sql.AppendLine("    Cantidad");
                sql.AppendLine("FROM");
                sql.AppendLine("            " + TableName);
                sql.AppendLine("WHERE");
                sql.AppendLine("    TipoComprobante = 0");
                sql.AppendLine($"    AND CONVERT(DATE, Fecha) >= '{fechaInicial:yyyy-MM-dd}'");
                sql.AppendLine($"    AND CONVERT(DATE, Fecha) <= '{fechaFinal:yyyy-MM-dd}'");
                sql.AppendLine("ORDER BY");
                sql.AppendLine("    Fecha;");

                DataRowCollection responseAbsolute = query(sql);
                if (responseAbsolute != null)
                {
                    return responseAbsolute;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación [SatCFDIDiarioRepository] -> " + nameof(consultarEmitidosBD));
                throw;
            }
        }

        /// <summary>
        /// Same as consultarEmitidosBD, restricted to TipoComprobante 1.
        /// </summary>
        public DataRowCollection consultarRecibidosBD(DateTime fechaInicial, DateTime fechaFinal)
        {
            try
            {
                StringBuilder sql = new StringBuilder();

                sql.AppendLine("SELECT");
                sql.AppendLine("    CONVERT(DATE, Fecha) AS Fecha,");
                sql.AppendLine("    Cantidad");
                sql.AppendLine("FROM");
                sql.AppendLine("            " + TableName);
                sql.AppendLine("WHERE");
                sql.AppendLine("    TipoComprobante = 1");
                sql.AppendLine($"    AND CONVERT(DATE, Fecha) >= '{fechaInicial:yyyy-MM-dd}'");
                sql.AppendLine($"    AND CONVERT(DATE, Fecha) <= '{fechaFinal:yyyy-MM-dd}'");
                sql.AppendLine("ORDER BY");
                sql.AppendLine("    Fecha;");

                DataRowCollection responseAbsolute = query(sql);
                if (responseAbsolute != null)
                {
                    return responseAbsolute;
                }
                else
                {
                    return null;
                }
            }
            catch (Exception e)
            {
                HandlerError.Message(e, "Ocurrió un error durante la operación [SatCFDIDiarioRepository] -> " + nameof(consultarRecibidosBD));
                throw;
            }
        }
    }
}
