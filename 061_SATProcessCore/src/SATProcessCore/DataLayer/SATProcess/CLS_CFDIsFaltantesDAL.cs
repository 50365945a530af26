/*
 * Creates two stored procedures from SQL text in the project resources, runs them, and reads back
 * the rows kept in a table found through MaestraDal. The constructor picks the connection string
 * and looks up TableName once from BookName. Each CreateStoredProcedure method fills the `$...$`
 * placeholders with two table names and a book id, then creates or alters its procedure. The two
 * Importar methods call those procedures and return the ERRORMESSAGE of the first result row, so
 * the procedures have to exist before they run. GetCFDIsFaltantes and GetMissingUUIDs query
 * TableName directly by date range, and GetMissingUUIDs maps each row through GetEntityObject.
 */
using LORVAVEX.EVRERA.DataAccess;
using SATProcessCore.EntityObjects.SATProcess;
using SATProcessCore.Global;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

namespace SATProcessCore.DataLayer.SATProcess
{
    /// <summary>
    /// No connection is kept between calls: each method opens and closes its own, or leaves that to
    /// SqlHelper, so one instance can serve many calls.
    /// </summary>
    class CLS_CFDIsFaltantesDAL
    {
        /// <summary>
        /// Only ImportarCFDIsFaltantesPorTipoComprobante and GetMissingUUIDs use this property. The
        /// other methods take a connection_string argument, so the two can point at different
        /// databases.
        /// </summary>
        public string ConnectionString { get; set; }
        LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal;
        public const string BookName = "CFDIsFaltantes";
        /// <summary>
        /// Used as CommandTimeout, which is in seconds, and passed as the third argument to every
        /// SqlHelper call.
        /// </summary>
        public const int TimeOut = 999;
        /// <summary>
        /// Set once in the constructor and put straight into the SQL text of GetCFDIsFaltantes and
        /// GetMissingUUIDs, so those queries read whatever table BookName resolves to.
        /// </summary>
        string TableName = string.Empty;

        public CLS_CFDIsFaltantesDAL(string connectionString = "")
        {
            // A null, empty or whitespace-only argument falls back to the configured system
            // connection string. The MaestraDal built next gets the same value.
            ConnectionString = string.IsNullOrWhiteSpace(connectionString) ? LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString : connectionString;
            MaestraDal = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
            // This lookup is not inside a try block, so anything it throws comes straight out of
            // the constructor.
            TableName = MaestraDal.GetHeaderTableName(BookName);
        }

