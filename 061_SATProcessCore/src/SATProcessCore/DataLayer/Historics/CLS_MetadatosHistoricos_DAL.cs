/*
 * Reads and writes the "MetadatosHistoricos" book. The constructor settles a connection string and
 * uses CLS_MAESTRA to resolve the book's SQL header table, which is kept in HeaderTableName for
 * later calls. Most methods build SQL text by concatenation, run it through SqlHelper and return
 * DataTables, counts or entities mapped by GetEntityObject(DataRow); inserts and updates go
 * through Functions with CLS_FieldValues lists. Delete is soft and only negates NUM_DOC, which is
 * why most reads keep NUM_DOC > 0. Several queries compare the book with gMaestraSAT by UUID to
 * find missing records, and BulkHistoricMetadataTogMetadata moves one month of rows into the
 * gMetadatosSAT book inside a single transaction.
 */
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using static LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using GLOBAL = LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.EntityObjects.Historics;
using SATProcessCore.EntityObjects.Enums.Historics;
using static SATProcessCore.EntityObjects.Enums.Search;
using SATProcessCore.EntityObjects.SATWSProcess;
using SATProcessCore.Properties;

namespace SATProcessCore.DataLayer.Historics
{
    /// <summary>
    /// Each construction makes a database round trip to resolve the header table name. Some methods
    /// resolve table names again with their own CLS_MAESTRA and connection string, so they do not
    /// depend on the instance state.
    /// </summary>
    public class CLS_MetadatosHistoricos_DAL
    {
        #region Members

        #region MaestraDal
        /// <summary>
        /// Built in the constructor with the resolved connection string. GetCountImportedMetadata
        /// and BulkHistoricMetadataTogMetadata use it to look up table names; other methods declare
        /// a local variable of the same name, which hides this field inside those methods.
        /// </summary>
        CLS_MAESTRA MaestraDal;
        #endregion

        #region BookName
        /// <summary>
        /// Key passed to GetHeaderTableName to find the physical table. It is also used in error
        /// messages and in the temp table name built by CreateSPToBulkHistoricMetadata.
        /// </summary>
        public const string BookName = "MetadatosHistoricos";
        #endregion

        #region ConnectionStrings
        private string _ConnectionString;
        /// <summary>
        /// Assigning a new value after construction does not refresh MaestraDal or HeaderTableName,
        /// which were both resolved with the connection string in place when the constructor ran.
        /// </summary>
        public string ConnectionString
        {
            get { return _ConnectionString; }
            set { _ConnectionString = value; }
        }
        #endregion
        #region HeaderTableName
        /// <summary>
        /// Nombre de la tabla de encabezado del book
        /// </summary>
        public string HeaderTableName = string.Empty;
        #endregion
        #endregion

        #region CommandTimeOut
        /// <summary>
        /// Tiempo de espera en segundos para ejecutar cada comando.
        /// </summary>
        private readonly int CommandTimeOut = 900;
        #endregion

        #region Constructores
        /// <summary>
        /// Constructor de la clase.
        /// </summary>
        public CLS_MetadatosHistoricos_DAL(string ConnectionString = "")
        {
            // A null, empty or whitespace-only argument, including the default "", falls back to
            // the global system connection string.
            if (string.IsNullOrWhiteSpace(ConnectionString))
                this._ConnectionString = GLOBAL.CONFIG.SystemConnectionString;
            else
                this._ConnectionString = ConnectionString;

            // This must happen before the header lookup on the next step, because that lookup runs
            // over this connection.
            MaestraDal = new CLS_MAESTRA
            {
                ConnectionString = this.ConnectionString
            };

            // Resolved only once. If it comes back empty, GetEntityObject, GetEntityObjectByUUID,
            // Insert and Update return null or 0 without querying, and GetAllMetadataByDates
            // throws. Other methods put the value into their SQL as it is.
            this.HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }

        #endregion

        #region EscapeSql
        /// <summary>
        /// Doubles every single quote so the value can sit inside a single-quoted SQL literal. For
        /// example, O'Neil becomes O''Neil. A null input returns null, and concatenating it between
        /// quotes gives the empty literal ''.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value?.Replace("'", "''");
        }
        #endregion

        #region Métodos publicos
        #region GetEntityObject
        /// <summary>
        /// Looks up one record by NUM_DOC. ID is an int, so it goes into the SQL unquoted. The
        /// method returns null when the header table is unknown, when the query yields no table or
        /// when no row matches; only the first row is mapped. A soft-deleted record now has a
        /// negative NUM_DOC, so its original positive ID no longer finds it.
        /// </summary>
        public SATProcessCore.EntityObjects.Historics.CLS_MetadatosHistoricos_Info GetEntityObject(int ID)
        {
            if (!string.IsNullOrEmpty(this.HeaderTableName))
            {
                string sql = $"SELECT * FROM {this.HeaderTableName} WHERE NUM_DOC = {ID};";
                // The literal 900 matches CommandTimeOut, the per-command timeout in seconds.
                DataTable dt = SqlHelper.ExecuteDatatable(sql, this.ConnectionString, 900);
                if (dt != null)
                    if (dt.Rows.Count > 0)
                        return this.GetEntityObject(dt.Rows[0]);
            }
            return null;
        }

        /// <summary>
        /// Same flow as the lookup by ID, with the UUID escaped and quoted. There is no NUM_DOC
        /// filter, so soft-deleted rows can be returned. Without ORDER BY, if several rows share
        /// the UUID, which one comes first is not fixed.
        /// </summary>
        public CLS_MetadatosHistoricos_Info GetEntityObjectByUUID(string UUID)
        {
            if (!string.IsNullOrEmpty(this.HeaderTableName))
            {
                string sql = $"SELECT * FROM {this.HeaderTableName} WHERE UUID = \'{EscapeSql(UUID)}\';";
                DataTable dt = SqlHelper.ExecuteDatatable(sql, this.ConnectionString, 900);
                if (dt != null)
                    if (dt.Rows.Count > 0)
                        return this.GetEntityObject(dt.Rows[0]);
            }
            return null;
        }
        /// <summary>
        /// Copies each column into the entity and skips DBNull values, so those properties keep
        /// their defaults. The row must contain every column named below, because the DataRow
        /// indexer throws ArgumentException for a missing column. A null row throws instead of
        /// returning null.
        /// </summary>
        public SATProcessCore.EntityObjects.Historics.CLS_MetadatosHistoricos_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_MetadatosHistoricos_Info Info = new CLS_MetadatosHistoricos_Info();
                // Convert.ToInt32 throws OverflowException if the stored number is outside the int
                // range.
                if (row["NUM_DOC"] != DBNull.Value)
                    Info.ID = Convert.ToInt32(row["NUM_DOC"]);
                if (row["UUID"] != DBNull.Value)
                    Info.UUID = row["UUID"].ToString();
                if (row["RFCEmisor"] != DBNull.Value)
                    Info.RFCEmisor = row["RFCEmisor"].ToString();
                if (row["NombreEmisor"] != DBNull.Value)
                    Info.NombreEmisor = row["NombreEmisor"].ToString();
                if (row["RFCReceptor"] != DBNull.Value)
                    Info.RFCReceptor = row["RFCReceptor"].ToString();
                if (row["NombreReceptor"] != DBNull.Value)
                    Info.NombreReceptor = row["NombreReceptor"].ToString();
                if (row["RFCPAC"] != DBNull.Value)
                    Info.RFCPAC = row["RFCPAC"].ToString();
                // The column is FechaCertificacionSAT, but the entity property is
                // FechaCertificacion.
                if (row["FechaCertificacionSAT"] != DBNull.Value)
                    Info.FechaCertificacion = Convert.ToDateTime(row["FechaCertificacionSAT"]);
                if (row["FechaEmision"] != DBNull.Value)
                    Info.FechaEmision = Convert.ToDateTime(row["FechaEmision"]);
                // Monto is kept as text produced by the database value's ToString. For numeric
                // types that text follows the current culture's number format.
                if (row["Monto"] != DBNull.Value)
                    Info.Monto = row["Monto"].ToString();
                if (row["EfectoComprobante"] != DBNull.Value)
                    Info.EfectoComprobante = row["EfectoComprobante"].ToString();
                if (row["Estatus"] != DBNull.Value)
                    Info.Estatus = row["Estatus"].ToString();
                // Unlike the other dates, this value is converted to a string and parsed back. The
                // round trip depends on the current culture reading back the format it just wrote.
                if (row["FechaCancelacion"] != DBNull.Value)
                    Info.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacion"].ToString());

