/*
 * Creates and runs two stored procedures that fill a daily table of counts taken from metadata and
 * from CFDIs, and reads that table back. The constructor resolves the connection string and
 * TableName from BookName. The two CreateStoredProcedure methods fill four placeholders in
 * resource SQL, three table names and one book id, and create or alter the procedure. The Importar
 * methods must come after them and return the first row's ERRORMESSAGE. GetDailySquaringsByDates
 * maps stored rows into CLS_CuadresDiariosInfo objects through GetEntityObject.
 * GetCuadresDiariosMetadatosVsCFDIs builds one row per calendar day, joins at most one stored row
 * to each day, and works out a status code from the current time.
 */
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.EntityObjects.SATProcess;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;

namespace SATProcessCore.DataLayer.SATProcess
{
    /// <summary>
    /// Each method opens its own connection or hands one to SqlHelper, so an instance keeps no open
    /// connection between calls.
    /// </summary>
    class CLS_CuadresDiariosDAL
    {
        /// <summary>
        /// Read by ImportarCuadresDiariosMetadatosVsCFDIsPorTipoComprobante and
        /// GetDailySquaringsByDates. The other methods take a connection_string argument instead.
        /// </summary>
        public string ConnectionString { get; set; }
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal;
        public const string BookName = "CuadresDiariosMetadatosVsCFDIs";
        /// <summary>
        /// Used as CommandTimeout in seconds and passed to every SqlHelper call.
        /// </summary>
        public const int TimeOut = 999;
        /// <summary>
        /// Looked up once in the constructor and put into the SQL of GetDailySquaringsByDates and
        /// GetCuadresDiariosMetadatosVsCFDIs.
        /// </summary>
        string TableName = string.Empty;

        public CLS_CuadresDiariosDAL(string connectionString = "")
        {
            // A blank or null argument falls back to the configured system connection string, and
            // MaestraDal receives the same value.
            ConnectionString = string.IsNullOrWhiteSpace(connectionString) ? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString : connectionString;
            MaestraDal = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
            TableName = MaestraDal.GetHeaderTableName(BookName);
        }