        public void CreateStoredProcedure_usp_CFDIsFaltantes(string connection_string)
        {
            try
            {
                string query = SATProcessCore.Properties.Resources.usp_CFDIsFaltantes;
                string _maestraDesSATTable = MaestraDal.GetHeaderTableName("gMaestraSAT");
                string _metaDataSATTable = MaestraDal.GetHeaderTableName("gMetadatosSAT");
                // The book id, not a table name, fills $CFDIsFaltantes$. An id of 42, for example,
                // goes into the SQL as the text 42.
                string _CFDIsFaltantesTableId = MaestraDal.GetBookIdbyTableName(BookName).ToString();


                query = query.Replace("$gMaestraSAT$", _maestraDesSATTable);
                query = query.Replace("$gMetadatosSAT$", _metaDataSATTable);
                query = query.Replace("$CFDIsFaltantes$", _CFDIsFaltantesTableId);

                // An existing procedure is rewritten only when
                // Funciones.StoredProcedureRequiresUpdate returns true for the filled-in text.
                // Otherwise nothing is executed, so calling this again has no effect.
                if (SqlHelper.StoreProcedureExists("usp_CFDIsFaltantes"))
                {
                    if (Funciones.StoredProcedureRequiresUpdate("usp_CFDIsFaltantes", query, connection_string))
                    {
                        // string.Replace is ordinal and case-sensitive, so this turns the text
                        // into ALTER only when the resource spells CREATE PROCEDURE in exactly
                        // that uppercase form.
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
                // The method name is added to the front of the message, and the original exception
                // stays attached as the inner exception.
                throw new Exception("CreateStoredProcedure_usp_CFDIsFaltantes: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Same create-or-alter steps as the method above, with the same three placeholders,
        /// applied to the SP_MissingCFDIsByTypeOfReceipt resource text.
        /// </summary>
        public void CreateStoredProcedure_SP_MissingCFDIsByTypeOfReceipt(string connection_string)
        {
            try
            {
                string query = SATProcessCore.Properties.Resources.SP_MissingCFDIsByTypeOfReceipt;
                string _maestraDesSATTable = MaestraDal.GetHeaderTableName("gMaestraSAT");
                string _metaDataSATTable = MaestraDal.GetHeaderTableName("gMetadatosSAT");
                string _CFDIsFaltantesTableId = MaestraDal.GetBookIdbyTableName(BookName).ToString();


                query = query.Replace("$gMaestraSAT$", _maestraDesSATTable);
                query = query.Replace("$gMetadatosSAT$", _metaDataSATTable);
                query = query.Replace("$CFDIsFaltantes$", _CFDIsFaltantesTableId);

                if (SqlHelper.StoreProcedureExists("SP_MissingCFDIsByTypeOfReceipt"))
                {
                    if (Funciones.StoredProcedureRequiresUpdate("SP_MissingCFDIsByTypeOfReceipt", query, connection_string))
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
                throw new Exception("CreateStoredProcedure_SP_MissingCFDIsByTypeOfReceipt: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns null when CompaniaRFC is null or the procedure returns no rows. Otherwise it
        /// returns the first row's ERRORMESSAGE as text, which may be an empty string and is then
        /// not logged.
        /// </summary>
        public string ImportarCFDIsFaltantes(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, string connection_string, int ProjectId = 0)
        {
            try
            {
                if (CompaniaRFC != null)
                {
                    using (SqlConnection con = new SqlConnection(connection_string))
                    {
                        con.Open();

                        using (SqlCommand cmd = new SqlCommand("usp_CFDIsFaltantes", con))
                        {
                            cmd.CommandType = CommandType.StoredProcedure;
                            cmd.CommandTimeout = TimeOut;
                            // .Date removes the time of day to match the SqlDbType.Date parameter,
                            // so both ends are whole days.
                            cmd.Parameters.Add("@FechaInicio", SqlDbType.Date).Value = FechaInicio.Date;
                            cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = FechaFinal.Date;
                            // Values longer than the VarChar(20) parameter are cut down. A
                            // 25-character RFC, for example, keeps only its first 20 characters.
                            cmd.Parameters.Add("@CompaniaRFC", SqlDbType.VarChar, 20).Value = CompaniaRFC.Length <= 20 ? CompaniaRFC : CompaniaRFC.Substring(0, 20);

                            using (SqlDataAdapter sql = new SqlDataAdapter(cmd))
                            {
                                DataTable dt = new DataTable();
                                // The connection was opened above, so Fill leaves it open, and it
                                // is closed explicitly once the rows are buffered.
                                sql.Fill(dt);
                                con.Close();

                                if (dt != null && dt.Rows.Count > 0)
                                {
                                    // Only the first row is checked. If the result has no
                                    // ERRORMESSAGE column, the indexer throws, and the catch below
                                    // wraps that error.
                                    if (!string.IsNullOrEmpty(dt.Rows[0]["ERRORMESSAGE"].ToString()))
                                    {
                                        // The log name carries ProjectId, so with the default
                                        // argument it is ImportarCFDIsFaltantes_0.
                                        Funciones.Log(string.Format("usp_CFDIsFaltantes: {0}", dt.Rows[0]["ERRORMESSAGE"]), string.Format("ImportarCFDIsFaltantes_{0}", ProjectId));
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
                // Only the message goes into the new exception. The inner exception and its stack
                // trace are not attached.
                throw new Exception("ImportarCFDIsFaltantes: " + ex.Message);
            }
        }

        /// <summary>
        /// Uses the instance ConnectionString instead of an argument. It returns null only for a
        /// null RFC and an empty string when no rows come back. The RFC is passed whole as an
        /// inferred string parameter and is not truncated.
        /// </summary>
        public string ImportarCFDIsFaltantesPorTipoComprobante(DateTime FechaInicio, DateTime FechaFinal, string CompaniaRFC, eInvoiceType TipoComprobante, int ProjectId = 0)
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
                    using (SqlCommand cmd = new SqlCommand("SP_MissingCFDIsByTypeOfReceipt", con))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = TimeOut;
                        cmd.Parameters.Add("@FechaInicio", SqlDbType.Date).Value = FechaInicio.Date;
                        cmd.Parameters.Add("@FechaFinal", SqlDbType.Date).Value = FechaFinal.Date;
                        cmd.Parameters.AddWithValue("@CompaniaRFC", CompaniaRFC);
                        // The enum is sent as its underlying int value.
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
                                    Funciones.Log(string.Format("SP_MissingCFDIsByTypeOfReceipt: {0}", dt.Rows[0]["ERRORMESSAGE"]), string.Format("ImportarCFDIsFaltantesPorTipoComprobante_{0}", ProjectId));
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
                throw new Exception("ImportarCFDIsFaltantesPorTipoComprobante: " + ex.Message);
            }
        }

        public DataTable GetCFDIsFaltantes(DateTime FechaInicio, DateTime FechaFinal, string connection_string)
        {
            try
            {
                // Both dates are written as yyyy-MM-dd and compared with the date part of Fecha,
                // so both ends of BETWEEN include whole days. The CASE expressions have no ELSE,
                // so a Ubicacion or TipoComprobante outside 0 and 1 comes back as NULL.
                string query = $@"SELECT Fecha
                                  , RFCEmisor
                                  , RFCReceptor
                                  , UUID
                                  , CASE WHEN Ubicacion = 0 THEN 'CFDI' WHEN Ubicacion = 1 THEN 'Metadatos' END AS Ubicacion
                                  , CASE WHEN TipoComprobante = 0 THEN 'EMITIDO' WHEN TipoComprobante = 1 THEN 'RECIBIDO' END AS TipoComprobante
                               FROM {TableName} 
                              WHERE CONVERT(DATE, Fecha) BETWEEN CONVERT(NVARCHAR, '{FechaInicio:yyyy-MM-dd}', 120) AND CONVERT(NVARCHAR,'{FechaFinal:yyyy-MM-dd}', 120)";

                return SqlHelper.ExecuteDatatable(query.ToString(), connection_string, TimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCFDIsFaltantes: " + ex.Message);
            }
        }

        /// <summary>
        /// Crea una entidad a partir de un _DataRow, el _DataRow debera ser el resultado de un Select
        /// </summary>
        /// <param name="row">fila a convertir a entidad</param>
        /// <returns></returns>
        private CLS_CFDIsFaltantesInfo GetEntityObject(DataRow row)
        {
            // Every column read below must exist in the row, or the indexer throws. A DBNull value
            // leaves that property at its default.
            try
            {
                // A row with no columns is rejected before any column is read.
                if (row.ItemArray.Length == 0)
                {
                    throw new Exception("El row no tiene elementos validos");
                }

                CLS_CFDIsFaltantesInfo entity = new CLS_CFDIsFaltantesInfo();

                if (row["NUM_DOC"] != DBNull.Value)
                {
                    // NUM_DOC becomes the entity Id.
                    entity.Id = Convert.ToInt32(row["NUM_DOC"]);
                }

                if (row["Fecha"] != DBNull.Value)
                {
                    entity.Fecha = Convert.ToDateTime(row["Fecha"]);
                }

                if (row["RFCEmisor"] != DBNull.Value)
                {
                    entity.RFCEmisor = row["RFCEmisor"].ToString();
                }

                if (row["RFCReceptor"] != DBNull.Value)
                {
                    entity.RFCReceptor = row["RFCReceptor"].ToString();
                }

                if (row["UUID"] != DBNull.Value)
                {
                    entity.UUID = row["UUID"].ToString();
                }

                if (row["Ubicacion"] != DBNull.Value)
                {
                    entity.Ubicacion = Convert.ToInt32(row["Ubicacion"]);
                }

                if (row["TipoComprobante"] != DBNull.Value)
                {
                    // The int is cast to eInvoiceType without checking it, so an undefined number
                    // still becomes an enum value.
                    entity.TipoComprobante = (eInvoiceType)Convert.ToInt32(row["TipoComprobante"]);
                }

                return entity;

            }
            catch (Exception ex)
            {
                throw new Exception("GetEntityObject: " + ex.Message, ex);
            }
        }

        public List<CLS_CFDIsFaltantesInfo> GetMissingUUIDs(DateTime startDate, DateTime endDate)
        {
            List<CLS_CFDIsFaltantesInfo> resultList = new List<CLS_CFDIsFaltantesInfo>();

            try
            {
                // Rows with NUM_DOC 0 or less are left out. BETWEEN compares full timestamps, so a
                // row later in the day than endDate's time of day is excluded.
                DataTable dtTemp = SqlHelper.ExecuteDatatable($"SELECT * FROM {TableName} WHERE NUM_DOC > 0 AND FECHA BETWEEN '{startDate:yyyy-MM-dd HH:mm:ss}' AND '{endDate:yyyy-MM-dd HH:mm:ss}'", ConnectionString, TimeOut);
                // An empty result gives an empty list, never null. A failure on any one row stops
                // the whole call.
                if (dtTemp.Rows.Count > 0)
                {
                    foreach (DataRow row in dtTemp.Rows)
                    {
                        // Each row passes through GetEntityObject, so its checks and enum casts
                        // apply to every row.
                        resultList.Add(GetEntityObject(row));
                    }
                }

                return resultList;
            }
            catch (Exception ex)
            {
                throw new Exception("GetMissingUUIDs: " + ex.Message, ex);
            }
        }
    }
}