                return Info;
            }

            else
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }
        #endregion
        #region Insert
        /// <summary>
        /// Returns whatever Functions.InsertinBook returns for the book. It returns 0 when
        /// MetadatoSAT is null or HeaderTableName is empty. ID is not in the field list.
        /// </summary>
        public int Insert(CLS_MetadatosHistoricos_Info MetadatoSAT)
        {
            try
            {
                if (MetadatoSAT != null)
                {
                    // Dates go in as DateTime.ToString() in the current culture, and the FieldType
                    // tells the book layer how to treat each value. Here Monto is sent as NUMERIC,
                    // while Update sends it as STRING.
                    List<CLS_FieldValues> LstFields = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues("UUID", MetadatoSAT.UUID, FieldType.STRING),
                        new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor, FieldType.STRING),
                        new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor, FieldType.STRING),
                        new CLS_FieldValues("RFCReceptor", MetadatoSAT.RFCReceptor, FieldType.STRING),
                        new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor, FieldType.STRING),
                        new CLS_FieldValues("RFCPAC", MetadatoSAT.RFCPAC, FieldType.STRING),
                        new CLS_FieldValues("FechaCertificacionSAT", MetadatoSAT.FechaCertificacion.ToString(), FieldType.DateTime),
                        new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), FieldType.DateTime),
                        new CLS_FieldValues("Monto", MetadatoSAT.Monto, FieldType.NUMERIC),
                        new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante, FieldType.STRING),
                        new CLS_FieldValues("Estatus", MetadatoSAT.Estatus, FieldType.STRING)
                    };

                    // DateTime.MinValue is treated as "not cancelled". In that case the
                    // FechaCancelacion column is left out of the insert entirely instead of
                    // receiving a value.
                    if (MetadatoSAT.FechaCancelacion != DateTime.MinValue)
                        LstFields.Add(new CLS_FieldValues("FechaCancelacion", MetadatoSAT.FechaCancelacion.ToString(), FieldType.DateTime));

                    // The field list is built before this check, so with no header table the work
                    // is simply discarded and 0 is returned.
                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                        return Functions.InsertinBook(BookName, LstFields, null, ConnectionString);
                }

                return 0;
            }
            catch (Exception ex)
            {
                // Callers receive a plain Exception that carries only the original message. The
                // original exception type and stack are not attached.
                throw new Exception(ex.Message);
            }
        }
        #endregion
        #region Update
        /// <summary>
        /// Updates the record identified by MetadatoSAT.ID through Functions.UpdateinBook, with the
        /// same 0 result for a null entity or an empty header table name. Field types differ from
        /// Insert: FechaCertificacionSAT, Monto and FechaCancelacion are sent as STRING.
        /// FechaCancelacion is always included, so an unset value sends the text of
        /// DateTime.MinValue.
        /// </summary>
        public int Update(CLS_MetadatosHistoricos_Info MetadatoSAT)
        {
            try
            {
                if (MetadatoSAT != null)
                {
                    List<CLS_FieldValues> LstFields = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues("UUID", MetadatoSAT.UUID, FieldType.STRING),
                        new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor, FieldType.STRING),
                        new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor, FieldType.STRING),
                        new CLS_FieldValues("RFCReceptor", MetadatoSAT.RFCReceptor, FieldType.STRING),
                        new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor, FieldType.STRING),
                        new CLS_FieldValues("RFCPAC", MetadatoSAT.RFCPAC, FieldType.STRING),
                        new CLS_FieldValues("FechaCertificacionSAT", MetadatoSAT.FechaCertificacion.ToString(), FieldType.STRING),
                        new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), FieldType.DateTime),
                        new CLS_FieldValues("Monto", MetadatoSAT.Monto, FieldType.STRING),
                        new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante, FieldType.STRING),
                        new CLS_FieldValues("Estatus", MetadatoSAT.Estatus, FieldType.STRING),
                        new CLS_FieldValues("FechaCancelacion", MetadatoSAT.FechaCancelacion.ToString(), FieldType.STRING)
                    };

                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                        return Functions.UpdateinBook(BookName, LstFields, null, MetadatoSAT.ID, ConnectionString);
                }
                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }
        }
        #endregion
        #region Delete
        /// <summary>
        /// Marca un registro de metadatoSAT como eliminado dejando su NUM_DOC en negativo.
        /// </summary>
        /// <param name="ID">Identificador único del registro que se quiere eliminar</param>
        /// <returns>El número de registros afectados</returns>
        public int Delete(int ID)
        {
            // Soft delete. For example, NUM_DOC 42 becomes -42, and every query here that requires
            // NUM_DOC > 0 then skips the row. A second call with 42 matches nothing.
            // HeaderTableName is not checked, so an empty name produces invalid SQL.
            string sql = $"UPDATE {this.HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {ID}; SELECT @@RowCount ";
            // The result of ExecuteNonQuery is converted to int and returned as the affected
            // count.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(sql, ConnectionString, CommandTimeOut));
        }

        #endregion

        #region BulkInserts
        /// <summary>
        /// Creates a session temp table on the caller's connection and bulk-copies the DataTable
        /// into it. A # table lives only in the session that created it, so the caller must keep
        /// the same open connection for any statement that reads it afterwards. Errors are rethrown
        /// with a "BulkInserts:" prefix.
        /// </summary>
        private bool BulkInserts(DataTable data, SqlConnection SqlConnection)
        {
            try
            {
                string sTableName = "#TEMP_METADATA";
                StringBuilder sb = new StringBuilder();
                sb.Append("CREATE TABLE[dbo].[" + sTableName + "](");
                sb.Append("UUID NVARCHAR(50),");
                sb.Append("RFCEmisor NVARCHAR(50),");
                sb.Append("NombreEmisor NVARCHAR(200),");
                sb.Append("RFCReceptor NVARCHAR(50), ");
                sb.Append("NombreReceptor NVARCHAR(200),");
                sb.Append("RFCPAC NVARCHAR(50),");
                sb.Append("RFCEmisor NVARCHAR(50),");
                sb.Append("FechaCertificacionSAT DATETIME,");
                sb.Append("FechaEmision DATETIME,");
                sb.Append("MontoFLOAT,");
                sb.Append("EfectoComprobanteNVARCHAR(50),");
                sb.Append("Estatus NVARCHAR(50), ");
                sb.Append("FechaCancelacion DATETIME)");
                // The CREATE runs on the same SqlConnection that the SqlBulkCopy below uses. Only
                // that session can see the temp table.
                SqlHelper.ExecuteDatatable(sb.ToString(), SqlConnection);

                using (SqlBulkCopy Bulk = new SqlBulkCopy(SqlConnection))
                {
                    // Mappings are by column name, so the source DataTable must contain each of
                    // these names or WriteToServer fails.
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCReceptor", "RFCReceptor"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCPAC", "RFCPAC"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSAT", "FechaCertificacionSAT"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    Bulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));

                    // BulkCopyTimeout is in seconds.
                    Bulk.BulkCopyTimeout = 1000;
                    Bulk.DestinationTableName = sTableName;
                    Bulk.WriteToServer(data);
                }

                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("BulkInserts: " + ex.Message);
            }
        }
        #endregion

        #region GetCountImportedMetadata
        /// <summary>
        /// Counts book rows that have a matching gMaestraSAT row with the same UUID, with neither
        /// side soft-deleted, filtered by OrigenSAT and by FechaEmision. TipoComprobante 0 selects
        /// 'Clientes' and 1 selects 'Proveedores'; any other value throws, and the error is
        /// rewrapped by the catch. An inner join counts a UUID once for each matching gMaestraSAT
        /// row.
        /// </summary>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante)
        {
            try
            {
                // Both table names are resolved on every call through the instance MaestraDal
                // rather than read from HeaderTableName.
                string INFMTable = this.MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                string MATable = this.MaestraDal.GetHeaderTableName("gMaestraSAT"); ;
                // For an inner join, the NUM_DOC conditions in the ON clause filter the same rows
                // they would in WHERE.
                string sql = "SELECT COUNT(M.UUID) AS REGISTROS FROM " + INFMTable + " AS M INNER JOIN " + MATable + " AS MA ON M.UUID = MA.UUIDSAT " +
                    "AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 WHERE ";
                switch (TipoComprobante)
                {
                    case 0: //Clientes
                        sql += "MA.OrigenSAT = 'Clientes' ";
                        break;
                    case 1: //Provedores
                        sql += "MA.OrigenSAT = 'Proveedores' ";
                        break;
                    default:
                        throw new Exception("Tipo de comprobante no valido.");
                }
                // The "s" format is culture-invariant and has no fractional seconds. BETWEEN
                // includes both ends, so a FechaFinal at midnight leaves out the rest of that day.
                sql += string.Format("AND M.FechaEmision BETWEEN '{0}' AND '{1}'",
                    FechaInicial.ToString("s"), FechaFinal.ToString("s"));
                var registros = SqlHelper.ExecuteDatatable(sql, ConnectionString);
                // COUNT always yields exactly one row, so Rows[0] is present whenever the query
                // succeeds.
                return Convert.ToInt32(registros.Rows[0]["REGISTROS"]);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCountImportedMetadata: " + ex.Message);
            }

        }
        #endregion

        #region GetCanceledEmited
        /// <summary>
        /// Returns UUID, FechaEmision and FechaCancelacion for rows with Estatus = 0 issued by rfc
        /// within an inclusive date range. There is no NUM_DOC filter, so soft-deleted rows appear.
        /// A null rfc throws NullReferenceException at Trim, and the catch rewraps it with the
        /// inner exception attached.
        /// </summary>
        public DataTable GetCanceledEmited(DateTime initialDate, DateTime finalDate, string rfc)
        {
            try
            {
                var sqlBuilder = new StringBuilder();

                sqlBuilder.AppendLine("SELECT");
                sqlBuilder.AppendLine("UUID");
                sqlBuilder.AppendLine(",FechaEmision");
                sqlBuilder.AppendLine(",FechaCancelacion");
                sqlBuilder.AppendLine($"FROM " + this.HeaderTableName);
                sqlBuilder.AppendLine("WHERE ");
                sqlBuilder.AppendLine("Estatus = 0");
                // The RFC is trimmed before escaping, but the stored column is compared as it is,
                // without trimming.
                sqlBuilder.AppendLine("AND RFCEmisor = '" + EscapeSql(rfc.Trim()) + "'");
                sqlBuilder.AppendLine("AND FechaEmision BETWEEN");
                // In a .NET custom format, ':' is the culture's time separator, so this text can
                // vary with the current culture, unlike the "s" format.
                sqlBuilder.AppendLine($"'{initialDate:yyyy-MM-dd HH:mm:ss}' AND '{finalDate:yyyy-MM-dd HH:mm:ss}'");

                return SqlHelper.ExecuteDatatable(sqlBuilder.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCanceledReceived: " + ex.Message, ex);
            }
        }
        #endregion

        #region GetCanceledReceived
        /// <summary>
        /// Same shape as GetCanceledEmited, but selects rows where rfc is the receiver and not also
        /// the issuer. An invoice a company issued to itself is therefore reported only by
        /// GetCanceledEmited.
        /// </summary>
        public DataTable GetCanceledReceived(DateTime initialDate, DateTime finalDate, string rfc)
        {
            try
            {
                var sqlBuilder = new StringBuilder();

                sqlBuilder.AppendLine("SELECT");
                sqlBuilder.AppendLine("UUID");
                sqlBuilder.AppendLine(",FechaEmision");
                sqlBuilder.AppendLine(",FechaCancelacion");
                sqlBuilder.AppendLine("FROM " + this.HeaderTableName);
                sqlBuilder.AppendLine("WHERE ");
                sqlBuilder.AppendLine("Estatus = 0");
                sqlBuilder.AppendLine("AND RFCReceptor = '" + EscapeSql(rfc.Trim()) + "'");
                // Excluding self-issued rows keeps the received set disjoint from the emitted set
                // for the same RFC.
                sqlBuilder.AppendLine("AND RFCEmisor <> '" + EscapeSql(rfc.Trim()) + "'");
                sqlBuilder.AppendLine("AND FechaEmision BETWEEN");
                sqlBuilder.AppendLine($"'{initialDate:yyyy-MM-dd HH:mm:ss}' AND '{finalDate:yyyy-MM-dd HH:mm:ss}'");

                return SqlHelper.ExecuteDatatable(sqlBuilder.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetCanceledReceived: " + ex.Message, ex);
            }
        }
        #endregion

        #region GetEntityObjectByRankandproject

        /// <summary>
        /// Uses builderconnection for both the table lookup and the query, ignoring the instance
        /// connection. The range covers whole days: from the start of InitialDate's date up to, but
        /// not including, the day after FinalDate. For example, equal dates cover that one full
        /// day. Soft-deleted rows and rows with a null Monto are excluded.
        /// </summary>
        public List<CLS_MetadatosHistoricos_Info> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                List<CLS_MetadatosHistoricos_Info> Lista = new List<CLS_MetadatosHistoricos_Info>();
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA
                {
                    ConnectionString = builderconnection
                };
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // {1} appears twice, so both bounds apply to FechaEmision. The time of day on
                    // either input is dropped by the "yyyy-MM-dd" format.
                    string sql = string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<'{3}' AND NUM_DOC>0 AND {4} is not null",
                        HeaderTableName, "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto");
                    DataTable dt = SqlHelper.ExecuteDatatable(sql, builderconnection);
                    if (dt != null)
                        if (dt.Rows.Count > 0)
                            foreach (DataRow row in dt.Rows)
                            {
                                Lista.Add(this.GetEntityObject(row));
                            }

                    // An empty list is returned when the query yields no table or no rows. Only a
                    // missing header table throws.
                    return Lista;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                // Both this method and GetEntityObjectByRankFechas prefix their errors with
                // "GetEntityObjectByRank:", so the prefix alone does not tell which one failed.
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Runs the same whole-day query as GetEntityObjectByRankandproject, but over the instance
        /// connection string.
        /// </summary>
        public List<CLS_MetadatosHistoricos_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<CLS_MetadatosHistoricos_Info> Lista = new List<CLS_MetadatosHistoricos_Info>();
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                if (!string.IsNullOrEmpty(this.HeaderTableName))
                {
                    string sql = string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<'{3}' AND NUM_DOC>0 AND {4} is not null",
                        HeaderTableName, "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto");
                    DataTable dt = SqlHelper.ExecuteDatatable(sql, ConnectionString);
                    if (dt != null)
                        if (dt.Rows.Count > 0)
                            foreach (DataRow row in dt.Rows)
                            {
                                Lista.Add(this.GetEntityObject(row));
                            }
                    return Lista;
                }
                else
                {
                    throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds per-day counts for the company whose RFC comes from CLS_CompaniaBAL. First one
        /// Emitidos entry per day, then one Recibidos entry per day. For example, a three-day range
        /// gives six entries: three emitted, then three received. If the query returns no rows, the
        /// list is empty rather than filled with zero counts. Monto is not filtered here.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA() { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                List<CLS_SatCfdiDiarioInfo> Lista = new List<CLS_SatCfdiDiarioInfo>();
                // The company lookup runs before the header check, so it happens even when the
                // method later throws for a missing table. Empresa is used only once rows exist.
                CLS_CompaniaInfo Empresa = new CLS_CompaniaBAL() { ConnectionString = this.ConnectionString }.GetCompaniaInfo();
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    StringBuilder sb = new StringBuilder();
                    sb.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE FechaEmision >= '" + InitialDate.ToString("yyyy-MM-dd") + "'");
                    sb.AppendLine("AND FechaEmision < '" + FinalDate.AddDays(1).ToString("yyyy-MM-dd") + "' AND NUM_DOC > 0");
                    sb.AppendLine("ORDER BY FechaEmision");
                    DataTable dt = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);
                    if (dt != null)
                        if (dt.Rows.Count > 0)
                        {
                            // One "yyyy-MM-dd" string per calendar day from InitialDate.Date to
                            // FinalDate.Date inclusive. A FinalDate before InitialDate leaves the
                            // list empty and the result empty.
                            List<string> days = new List<string>();
                            for (DateTime date = InitialDate.Date; date <= FinalDate.Date; date = date.AddDays(1))
                            {
                                string day2 = date.ToString("yyyy-MM-dd");
                                if (!days.Contains(day2))
                                {
                                    days.Add(day2);
                                }
                            }
                            for (int i = 0; i < days.Count; i++)
                            {
                                // Select filters the rows already loaded in memory instead of
                                // querying again. Cantidad is the number of rows issued by the
                                // company on that day, between 00:00:00 and 23:59:59.
                                DataRow[] Newdt = dt.Select("RFCEmisor = '" + Empresa.Rfc + "' AND FechaEmision >= '" + days[i] + " 00:00:00' AND FechaEmision <= '" + days[i] + " 23:59:59'");
                                CLS_SatCfdiDiarioInfo Cfdi = new CLS_SatCfdiDiarioInfo()
                                {
                                    MasQuinientos = false,
                                    Fecha = Convert.ToDateTime(days[i]),
                                    Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente,
                                    TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos,
                                    Cantidad = Newdt.Length,
                                    IdSolicitud = 0
                                };
                                Lista.Add(Cfdi);
                            }
                            // The received pass does not exclude self-issued rows, so an invoice
                            // the company sent to itself is counted in both passes.
                            for (int i = 0; i < days.Count; i++)
                            {
                                DataRow[] Newdt = dt.Select("RFCReceptor = '" + Empresa.Rfc + "' AND FechaEmision >= '" + days[i] + " 00:00:00' AND FechaEmision <= '" + days[i] + " 23:59:59' ");
                                CLS_SatCfdiDiarioInfo Cfdi = new CLS_SatCfdiDiarioInfo()
                                {
                                    MasQuinientos = false,
                                    Fecha = Convert.ToDateTime(days[i]),
                                    Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente,
                                    TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos,
                                    Cantidad = Newdt.Length,
                                    IdSolicitud = 0
                                };
                                Lista.Add(Cfdi);
                            }
                        }

                    return Lista;
                }
                else
                {
                    throw new Exception("No encontré la tabla de encabezado del book [MetadatosHistoricos].");
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        #endregion

        #region Consultar Numero registro por mes por tipo

        /// <summary>
        /// Returns full book rows issued by RFC. Adding one second to EndDate and using &lt; makes
        /// the upper bound exclusive: an EndDate of 23:59:59 becomes a bound of 00:00:00 on the
        /// next day, so fractions within the last second are kept. Soft-deleted rows and rows with
        /// a null Monto are excluded.
        /// </summary>
        public DataTable GetEmitedMetadataByDates(DateTime StartDate, DateTime EndDate, string RFC)
        {
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0 AND");
                SqlCommand.AppendLine("FechaEmision >= '" + StartDate.ToString("s") + "' AND");
                SqlCommand.AppendLine("FechaEmision < '" + EndDate.AddSeconds(1).ToString("s") + "' AND");
                SqlCommand.AppendLine("Monto IS NOT NULL AND");
                SqlCommand.AppendLine("RFCEmisor = '" + EscapeSql(RFC) + "'");
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMetadatosByFechas: " + ex.Message);
            }
        }

        /// <summary>
        /// Same range and filters as GetEmitedMetadataByDates, restricted to rows where RFC is the
        /// receiver and not also the issuer.
        /// </summary>
        public DataTable GetReceivedMetadataByDates(DateTime StartDate, DateTime EndDate, string RFC)
        {
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE NUM_DOC > 0 AND");
                SqlCommand.AppendLine("FechaEmision >= '" + StartDate.ToString("s") + "' AND");
                SqlCommand.AppendLine("FechaEmision < '" + EndDate.AddSeconds(1).ToString("s") + "' AND");
                SqlCommand.AppendLine("Monto IS NOT NULL AND");
                SqlCommand.AppendLine("RFCReceptor = '" + EscapeSql(RFC) + "' AND");
                SqlCommand.AppendLine("RFCEmisor <> '" + EscapeSql(RFC) + "'");
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMetadatosByFechas: " + ex.Message);
            }
        }
        /// <summary>
        /// Counts one day's rows issued by RFCEmisor, using the given Connection for both the table
        /// lookup and the query. Fecha is parsed with Convert.ToDateTime under the current culture,
        /// and an unparsable value throws and is rewrapped. All matching rows are loaded and
        /// counted client-side.
        /// </summary>
        public int ConteoMetadatosEmitidos(string Fecha, string RFCEmisor, string Connection)
        {
            try
            {
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA() { ConnectionString = Connection };
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                DateTime date = Convert.ToDateTime(Fecha);
                // In .NET custom formats, '/' is the culture's date separator, so these bounds
                // take the current culture's separator rather than always a slash.
                string _fecha = date.ToString("yyyy/MM/dd");
                string mañana = date.AddDays(1).ToString("yyyy/MM/dd");
                // Placeholder {3} is the escaped RFC, and {4} and {5} are the day and the next
                // day, which makes the range exclusive at the next midnight.
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'",
                    HeaderTableName, "RFCEmisor", "FechaEmision", EscapeSql(RFCEmisor), _fecha, mañana), Connection);
                return dt.Rows.Count;
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }
        /// <summary>
        /// Mirror of ConteoMetadatosEmitidos on RFCReceptor. Self-issued rows are not excluded
        /// here, unlike the other received queries.
        /// </summary>
        public int ConteoMetadatosRecibidos(string Fecha, string RFCReceptor, string Connection)
        {
            try
            {
                DateTime date = Convert.ToDateTime(Fecha);
                string _fecha = date.ToString("yyyy/MM/dd");
                string mañana = date.AddDays(1).ToString("yyyy/MM/dd");
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA() { ConnectionString = Connection };
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'",
                    HeaderTableName, "RFCReceptor", "FechaEmision", EscapeSql(RFCReceptor), _fecha, mañana), Connection);
                return dt.Rows.Count;
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Counts gMaestraSAT rows per invoice date for the company as issuer, using the table name
        /// as a literal instead of a book lookup. It returns Fecha and Cantidad for every day that
        /// has at least one row; days with none are absent. Both the stored and the supplied RFC
        /// are trimmed before comparing, and the date range is inclusive.
        /// </summary>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("SELECT");
                SqlCommand.AppendLine("    CONVERT(DATE,FechaFacturacionSAT) as Fecha");
                SqlCommand.AppendLine("    ,COUNT(NUM_DOC) AS Cantidad");
                SqlCommand.AppendLine("FROM gMaestraSAT");
                SqlCommand.AppendLine("WHERE NUM_DOC > 0");
                SqlCommand.AppendLine($"AND CONVERT(DATE,FechaFacturacionSAT) >= '{FechaInicial.ToString("yyyy-MM-dd")}'");
                SqlCommand.AppendLine($"AND CONVERT(DATE,FechaFacturacionSAT) <= '{FechaFinal.ToString("yyyy-MM-dd")}'");
                // Only rows whose UUIDSAT text is exactly 36 characters long are counted.
                SqlCommand.AppendLine("AND LEN(UUIDSAT) = 36");
                SqlCommand.AppendLine("AND LTRIM(RTRIM(RFCEmisorSAT)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                SqlCommand.AppendLine("GROUP BY CONVERT(DATE,FechaFacturacionSAT)");
                SqlCommand.AppendLine("ORDER BY Fecha");
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }

        }

        /// <summary>
        /// Same per-day count as ConsultarEmitidosBD, for rows where the company is the receiver
        /// and not also the issuer.
        /// </summary>
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("SELECT");
                SqlCommand.AppendLine("    CONVERT(DATE,FechaFacturacionSAT) AS Fecha");
                SqlCommand.AppendLine("    ,COUNT(NUM_DOC) AS Cantidad");
                SqlCommand.AppendLine("FROM gMaestraSAT");
                SqlCommand.AppendLine("WHERE NUM_DOC > 0");
                SqlCommand.AppendLine($"AND CONVERT(DATE,FechaFacturacionSAT) >= '{FechaInicial:yyyy-MM-dd}'");
                SqlCommand.AppendLine($"AND CONVERT(DATE,FechaFacturacionSAT) <= '{FechaFinal:yyyy-MM-dd}'");
                SqlCommand.AppendLine("AND LEN(UUIDSAT) = 36");
                SqlCommand.AppendLine("AND LTRIM(RTRIM(RFCReceptorSAT)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                SqlCommand.AppendLine("AND LTRIM(RTRIM(RFCEmisorSAT)) <> '" + EscapeSql(CompanyRFC.Trim()) + "'");
                SqlCommand.AppendLine("GROUP BY CONVERT(DATE,FechaFacturacionSAT)");
                SqlCommand.AppendLine("ORDER BY Fecha");
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), Connection, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarRecibidosBD: " + ex.Message);
            }
        }

        #endregion Consultar Numero registro por mes por tipo

        #region Lay 12 - GetTotalComprobantes

        /// <summary>
        /// Counts book rows in an inclusive timestamp range. Emitidos filters on the issuer; any
        /// other TipoComprobante value falls to the receiver branch, which does not exclude
        /// self-issued rows. Here trimming is applied to the supplied RFC literal, not to the
        /// stored column. It returns 0 if no row comes back.
        /// </summary>
        public int GetTotalComprobantes(DateTime FechaInicial, DateTime FechaFinal, string RFC, CLS_SolicitudUsuario_Info.Tipo_Comprobante TipoComprobante)
        {
            try
            {
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA
                {
                    ConnectionString = this.ConnectionString
                };

                // The table name is resolved on every call with a fresh CLS_MAESTRA on the
                // instance connection.
                string TableName = MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                StringBuilder stb = new StringBuilder();
                stb.AppendLine("SELECT Count(NUM_DOC) AS Cantidad");
                stb.AppendLine("FROM " + TableName);
                stb.AppendLine("WHERE NUM_DOC > 0");
                stb.AppendLine("AND FechaEmision >= '" + FechaInicial.ToString("s") + "'");
                stb.AppendLine("AND FechaEmision <= '" + FechaFinal.ToString("s") + "'");
                switch (TipoComprobante)
                {
                    case CLS_SolicitudUsuario_Info.Tipo_Comprobante.Emitidos:
                        stb.AppendLine("AND Len(UUID) = 36");
                        stb.AppendLine("AND RfcEmisor = LTRIM(RTRIM('" + EscapeSql(RFC) + "'))");
                        break;
                    default:
                        stb.AppendLine("AND Len(UUID) = 36");
                        stb.AppendLine("AND RFCReceptor = LTRIM(RTRIM('" + EscapeSql(RFC) + "'))");
                        break;
                }
                DataTable dtResultado = SqlHelper.ExecuteDatatable(stb.ToString(), this.ConnectionString);
                if (dtResultado != null && dtResultado.Rows.Count > 0)
                    return Convert.ToInt32(dtResultado.Rows[0]["Cantidad"]);
                else
                    return 0;
            }
            catch (Exception ex)
            {
                throw new Exception("GetTotalComprobantes: " + ex.Message);
            }
        }
        #endregion Lay 12 - GetTotalComprobantes

        #region GetTables
        /// <summary>
        /// Gives the same Fecha and Cantidad shape as ConsultarEmitidosBD, but counts the book's
        /// rows per FechaEmision date, excluding soft-deleted rows and UUIDs that are not 36
        /// characters long.
        /// </summary>
        public DataTable GetTableEmitidos(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC)
        {
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("SELECT");
                SqlCommand.AppendLine("    CONVERT(date,FechaEmision) as Fecha,");
                SqlCommand.AppendLine("    COUNT(NUM_DOC) as Cantidad");
                SqlCommand.AppendLine("FROM " + this.HeaderTableName);
                SqlCommand.AppendLine("WHERE NUM_DOC > 0");
                SqlCommand.AppendLine("AND LTRIM(RTRIM(RFCEmisor)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                // The interpolation inserts the plain column name. Converting to date before
                // BETWEEN makes both ends cover whole days.
                SqlCommand.AppendLine($"AND (Convert(date,{"FechaEmision"})) BETWEEN '{FechaInicial:yyyy-MM-dd}'");
                SqlCommand.AppendLine($"AND '{FechaFinal:yyyy-MM-dd}'");
                SqlCommand.AppendLine("AND LEN(UUID) = 36");
                SqlCommand.AppendLine("GROUP BY (Convert(date,FechaEmision))");
                SqlCommand.AppendLine("ORDER BY Fecha");
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }

        }

        /// <summary>
        /// Book-side counterpart of ConsultarRecibidosBD: per-day counts where the company is the
        /// receiver and not also the issuer.
        /// </summary>
        public DataTable GetTableRecibidos(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC)
        {
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("SELECT");
                SqlCommand.AppendLine("    CONVERT(date,FechaEmision) as Fecha,");
                SqlCommand.AppendLine("    COUNT(NUM_DOC) as Cantidad");
                SqlCommand.AppendLine("FROM " + this.HeaderTableName);
                SqlCommand.AppendLine("WHERE NUM_DOC > 0");
                SqlCommand.AppendLine("AND LTRIM(RTRIM(RFCReceptor)) = '" + EscapeSql(CompanyRFC.Trim()) + "'");
                SqlCommand.AppendLine("AND LTRIM(RTRIM(RFCEmisor)) <> '" + EscapeSql(CompanyRFC.Trim()) + "'");
                SqlCommand.AppendLine($"AND (Convert(date,{"FechaEmision"})) BETWEEN '{FechaInicial:yyyy-MM-dd}'");
                SqlCommand.AppendLine($"AND '{FechaFinal:yyyy-MM-dd}'");
                SqlCommand.AppendLine("AND LEN(UUID) = 36");
                SqlCommand.AppendLine("GROUP BY (Convert(date,FechaEmision))");
                SqlCommand.AppendLine("ORDER BY Fecha");
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, CommandTimeOut);
            }
            catch (Exception ex)
            {
                throw new Exception("GetTableRecibidosBD: " + ex.Message);
            }
        }

        #endregion

        #region Consultar SAT_Maestra
        /// <summary>
        /// Devuelve los registros cuyo UUID no se encuentra en la Maestra SAT (faltantes) del sistema local del usuario.
        /// </summary>
        /// <returns></returns>
        public DataTable GetMissingEmitedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            // The returned rows are the company's issued book rows in the range whose UUID has no
            // match in gMaestraSAT. They are produced in three steps: copy the book rows to
            // #METADATA, copy the master UUIDs to #MASTERSAT, then anti-join the two into #RESULT.
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                // These guards drop leftover temp tables from the same session before the SELECT
                // INTO statements below, which fail if their target table already exists.
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#METADATA')) IS NOT NULL");
                SqlCommand.AppendLine("\tDROP TABLE #METADATA");
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#GMASTERSAT')) IS NOT NULL");
                SqlCommand.AppendLine("\tDROP TABLE #MASTERSAT");
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#RESULT')) IS NOT NULL");
                SqlCommand.AppendLine("\tDROP TABLE #RESULT");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT M.UUID,");
                SqlCommand.AppendLine("M.RFCEmisor,");
                SqlCommand.AppendLine("M.RFCReceptor,");
                SqlCommand.AppendLine("M.FechaEmision,");
                SqlCommand.AppendLine("M.FechaCertificacionSAT,");
                SqlCommand.AppendLine("M.FechaCancelacion,");
                SqlCommand.AppendLine("M.Monto,");
                SqlCommand.AppendLine("M.Estatus,");
                SqlCommand.AppendLine("M.EfectoComprobante");
                // No NUM_DOC filter is applied to the book side here, so soft-deleted rows can be
                // reported as missing.
                SqlCommand.AppendLine("INTO #METADATA FROM " + this.HeaderTableName + " M");
                SqlCommand.AppendLine($"WHERE M.{"FechaEmision"} BETWEEN '{StartDate:yyyy-MM-dd HH:mm:ss}' AND '{EndDate:yyyy-MM-dd HH:mm:ss}'");
                SqlCommand.AppendLine("AND M.RFCEmisor = '" + EscapeSql(CompanyRFC) + "'");

                SqlCommand.AppendLine("");
                // The master side keeps only non-deleted rows with a 36-character UUIDSAT for the
                // same issuer and inclusive range.
                SqlCommand.AppendLine($"SELECT G.UUIDSAT INTO #MASTERSAT FROM gMaestraSAT G WHERE G.FECHAFACTURACIONSAT BETWEEN '{StartDate:yyyy-MM-dd HH:mm:ss}' AND '{EndDate:yyyy-MM-dd HH:mm:ss}'");
                SqlCommand.AppendLine("AND G.NUM_DOC > 0 AND LEN(G.UUIDSAT) = 36 AND G.RFCEMISORSAT = '" + EscapeSql(CompanyRFC) + "'");
                SqlCommand.AppendLine("");

                // The LEFT JOIN with IS NULL keeps only the unmatched rows. For example, book
                // UUIDs A, B and C against master UUIDs A and C leave only B.
                SqlCommand.AppendLine("SELECT M.* INTO #RESULT FROM #METADATA M LEFT JOIN #MASTERSAT G ON M.UUID = G.UUIDSAT WHERE G.UUIDSAT IS NULL");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT * FROM #RESULT");
                SqlCommand.AppendLine("");
                // The drops run after the result set has been produced, so they only tidy up the
                // session.
                SqlCommand.AppendLine("DROP TABLE #METADATA");
                SqlCommand.AppendLine("DROP TABLE #MASTERSAT");
                SqlCommand.AppendLine("DROP TABLE #RESULT");

                // SELECT INTO statements return no result set, so the table returned here is the
                // SELECT * FROM #RESULT.
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMissingEmitedUUIDs: " + ex.Message);
            }
        }
        /// <summary>
        /// Devuelve los registros cuyo UUID no se encuentra en la Maestra SAT (faltantes) del sistema local del usuario.
        /// </summary>
        /// <returns></returns>
        public DataTable GetMissingReceivedUUIDs(DateTime StartDate, DateTime EndDate, string CompanyRFC)
        {
            // Same three-step anti-join as GetMissingEmitedUUIDs. Both sides are restricted to
            // rows where CompanyRFC is the receiver and not also the issuer.
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#METADATA')) IS NOT NULL");
                SqlCommand.AppendLine(" DROP TABLE #METADATA");
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#GMASTERSAT')) IS NOT NULL");
                SqlCommand.AppendLine("\tDROP TABLE #MASTERSAT");
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#RESULT')) IS NOT NULL");
                SqlCommand.AppendLine("\tDROP TABLE #RESULT");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT M.UUID,");
                SqlCommand.AppendLine("M.RFCEmisor,");
                SqlCommand.AppendLine("M.RFCReceptor,");
                SqlCommand.AppendLine("M.FechaEmision,");
                SqlCommand.AppendLine("M.FechaCertificacionSAT,");
                SqlCommand.AppendLine("M.FechaCancelacion,");
                SqlCommand.AppendLine("M.Monto,");
                SqlCommand.AppendLine("M.Estatus,");
                SqlCommand.AppendLine("M.EfectoComprobante");
                SqlCommand.AppendLine("INTO #METADATA FROM " + this.HeaderTableName + " M");
                SqlCommand.AppendLine($"WHERE M.{"FechaEmision"} BETWEEN '{StartDate:yyyy-MM-dd HH:mm:ss}' AND '{EndDate:yyyy-MM-dd HH:mm:ss}'");
                // The receiver filter must match the filter on the master side below; otherwise
                // rows would be reported as missing only because the two sides select different
                // sets.
                SqlCommand.AppendLine("AND M.RFCReceptor = '" + EscapeSql(CompanyRFC) + "' AND M.RFCEmisor <> '" + EscapeSql(CompanyRFC) + "'");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine($"SELECT G.UUIDSAT INTO #MASTERSAT FROM gMaestraSAT G WHERE G.FECHAFACTURACIONSAT BETWEEN '{StartDate:yyyy-MM-dd HH:mm:ss}' AND '{EndDate:yyyy-MM-dd HH:mm:ss}'");
                SqlCommand.AppendLine("AND G.NUM_DOC > 0 AND LEN(G.UUIDSAT) = 36 AND G.RFCRECEPTORSAT = '" + EscapeSql(CompanyRFC) + "' AND G.RFCEMISORSAT <> '" + EscapeSql(CompanyRFC) + "'");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT M.* INTO #RESULT FROM #METADATA M LEFT JOIN #MASTERSAT G ON M.UUID = G.UUIDSAT WHERE G.UUIDSAT IS NULL");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT * FROM #RESULT");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("DROP TABLE #METADATA");
                SqlCommand.AppendLine("DROP TABLE #MASTERSAT");
                SqlCommand.AppendLine("DROP TABLE #RESULT");

                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), this.ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetMissingReceivedUUIDs: " + ex.Message);
            }
        }
        /// <summary>
        /// Devuelve todos los registros faltantes con base en los UUIDs de los metadatos locales del usuario.
        /// </summary>
        /// <returns></returns>
        public DataTable GetAllMissingInvoicesByMetadataInfo(DateTime StartDate, DateTime EndDate)
        {
            // Same anti-join as the two methods above but with no RFC filter on either side, so
            // the whole book range is compared with the whole gMaestraSAT range.
            try
            {
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#METADATA')) IS NOT NULL");
                SqlCommand.AppendLine(" DROP TABLE #METADATA");
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#GMASTERSAT')) IS NOT NULL");
                SqlCommand.AppendLine("\tDROP TABLE #MASTERSAT");
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#RESULT')) IS NOT NULL");
                SqlCommand.AppendLine("\tDROP TABLE #RESULT");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT M.UUID,");
                SqlCommand.AppendLine("M.RFCEmisor,");
                SqlCommand.AppendLine("M.RFCReceptor,");
                SqlCommand.AppendLine("M.FechaEmision,");
                SqlCommand.AppendLine("M.FechaCertificacionSAT,");
                SqlCommand.AppendLine("M.FechaCancelacion,");
                SqlCommand.AppendLine("M.Monto,");
                SqlCommand.AppendLine("M.Estatus,");
                SqlCommand.AppendLine("M.EfectoComprobante");
                SqlCommand.AppendLine("INTO #METADATA FROM " + this.HeaderTableName + " M");
                // As in the other missing-UUID queries, the book side is not filtered on NUM_DOC.
                SqlCommand.AppendLine($"WHERE M.{"FechaEmision"} BETWEEN '{StartDate:yyyy-MM-dd HH:mm:ss}' AND '{EndDate:yyyy-MM-dd HH:mm:ss}'");

                SqlCommand.AppendLine("");
                SqlCommand.AppendLine($"SELECT G.UUIDSAT INTO #MASTERSAT FROM gMaestraSAT G WHERE G.FECHAFACTURACIONSAT BETWEEN '{StartDate:yyyy-MM-dd HH:mm:ss}' AND '{EndDate:yyyy-MM-dd HH:mm:ss}'");
                SqlCommand.AppendLine("AND G.NUM_DOC > 0 AND LEN(G.UUIDSAT) = 36");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT M.* INTO #RESULT FROM #METADATA M LEFT JOIN #MASTERSAT G ON M.UUID = G.UUIDSAT WHERE G.UUIDSAT IS NULL");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT * FROM #RESULT");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("DROP TABLE #METADATA");
                SqlCommand.AppendLine("DROP TABLE #MASTERSAT");
                SqlCommand.AppendLine("DROP TABLE #RESULT");

                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetAllMissingInvoicesByMetadataInfo: " + ex.Message);
            }
        }

        #endregion Consultar SAT_Maestra

        #region CreateSPToBulkHistoricMetadata
        /// <summary>
        /// Crea o actualiza el SP SP_BulkInsertHistoricMetadata a partir del recurso SP_BulkInsertMetadata.
        /// Recibe el PROJECT_ID como parámetro para nombrar la tabla temporal y ejecuta el script.
        /// </summary>
        /// <returns></returns>
        public void CreateSPToBulkHistoricMetadata(int ProjectID)
        {
            // Loads the SQL script resource, renames the procedure, substitutes the @HEADERTABLE
            // and @TEMPTABLENAME tokens and executes it. For example, ProjectID 7 gives
            // #TEMP_MetadatosHistoricos_7. If the procedure already exists, CREATE PROCEDURE
            // becomes ALTER PROCEDURE. String.Replace changes every case-sensitive occurrence, so
            // the script must spell "CREATE PROCEDURE" exactly like this.
            try
            {
                string resource = Resources.SP_BulkInsertMetadata;
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA();
                string headerTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosHistoricos_DAL.BookName);
                resource = resource.Replace("SP_BulkInsertMetadata", "SP_BulkInsertHistoricMetadata");
                resource = resource.Replace("@HEADERTABLE", headerTableName);
                resource = resource.Replace("@TEMPTABLENAME", $"#TEMP_{BookName}_{ProjectID}");
                if (SqlHelper.StoreProcedureExists("SP_BulkInsertHistoricMetadata"))
                    resource = resource.Replace("CREATE PROCEDURE", "ALTER PROCEDURE");
                SqlHelper.ExecuteNonQuery(resource, ConnectionString, 900);

            }
            catch (Exception)
            {
                // A bare throw rethrows the exception with its original type and stack, unlike the
                // wrapping used elsewhere in this class.
                throw;
            }
        }
        #endregion CreateSPToBulkHistoricMetadata

        /// <summary>
        /// Devuelve todos los registros faltantes entre SAT y la BD del cliente.
        /// </summary>
        /// <param name="startDate">Fecha Inicial</param>
        /// <param name="endDate">Fecha Final</param>
        /// <param name="by">Búsqueda por Emitidos, Recibidos o Ambos</param>
        /// <returns></returns>
        public DataTable GetDBMissingInvoicesByDates(DateTime startDate, DateTime endDate, string RFC,
            FindBy by = FindBy.Both)
        {
            // Returns non-deleted book rows in the range whose UUID is absent from gMaestraSAT,
            // with display aliases such as [RFC EMISOR]. The FindBy value only adds extra filters,
            // and each added clause starts with AND so that it continues the WHERE line before it.
            try
            {
                string GMSTWhereClause = string.Empty;
                string METAWhereClause = string.Empty;

                // Both, and any enum value not listed, leave both clauses empty, so neither side
                // is filtered by RFC.
                switch (by)
                {
                    case FindBy.Emited:
                        GMSTWhereClause = "AND GM.RFCEMISORSAT = '" + EscapeSql(RFC) + "'\r\n";
                        METAWhereClause = "AND M.RFCEMISOR = '" + EscapeSql(RFC) + "'\r\n";
                        break;
                    case FindBy.Received:
                        GMSTWhereClause = "AND GM.RFCRECEPTORSAT = '" + EscapeSql(RFC) + "' " +
                                          "AND GM.RFCEMISORSAT <> '" + EscapeSql(RFC) + "'\r\n";
                        METAWhereClause = "AND M.RFCRECEPTOR = '" + EscapeSql(RFC) + "' " +
                                          "AND M.RFCEMISOR <> '" + EscapeSql(RFC) + "'\r\n";
                        break;
                    case FindBy.Both:
                        break;
                }

                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("IF (OBJECT_ID('TEMPDB.DBO.#RESULTADOS')) IS NOT NULL");
                SqlCommand.AppendLine("DROP TABLE #RESULTADOS");
                SqlCommand.AppendLine("IF(OBJECT_ID('TEMPDB.DBO.#GMAESTRA')) IS NOT NULL");
                SqlCommand.AppendLine("    DROP TABLE #GMAESTRA");
                SqlCommand.AppendLine("IF(OBJECT_ID('TEMPDB.DBO.#METADATOS')) IS NOT NULL");
                SqlCommand.AppendLine("    DROP TABLE #METADATOS");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("-- SE OBTIENEN LOS REGISTROS DE LAS TABLAS Y SE ASIGNAN A TABLAS TEMPORALES");
                // Only UUIDSAT takes part in the join below; the other copied columns are not used
                // in the result.
                SqlCommand.AppendLine("SELECT GM.UUIDSAT, GM.MESSAT, GM.FECHATIMBRADOSAT, GM.FECHAFACTURACIONSAT, GM.ANIOSAT");
                SqlCommand.AppendLine("INTO #GMAESTRA FROM gMaestraSAT GM ");
                SqlCommand.AppendLine($"WHERE GM.FECHAFACTURACIONSAT BETWEEN '{startDate:yyyy-MM-dd HH:mm:ss}' AND '{endDate:yyyy-MM-dd HH:mm:ss}' AND GM.NUM_DOC > 0 AND LEN(GM.UUIDSAT) = 36");
                SqlCommand.AppendLine(GMSTWhereClause ?? "");
                SqlCommand.AppendLine("SELECT M.UUID, M.RFCEMISOR, M.NOMBREEMISOR, M.RFCRECEPTOR, M.NOMBRERECEPTOR, M.RFCPAC, M.EFECTOCOMPROBANTE, M.ESTATUS,");
                SqlCommand.AppendLine("M.FECHAEMISION, M.FECHACANCELACION, M.MONTO, M.FECHACERTIFICACIONSAT");
                SqlCommand.AppendLine("INTO #METADATOS FROM " + this.HeaderTableName + " M");
                SqlCommand.AppendLine($"WHERE M.FECHAEMISION BETWEEN '{startDate:yyyy-MM-dd HH:mm:ss}' AND '{endDate:yyyy-MM-dd HH:mm:ss}' AND M.NUM_DOC > 0");
                SqlCommand.AppendLine(METAWhereClause ?? "");
                SqlCommand.AppendLine("-- COMBINA LOS RESULTADOS EN UNA TABLA");
                SqlCommand.AppendLine("SELECT META.UUID AS [UUID], META.RFCEMISOR AS [RFC EMISOR], META.NOMBREEMISOR AS [NOMBRE DEL EMISOR], META.RFCRECEPTOR AS [RFC RECEPTOR],");
                SqlCommand.AppendLine("META.NOMBRERECEPTOR AS [NOMBRE DEL RECEPTOR], META.RFCPAC AS [RFC PAC], META.EFECTOCOMPROBANTE AS [EFECTO COMPROBANTE],");
                SqlCommand.AppendLine("META.ESTATUS AS [ESTATUS], META.FECHAEMISION AS [FECHA DE EMISION], META.FECHACANCELACION AS [FECHA DE CANCELACION],");
                SqlCommand.AppendLine("META.FECHACERTIFICACIONSAT AS [FECHA DE CERTIFICACION SAT], META.MONTO AS [MONTO]");
                SqlCommand.AppendLine("INTO #RESULTADOS");
                SqlCommand.AppendLine("FROM #METADATOS META");
                SqlCommand.AppendLine("LEFT JOIN #GMAESTRA GM ON GM.UUIDSAT = META.UUID");
                // Because #GMAESTRA keeps only 36-character UUIDs, an empty UUIDSAT never occurs,
                // so this test behaves like IS NULL and keeps only the unmatched rows.
                SqlCommand.AppendLine("WHERE ISNULL(GM.UUIDSAT, '') = ''");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("SELECT * FROM #RESULTADOS");
                SqlCommand.AppendLine("");
                SqlCommand.AppendLine("-- SE ELIMINAN LAS TABLAS TEMPORALES");
                SqlCommand.AppendLine("DROP TABLE #GMAESTRA");
                SqlCommand.AppendLine("DROP TABLE #METADATOS");
                SqlCommand.AppendLine("DROP TABLE #RESULTADOS");

                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                // This wrapper keeps the original exception as the inner exception.
                throw new Exception("GetDBMissingInvoicesByDates: " + ex.Message, ex);
            }
        }
        /// <summary>
        /// Moves one year and month of this book into gMetadatosSAT in a single T-SQL transaction:
        /// insert the rows not already present, number them, advance the folio, then delete the
        /// month from this book. It returns false without touching the database unless detail is a
        /// real object, Solved is true and Step is Done. It returns true on success and throws with
        /// the script's error text on failure.
        /// </summary>
        public bool BulkHistoricMetadataTogMetadata(CLS_AnalysisDetail_Info detail)
        {
            try
            {
                if (detail.IsNullObject || !detail.Solved || detail.Step != eHistoricStep.Done)
                {
                    return false;
                }
                // This local hides the BookName constant. The target is gMetadatosSAT, while the
                // source is still the instance HeaderTableName.
                string BookName = "gMetadatosSAT";
                string sqlTableName = MaestraDal.GetHeaderTableName(BookName);
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("BEGIN TRY");
                sb.AppendLine("   BEGIN TRAN BULKINSERT");
                sb.AppendLine("       DECLARE @CURRENTDATE AS DATETIME = GETDATE()");
                sb.AppendLine("       DECLARE @CVE_BLOQ AS INTEGER");
                // CVE_BLOQ is read from the active dbCONF_BLOQ row whose DES_BLOQ matches the
                // target book name. It is used for the insert and the folio update below.
                sb.AppendLine("       SET @CVE_BLOQ = (SELECT TOP 1 CVE_BLOQ FROM dbCONF_BLOQ WHERE DES_BLOQ = '" + BookName + "' AND ESTATUS = 'A')");
                sb.AppendLine("");
                sb.AppendLine("       INSERT INTO " + sqlTableName + " (FHA_ALTA, CVE_BLOQ, USUARIO, UUID, RFCEmisor, NombreEmisor, RfcReceptor, NombreReceptor, RfcPac,");
                sb.AppendLine("       FechaEmision, FechaCertificacionSat, Monto, EfectoComprobante, Estatus, FechaCancelacion)");
                // The user's initials are escaped before being placed into the literal. NUM_DOC is
                // left unset here and assigned by the numbering step below, which finds these rows
                // by NUM_DOC IS NULL together with FHA_ALTA compared to @CURRENTDATE.
                sb.AppendLine("       SELECT GETDATE(), @CVE_BLOQ, '" + EscapeSql(GLOBAL.gUsuario.Iniciales) + "', T.UUID, T.RFCEmisor, T.NombreEmisor, T.RfcReceptor,");
                sb.AppendLine("       T.NombreReceptor, T.RfcPac, T.FechaEmision, T.FechaCertificacionSat, T.Monto, T.EfectoComprobante, T.Estatus, T.FechaCancelacion");
                // The LEFT JOIN with M.UUID IS NULL skips UUIDs the target already holds, so
                // re-running a month does not duplicate rows. COLLATE DATABASE_DEFAULT puts both
                // sides under the same collation for the comparison.
                sb.AppendLine("       FROM " + HeaderTableName + " AS T LEFT JOIN " + sqlTableName + " M ON M.UUID COLLATE DATABASE_DEFAULT = T.UUID COLLATE DATABASE_DEFAULT");
                // Year and MonthNumber are inserted as plain numbers and select the month by the
                // parts of FECHAEMISION.
                sb.AppendLine($"       WHERE YEAR(T.FECHAEMISION) = {detail.Year} AND MONTH(T.FECHAEMISION) = {detail.MonthNumber} AND M.UUID IS NULL");

                sb.AppendLine("");
                sb.AppendLine("       DECLARE @NUM_DOC NUMERIC(9, 0)");
                // Starting at FOL_ACT - 1 makes the first numbered row receive FOL_ACT itself.
                sb.AppendLine("       SET @NUM_DOC = ((SELECT TOP 1 FOL_ACT FROM DBCONF_BLOQ WHERE CVE_BLOQ = @CVE_BLOQ AND ESTATUS = 'A' ) - 1)");
                sb.AppendLine("");
                // The running assignment increments @NUM_DOC once per updated row, and MAXDOP 1
                // keeps that on a single thread. For example, FOL_ACT 100 and three new rows give
                // NUM_DOC 100, 101 and 102, and @NUM_DOC ends at 102. Which row gets which number
                // is not fixed by any ORDER BY.
                sb.AppendLine("       UPDATE " + sqlTableName + " SET @NUM_DOC = NUM_DOC = @NUM_DOC + 1 WHERE NUM_DOC IS NULL AND FHA_ALTA = CONVERT(VARCHAR, @CURRENTDATE, 121) OPTION(MAXDOP 1)");
                // Stores the next free folio, 103 in the example above, so the next allocation
                // continues after the numbers used here.
                sb.AppendLine("       UPDATE DBCONF_BLOQ SET FOL_ACT = @NUM_DOC + 1 WHERE CVE_BLOQ = @CVE_BLOQ");
                sb.AppendLine("");
                // Deletes the whole month from the source, including rows skipped because their
                // UUID already existed in the target and rows already soft-deleted.
                sb.AppendLine($"       DELETE FROM {HeaderTableName} WHERE YEAR(FECHAEMISION) = {detail.Year} AND MONTH(FECHAEMISION) = {detail.MonthNumber}");
                sb.AppendLine("");
                // An empty string signals success and the CATCH branch returns ERROR_MESSAGE().
                // The C# check below treats any non-blank scalar as failure.
                sb.AppendLine("       SELECT '' AS RESULT");
                sb.AppendLine("   COMMIT TRAN BULKINSERT");
                sb.AppendLine("END TRY");
                sb.AppendLine("BEGIN CATCH");
                // Rolling back undoes the insert, the numbering, the folio update and the delete
                // together, so the source month stays intact on failure.
                sb.AppendLine("   ROLLBACK TRAN BULKINSERT");
                sb.AppendLine("   SELECT ERROR_MESSAGE() AS RESULT");
                sb.AppendLine("END CATCH");
                object res = SqlHelper.ExecuteScalar(sb.ToString(), ConnectionString, CommandTimeOut);
                if (!string.IsNullOrWhiteSpace(res.ToString()))
                {
                    throw new Exception($"{res}");
                }
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("BulkHistoricMetadataTogMetadata: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Unlike most readers here, this one throws when HeaderTableName is blank instead of
        /// sending invalid SQL. It returns all non-deleted rows whose FechaEmision falls within the
        /// whole days from startDate to endDate.
        /// </summary>
        public DataTable GetAllMetadataByDates(DateTime startDate, DateTime endDate)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                {
                    throw new Exception("No se cargo el nombre del encabezado del book");
                }
                StringBuilder SqlCommand = new StringBuilder();
                SqlCommand.AppendLine("SELECT * FROM " + this.HeaderTableName + " WHERE FechaEmision");
                // The format prints the date followed by fixed time text, so the time of day on
                // either input is ignored: 00:00:00 on the first day through 23:59:59 on the last.
                SqlCommand.AppendLine($"BETWEEN '{startDate:yyyy-MM-dd 00:00:00}' AND '{endDate:yyyy-MM-dd 23:59:59}'");
                SqlCommand.AppendLine("AND NUM_DOC > 0");
                return SqlHelper.ExecuteDatatable(SqlCommand.ToString(), ConnectionString, 900);
            }
            catch (Exception ex)
            {
                throw new Exception("GetAllMetadataByDates: " + ex.Message);
            }
        }
        #endregion Métodos publicos
    }
}