        public void CreateStoredProcedure_usp_CuadresDiariosMetadatosVsCFDIs(string connection_string)
        {
            try
            {
                string query = SATProcessCore.Properties.Resources.usp_CuadresDiariosMetadatosVsCFDIs;
                string _CFDIDailiesSATTable = MaestraDal.GetHeaderTableName("SAT_CFDI_Diario");
                string _maestraDesSATTable = MaestraDal.GetHeaderTableName("gMaestraSAT");
                string _metaDataSATTable = MaestraDal.GetHeaderTableName("gMetadatosSAT");
                // The book id is turned into text to fill $CuadresDiariosMetadatosVsCFDIs$. The
                // other three placeholders get table names.
                string _CuadresDiariosTableId = MaestraDal.GetBookIdbyTableName(BookName).ToString();


                query = query.Replace("$SAT_CFDI_Diario$", _CFDIDailiesSATTable);
                query = query.Replace("$gMaestraSAT$", _maestraDesSATTable);
                query = query.Replace("$gMetadatosSAT$", _metaDataSATTable);
                query = query.Replace("$CuadresDiariosMetadatosVsCFDIs$", _CuadresDiariosTableId);

                // The procedure is executed only when it is missing, or when
                // Funciones.StoredProcedureRequiresUpdate returns true for the filled-in text.
                if (SqlHelper.StoreProcedureExists("usp_CuadresDiariosMetadatosVsCFDIs"))
                {
                    if (Funciones.StoredProcedureRequiresUpdate("usp_CuadresDiariosMetadatosVsCFDIs", query, connection_string))
                    {
                        // The case-sensitive Replace produces ALTER only if the resource has
                        // CREATE PROCEDURE in exactly this form.
                        query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
                        SqlHelper.ExecuteNonQuery(query, connection_string, TimeOut);
                    }
                }
                else
                {
                    SqlHelper.ExecuteNonQuery(query, connection_string, TimeOut);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CreateStoredProcedure_usp_CuadresDiariosMetadatosVsCFDIs: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns null for a null RFC or an empty result, and otherwise the first row's
        /// ERRORMESSAGE, which may be empty. Unlike the per-type variant, it uses the
        /// connection_string argument.
        /// </summary>
        public string ImportarCuadresDiariosMetadatosVsCFDIs(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, string connection_string, int ProjectId = 0)
        {
            try
            {
                if (CompaniaRFC != null)
                {
                    using (SqlConnection con = new SqlConnection(connection_string))
                    {
                        con.Open();

                        using (SqlCommand cmd = new SqlCommand("usp_CuadresDiariosMetadatosVsCFDIs", con))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.CommandTimeout = TimeOut;
                            // The parameters are DateTime and the values are sent as given, so the
                            // time of day is kept instead of being cut to a date.
                            cmd.Parameters.Add(new SqlParameter("@FechaInicio", SqlDbType.DateTime)).Value = FechaInicio;
                            cmd.Parameters.Add(new SqlParameter("@FechaFinal", SqlDbType.DateTime)).Value = FechaFinal;
                            // The RFC is sent whole as an inferred string parameter, with no
                            // length limit applied here.
                            cmd.Parameters.AddWithValue("@CompaniaRFC", CompaniaRFC);

                            using (SqlDataAdapter sql = new SqlDataAdapter(cmd))
                            {
                                DataTable dt = new DataTable();
                                sql.Fill(dt);
                                // The connection was opened before Fill, so Fill leaves it open,
                                // and it is closed here once the rows are loaded.
                                con.Close();

                                if (dt != null && dt.Rows.Count > 0)
                                {
                                    if (!string.IsNullOrEmpty(dt.Rows[0]["ERRORMESSAGE"].ToString()))
                                    {
                                        // Logs only when the message is not empty, under a name
                                        // ending in ProjectId, for example
                                        // ImportarCuadresDiariosMetadatosVsCFDIs_0.
                                        Funciones.Log(string.Format("usp_CuadresDiariosMetadatosVsCFDIs: {0}", dt.Rows[0]["ERRORMESSAGE"]), string.Format("ImportarCuadresDiariosMetadatosVsCFDIs_{0}", ProjectId));
                                    }

                                    return dt.Rows[0]["ERRORMESSAGE"].ToString();
                                }
                            }
                        }
                    }
                }

                return null;
            }
            catch (Exception ex)
            {
                // Only the message is kept in the new exception, with no inner exception.
                throw new Exception("ImportarCuadresDiariosMetadatosVsCFDIs: " + ex.Message);
            }
        }

        /// <summary>
        /// Same create-or-alter steps, with the same four placeholders, applied to the
        /// SP_DailySquaringByTypeOfReceipt resource text.
        /// </summary>
        public void CreateStoredProcedure_SP_DailySquaringByTypeOfReceipt(string connection_string)
        {
            try
            {
                string query = SATProcessCore.Properties.Resources.SP_DailySquaringByTypeOfReceipt;
                string _CFDIDailiesSATTable = MaestraDal.GetHeaderTableName("SAT_CFDI_Diario");
                string _maestraDesSATTable = MaestraDal.GetHeaderTableName("gMaestraSAT");
                string _metaDataSATTable = MaestraDal.GetHeaderTableName("gMetadatosSAT");
                string _CuadresDiariosTableId = MaestraDal.GetBookIdbyTableName(BookName).ToString();


                query = query.Replace("$SAT_CFDI_Diario$", _CFDIDailiesSATTable);
                query = query.Replace("$gMaestraSAT$", _maestraDesSATTable);
                query = query.Replace("$gMetadatosSAT$", _metaDataSATTable);
                query = query.Replace("$CuadresDiariosMetadatosVsCFDIs$", _CuadresDiariosTableId);

                if (SqlHelper.StoreProcedureExists("SP_DailySquaringByTypeOfReceipt"))
                {
                    if (Funciones.StoredProcedureRequiresUpdate("SP_DailySquaringByTypeOfReceipt", query, connection_string))
                    {
                        query = query.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
                        SqlHelper.ExecuteNonQuery(query, connection_string, TimeOut);
                    }
                }
                else
                {
                    SqlHelper.ExecuteNonQuery(query, connection_string, TimeOut);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("CreateStoredProcedure_SP_DailySquaringByTypeOfReceipt: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Uses the instance ConnectionString. A null RFC returns null, an empty result returns an
        /// empty string, and otherwise it returns the first row's ERRORMESSAGE.
        /// </summary>
        public string ImportarCuadresDiariosMetadatosVsCFDIsPorTipoComprobante(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, eInvoiceType TipoComprobante, int ProjectId = 0)
        {
            try
            {
                if (CompaniaRFC == null)
                {
                    return null;
                }
                using (SqlConnection con = new SqlConnection(ConnectionString))
                {
                    con.Open();
                    using (SqlCommand cmd = new SqlCommand("SP_DailySquaringByTypeOfReceipt", con))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = TimeOut;
                        cmd.Parameters.Add(new SqlParameter("@FechaInicio", SqlDbType.DateTime)).Value = FechaInicio;
                        cmd.Parameters.Add(new SqlParameter("@FechaFinal", SqlDbType.DateTime)).Value = FechaFinal;
                        cmd.Parameters.AddWithValue("@CompaniaRFC", CompaniaRFC);
                        // The enum is sent as its underlying int.
                        cmd.Parameters.AddWithValue("@TipoComprobante", Convert.ToInt32(TipoComprobante));


                        using (SqlDataAdapter sql = new SqlDataAdapter(cmd))
                        {
                            DataTable dt = new DataTable();
                            sql.Fill(dt);
                            con.Close();

                            if (dt.Rows.Count > 0)
                            {
                                if (!string.IsNullOrEmpty(dt.Rows[0]["ERRORMESSAGE"].ToString()))
                                {
                                    Funciones.Log(string.Format("SP_DailySquaringByTypeOfReceipt: {0}", dt.Rows[0]["ERRORMESSAGE"]), string.Format("ImportarCuadresDiariosMetadatosVsCFDIsPorTipoComprobante_{0}", ProjectId));
                                }

                                return dt.Rows[0]["ERRORMESSAGE"].ToString();
                            }

                            return string.Empty;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception("ImportarCuadresDiariosMetadatosVsCFDIsPorTipoComprobante: " + ex.Message);
            }
        }

        /// <summary>
        /// Crea una entidad a partir de un _DataRow, el _DataRow debera ser el resultado de un Select
        /// </summary>
        /// <param name="row">fila a convertir a entidad</param>
        /// <returns></returns>
        private CLS_CuadresDiariosInfo GetEntityObject(DataRow row)
        {
            // Every column named below must exist in the row, or the indexer throws, and the catch
            // wraps that error. A DBNull column leaves its property at the default.
            try
            {
                if (row.ItemArray.Length == 0)
                {
                    throw new Exception("El row no tiene elementos validos");
                }

                CLS_CuadresDiariosInfo entity = new CLS_CuadresDiariosInfo();

                if (row["NUM_DOC"] != DBNull.Value)
                {
                    entity.Id = Convert.ToInt32(row["NUM_DOC"]);
                }

                if (row["Fecha"] != DBNull.Value)
                {
                    entity.Fecha = Convert.ToDateTime(row["Fecha"]);
                }

                if (row["EmitidasMeta"] != DBNull.Value)
                {
                    // Convert.ToInt32 throws OverflowException for a value outside the Int32
                    // range, and that also ends up wrapped below.
                    entity.EmitidasMeta = Convert.ToInt32(row["EmitidasMeta"]);
                }

                if (row["RecibidasMeta"] != DBNull.Value)
                {
                    entity.RecibidasMeta = Convert.ToInt32(row["RecibidasMeta"]);
                }

                if (row["EmitidasCFDI"] != DBNull.Value)
                {
                    entity.EmitidasCFDI = Convert.ToInt32(row["EmitidasCFDI"]);
                }

                if (row["RecibidasCFDI"] != DBNull.Value)
                {
                    entity.RecibidasCFDI = Convert.ToInt32(row["RecibidasCFDI"]);
                }

                if (row["DiferenciaEmitidasMetaVsCFDI"] != DBNull.Value)
                {
                    entity.DiferenciaEmitidasMetaVsCFDI = Convert.ToInt32(row["DiferenciaEmitidasMetaVsCFDI"]);
                }

                if (row["DiferenciaRecibidasMetaVsCFDI"] != DBNull.Value)
                {
                    entity.DiferenciaRecibidasMetaVsCFDI = Convert.ToInt32(row["DiferenciaRecibidasMetaVsCFDI"]);
                }

                if (row["Estatus"] != DBNull.Value)
                {
                    entity.Estatus = Convert.ToInt32(row["Estatus"]);
                }

                if (row["ValidadoCon"] != DBNull.Value)
                {
                    // These int casts to eValidationType and eMissingInvoiceType are not checked,
                    // so undefined numbers pass through as enum values.
                    entity.ValidadoCon = (eValidationType)Convert.ToInt32(row["ValidadoCon"]);
                }

                if (row["TipoComprobantesFaltantes"] != DBNull.Value)
                {
                    entity.TipoComprobantesFaltantes = (eMissingInvoiceType)Convert.ToInt32(row["TipoComprobantesFaltantes"]);
                }
                return entity;

            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        public List<CLS_CuadresDiariosInfo> GetDailySquaringsByDates(DateTime startDate, DateTime endDate)
        {
            List<CLS_CuadresDiariosInfo> resultList = new List<CLS_CuadresDiariosInfo>();

            try
            {
                // The 00:00:00 in the format is copied as literal text, so the time of both
                // arguments is ignored and each bound is midnight. An endDate at 18:30 therefore
                // still matches only rows stamped at midnight of that day or earlier.
                DataTable dtTemp = SqlHelper.ExecuteDatatable($"SELECT * FROM {TableName} WHERE NUM_DOC > 0 AND FECHA BETWEEN '{startDate:yyyy-MM-dd 00:00:00}' AND '{endDate:yyyy-MM-dd 00:00:00}'", ConnectionString, TimeOut);
                // No rows gives an empty list. An error on any one row ends the whole call.
                if (dtTemp.Rows.Count > 0)
                {
                    foreach (DataRow row in dtTemp.Rows)
                    {
                        resultList.Add(GetEntityObject(row));
                    }
                }

                return resultList;
            }
            catch (Exception ex)
            {
                throw new Exception("GetDailySquaringByDates: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns one row for every day from FechaInicio to FechaFinal, including days with no
        /// stored row. Each status is worked out from the server clock at the moment the query
        /// runs.
        /// </summary>
        public DataTable GetCuadresDiariosMetadatosVsCFDIs(DateTime FechaInicio, DateTime FechaFinal, string connection_string)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                // The recursive CTE starts at FechaInicio and adds a day while Fecha is before
                // FechaFinal. A three-day range gives the first row plus two more. A FechaFinal
                // earlier than FechaInicio still gives the single first row.
                sb.Append("WITH FechaCTE AS (");
                sb.Append($"SELECT CONVERT(DATE, '{FechaInicio:yyyy-MM-dd}') AS Fecha");
                sb.Append("   UNION ALL SELECT DATEADD(DAY, 1, Fecha) FROM FechaCTE ");
                sb.Append($"  WHERE Fecha < CONVERT(DATE,'{FechaFinal:yyyy-MM-dd}') ");
                sb.Append($"), CTE_Cuadres AS( ");
                sb.Append($"    SELECT *,   ");
                // Numbers the stored rows of each Fecha by NUM_DOC. Because the join keeps only
                // Row_Num 1, a day with several rows uses the one with the smallest NUM_DOC.
                sb.Append($"           ROW_NUMBER() OVER(PARTITION BY Fecha ORDER BY NUM_DOC) AS Row_Num  ");
                sb.Append($"    FROM {TableName} WHERE NUM_DOC > 0 ");
                sb.Append($") SELECT f.Fecha,  ");
                // A day with no joined row gets 0 in every count column.
                sb.Append($"  COALESCE(c.EmitidasMeta, 0) AS EmitidasMeta,   ");
                sb.Append($"  COALESCE(c.RecibidasMeta, 0) AS RecibidasMeta,   ");
                sb.Append($"  COALESCE(c.EmitidasMeta + c.RecibidasMeta, 0) AS TotalMetadatos,   ");
                sb.Append($"  COALESCE(c.EmitidasCFDI, 0) AS EmitidasCFDI,   ");
                sb.Append($"  COALESCE(c.RecibidasCFDI, 0) AS RecibidasCFDI,   ");
                sb.Append($"  COALESCE(c.EmitidasCFDI + c.RecibidasCFDI, 0) AS TotalCFDI,   ");
                sb.Append($"  COALESCE(c.DiferenciaEmitidasMetaVsCFDI, 0) AS DiferenciaEmitidasMetaVsCFDI,   ");
                sb.Append($"  COALESCE(c.DiferenciaRecibidasMetaVsCFDI, 0) AS DiferenciaRecibidasMetaVsCFDI,   ");
                sb.Append($"  COALESCE(c.DiferenciaEmitidasMetaVsCFDI + c.DiferenciaRecibidasMetaVsCFDI, 0) AS TotalDiferencia,   ");
                // The first matching branch wins. A day of today or later is -2. During the 96
                // hours from a day's midnight, no status gives -5, status 1 gives -3 and status 0
                // gives -4. Any other missing status gives -1. For example, yesterday with no row
                // is -5, two days ago with status 0 is -4, and six days ago with status 1 keeps 1.
                sb.Append($"  CASE     ");
                sb.Append($"     WHEN f.Fecha >= CONVERT(DATE, GETDATE()) THEN -2");
                sb.Append($"     WHEN GETDATE() BETWEEN f.Fecha AND DATEADD(HOUR, 96, CAST(f.Fecha AS DATETIME)) AND c.Estatus IS NULL THEN -5");
                // AND binds tighter than OR, so this condition is true whenever c.Estatus IS NULL.
                // That makes every later branch apply only to rows with a status.
                sb.Append($"     WHEN f.Fecha < CONVERT(DATE, GETDATE()) AND c.Estatus IS NULL OR c.Estatus IS NULL THEN -1");
                sb.Append($"     WHEN GETDATE() BETWEEN f.Fecha AND DATEADD(HOUR, 96, CAST(f.Fecha AS DATETIME)) AND c.Estatus = 1 THEN -3 ");
                sb.Append($"     WHEN GETDATE() BETWEEN f.Fecha AND DATEADD(HOUR, 96, CAST(f.Fecha AS DATETIME)) AND c.Estatus = 0 THEN -4");
                sb.Append($"     ELSE c.Estatus");
                sb.Append($"  END AS Estatus,");
                // -1 stands for a missing ValidadoCon, including days with no joined row.
                sb.Append($"  COALESCE(c.ValidadoCon, -1) AS ValidadoCon");
                // CTE_Cuadres holds only rows with NUM_DOC > 0 (the join repeats the filter), and
                // the LEFT JOIN still lists a day with none of them, with zero counts.
                sb.Append($" FROM FechaCTE f LEFT JOIN CTE_Cuadres c ON f.Fecha = c.Fecha AND c.NUM_DOC > 0 AND c.Row_Num = 1");
                // MAXRECURSION 0 removes the default limit of 100 recursions, so ranges longer
                // than 101 days do not fail.
                sb.Append($" ORDER BY f.Fecha ASC OPTION(MAXRECURSION 0); ");
                return SqlHelper.ExecuteDatatable(sb.ToString(), connection_string, TimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCuadresDiariosMetadatosVsCFDIs: " + ex.Message);
            }
        }
    }
}
