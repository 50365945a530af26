/*
 * Reads and writes records of the gPHPMetadatosSAT book, each carrying a UUID, issuer and receiver
 * RFCs and names, an amount, a status, and emission, certification and cancellation dates. The
 * constructor resolves a connection string and, through CLS_MAESTRA, the book's header table name.
 * The single-record methods use that cached name, while most range and count methods look the name
 * up again on each call, some on a connection string the caller passes in. Every query is built as
 * SQL text and run through SqlHelper, and result rows become CLS_PHPMetadatos_Info objects through
 * GetEntityObject(DataRow). A deleted record keeps its row with NUM_DOC negated, and reads filter
 * on NUM_DOC > 0 or on a positive id so that those rows drop out.
 */
#region

using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Data.SqlClient;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;

#endregion

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Each instance is bound to one connection string and one header table name, both fixed when
    /// it is constructed; the methods that take a Connection or builderconnection argument query
    /// that other database instead.
    /// </summary>
    public class CLS_PHPMetadatos_DAL
    {
        #region Atributos
        /// <summary>
        /// CLS_MAESTRA built by the constructor on the same connection string;
        /// GetCountImportedMetadata and GetCanceled reuse it to resolve header table names.
        /// </summary>
        private CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Book key passed to GetHeaderTableName to find the physical table, and to InsertinBook
        /// and UpdateinBook, which write through the book rather than to a table name.
        /// </summary>
        public const string BookName = "gPHPMetadatosSAT";
        public string ConnectionString { get; set; }
        /// <summary>
        /// Filled once by the constructor. When it is empty, GetEntityObject(int) returns null,
        /// Insert and Update return 0, and Delete returns 0 without running any SQL.
        /// </summary>
        public string HeaderTableName = string.Empty;
        #endregion

        #region Constructores
        /// <summary>
        /// An empty or whitespace argument falls back to the global system connection string, so
        /// new CLS_PHPMetadatos_DAL() targets the system database.
        /// </summary>
        public CLS_PHPMetadatos_DAL(string ConnectionString ="")
        {
            //Comprobar si se recibio alguna parametro
            if (string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            else
                this.ConnectionString = ConnectionString;

            MaestraDal = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            // The header table lookup runs here and is not refreshed, so the name stays what it
            // was when the object was created.
            HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }
        #endregion

        #region Metodos Publicos
        public CLS_PHPMetadatos_Info GetEntityObject(int Id)
        {
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                // Id is compared with NUM_DOC. After Delete, a record with Id 42 holds NUM_DOC
                // -42, so looking up 42 finds nothing and the method returns null.
                string sqlString = string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id);
                DataTable table = SqlHelper.ExecuteDatatable(sqlString, ConnectionString);

                if (table != null && table.Rows.Count > 0)
                {
                    // Only the first matching row is mapped, and any further rows are ignored.
                    return GetEntityObject(table.Rows[0]);
                }
            }

            return null;
        }

        /// <summary>
        /// Maps one header row to an info object. Every column is tested against DBNull, and a NULL
        /// leaves that property at its default value. The row must contain all thirteen column
        /// names used below, because DataRow's string indexer throws ArgumentException for a column
        /// that does not exist. A null row throws instead of returning null, unlike
        /// GetEntityObject(int).
        /// </summary>
        public CLS_PHPMetadatos_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                CLS_PHPMetadatos_Info PHPMetadatosInfo = new CLS_PHPMetadatos_Info();

                if(row["NUM_DOC"] != DBNull.Value)
                {
                    // NUM_DOC becomes Id, so a row from a deleted record would map to a negative
                    // Id. The range queries below exclude those rows.
                    PHPMetadatosInfo.Id = Convert.ToInt32(row["NUM_DOC"]);
                }

                if(row["UUID"] != DBNull.Value)
                {
                    PHPMetadatosInfo.UUID = row["UUID"].ToString();
                }

                if (row["RFCEmisor"] != DBNull.Value)
                {
                    PHPMetadatosInfo.RFCEmisor = row["RFCEmisor"].ToString();
                }

                if (row["NombreEmisor"] != DBNull.Value)
                {
                    PHPMetadatosInfo.NombreEmisor = row["NombreEmisor"].ToString();
                }

                if (row["RfcReceptor"] != DBNull.Value)
                {
                    PHPMetadatosInfo.RfcReceptor = row["RfcReceptor"].ToString();
                }

                if (row["NombreReceptor"] != DBNull.Value)
                {
                    PHPMetadatosInfo.NombreReceptor = row["NombreReceptor"].ToString();
                }

                if (row["RfcPac"] != DBNull.Value)
                {
                    PHPMetadatosInfo.RfcPac = row["RfcPac"].ToString();
                }

                if (row["FechaCertificacionSat"] != DBNull.Value)
                {
                    // The column is named FechaCertificacionSat, but the property it fills is
                    // FechaCertificacion.
                    PHPMetadatosInfo.FechaCertificacion = Convert.ToDateTime(row["FechaCertificacionSat"]);
                }

                if (row["FechaEmision"] != DBNull.Value)
                {
                    PHPMetadatosInfo.FechaEmision = Convert.ToDateTime(row["FechaEmision"]);
                }

                if (row["Monto"] != DBNull.Value)
                {
                    PHPMetadatosInfo.Monto = row["Monto"].ToString();
                }

                if (row["EfectoComprobante"] != DBNull.Value)
                {
                    PHPMetadatosInfo.EfectoComprobante = row["EfectoComprobante"].ToString();
                }

                if (row["Estatus"] != DBNull.Value)
                {
                    PHPMetadatosInfo.Estatus = row["Estatus"].ToString();
                }

                if (row["FechaCancelacion"] != DBNull.Value)
                {
                    // This value goes through its string form before parsing, so the text is read
                    // with the current culture's date rules.
                    PHPMetadatosInfo.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacion"].ToString());
                }

                return PHPMetadatosInfo;
            }
            else
            {
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
            }
        }
        #endregion       

        /// <summary>
        /// Inserta un CLS_PHPMetadatos_Info
        /// </summary>
        /// <param name="PHPMetadatosInfo">CLS_PHPMetadatos_Info que se a Insertar</param>
        /// <returns>Regresa el Id del nuevo registro</returns>
        public int Insert(CLS_PHPMetadatos_Info PHPMetadatosInfo)
        {
            try
            {
                if (PHPMetadatosInfo != null)
                {
                    // Twelve columns are sent and NUM_DOC is not one of them; the new record's
                    // number comes back from Functions.InsertinBook. The order and spelling of the
                    // column names must match the book's fields.
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues("UUID", Convert.ToString(PHPMetadatosInfo.UUID), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("RFCEmisor", Convert.ToString(PHPMetadatosInfo.RFCEmisor), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("NombreEmisor", Convert.ToString(PHPMetadatosInfo.NombreEmisor), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("RfcReceptor", Convert.ToString(PHPMetadatosInfo.RfcReceptor), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("NombreReceptor", PHPMetadatosInfo.NombreReceptor, ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("RfcPac", Convert.ToString(PHPMetadatosInfo.RfcPac), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("FechaCertificacionSat", Convert.ToString(PHPMetadatosInfo.FechaCertificacion), ModEnums.FieldType.FT_DATETIME),
                        new CLS_FieldValues("FechaEmision", Convert.ToString(PHPMetadatosInfo.FechaEmision.ToString().Trim()), ModEnums.FieldType.FT_DATETIME),
                        new CLS_FieldValues("Monto", PHPMetadatosInfo.Monto, ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("EfectoComprobante", Convert.ToString(PHPMetadatosInfo.EfectoComprobante), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("Estatus", PHPMetadatosInfo.Estatus, ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("FechaCancelacion", Convert.ToString(PHPMetadatosInfo.FechaCancelacion), ModEnums.FieldType.FT_STRING),
                    };

                    // When the header table is not known, nothing is inserted and the method falls
                    // through to return 0.
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        return Functions.InsertinBook(BookName, lstFieldValues, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including one from InsertinBook, reaches the caller as a plain
                // Exception that carries only the original message.
                throw new Exception(ex.Message);
            }

            // Reached when PHPMetadatosInfo is null or HeaderTableName is empty, so callers can
            // treat 0 as "not inserted".
            return 0;
        }

        /// <summary>
        /// Actualiza un CLS_PHPMetadatos_Info
        /// </summary>
        /// <param name="PHPMetadatosInfo">CLS_PHPMetadatos_Info que se a Actualizar</param>
        /// <returns>Regresa el Id del registro actualizado</returns>
        public int Update(CLS_PHPMetadatos_Info PHPMetadatosInfo)
        {
            try
            {
                if (PHPMetadatosInfo != null)
                {
                    // Builds the same twelve columns as Insert, and every column is overwritten,
                    // so a property left null or at its default is written as such.
                    List<CLS_FieldValues> lstFieldValues = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues("UUID", Convert.ToString(PHPMetadatosInfo.UUID), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("RFCEmisor", Convert.ToString(PHPMetadatosInfo.RFCEmisor), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("NombreEmisor", Convert.ToString(PHPMetadatosInfo.NombreEmisor), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("RfcReceptor", Convert.ToString(PHPMetadatosInfo.RfcReceptor), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("NombreReceptor", PHPMetadatosInfo.NombreReceptor, ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("RfcPac", Convert.ToString(PHPMetadatosInfo.RfcPac), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("FechaCertificacionSat", Convert.ToString(PHPMetadatosInfo.FechaCertificacion), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("FechaEmision", Convert.ToString(PHPMetadatosInfo.FechaEmision.ToString().Trim()), ModEnums.FieldType.FT_DATETIME),
                        new CLS_FieldValues("Monto", PHPMetadatosInfo.Monto, ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("EfectoComprobante", Convert.ToString(PHPMetadatosInfo.EfectoComprobante), ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("Estatus", PHPMetadatosInfo.Estatus, ModEnums.FieldType.FT_STRING),
                        new CLS_FieldValues("FechaCancelacion", Convert.ToString(PHPMetadatosInfo.FechaCancelacion), ModEnums.FieldType.FT_STRING),
                    };

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The record to change is chosen by PHPMetadatosInfo.Id, which must be the
                        // record's positive NUM_DOC.
                        return Functions.UpdateinBook(BookName, lstFieldValues, null, PHPMetadatosInfo.Id, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            // A null argument or an unknown header table returns 0, the same as Insert.
            return 0;
        }

        /// <summary>
        /// Elimina un CLS_PHPMetadatos_Info
        /// </summary>
        /// <param name="Id">Id del PHPMetadatosList que se a Eliminar</param>
        /// <returns>Regresa el Id del registro Eliminado</returns>
        public int Delete(int Id)
        {
            string sqlString;
            // Without a header table name there is nothing to update, so 0 is returned before any
            // SQL is built.
            if (string.IsNullOrEmpty(HeaderTableName))
                return 0;
            // The row is not removed. NUM_DOC is multiplied by -1, so id 42 becomes -42 and drops
            // out of every query that requires NUM_DOC > 0 or NUM_DOC = 42. Running Delete again
            // with 42 matches no row.
            sqlString = string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id);

            // The SQL ends with SELECT @@RowCount, which holds the number of rows the UPDATE
            // changed.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(sqlString, ConnectionString));
        }

        /// <summary>
        /// Inserta de forma masiva los metadatos en una tabla temporal
        /// </summary>
        /// <param name="data">Metadatos a insertar</param>
        /// <param name="SqlConnection">Conexión a utilizar</param>
        /// <returns>Regresa true si la inserción se realizó</returns>
        private bool BulkInserts(DataTable data, SqlConnection SqlConnection)
        {
            try
            {
                // A name starting with # makes SQL Server create a local temporary table visible
                // only to the session that created it, so the CREATE TABLE and the bulk copy must
                // both go through the same open SqlConnection.
                string TempTableName = "#TEMP_METADATA";
                StringBuilder SqlString = new StringBuilder();
                SqlString.Append("CREATE TABLE[dbo].[" + TempTableName + "](");
                SqlString.Append("UUID NVARCHAR(50),");
                SqlString.Append("RFCEmisor NVARCHAR(50),");
                SqlString.Append("NombreEmisor NVARCHAR(200),");
                SqlString.Append("RfcReceptor NVARCHAR(50), ");
                SqlString.Append("NombreReceptor NVARCHAR(200),");
                SqlString.Append("RfcPac NVARCHAR(50),");
                SqlString.Append("FechaCertificacionSat DATETIME,");
                SqlString.Append("FechaEmision DATETIME,");
                SqlString.Append("Monto FLOAT,");
                SqlString.Append("EfectoComprobante NVARCHAR(50),");
                SqlString.Append("Estatus NVARCHAR(50), ");
                SqlString.Append("FechaCancelacion DATETIME)");

                // Creates the temporary table with the twelve metadata columns; Monto is FLOAT
                // here, while Insert and Update send it as a string.
                SqlHelper.ExecuteDatatable(SqlString.ToString(), SqlConnection);

                using (SqlBulkCopy sqlBulk = new SqlBulkCopy(SqlConnection))
                {
                    // Each mapping links a source DataTable column to the temporary-table column
                    // of the same name, so data must have columns spelled exactly like these.
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSat", "FechaCertificacionSat"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    sqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));

                    // SqlBulkCopy.BulkCopyTimeout is measured in seconds.
                    sqlBulk.BulkCopyTimeout = 1000;
                    sqlBulk.DestinationTableName = TempTableName;
                    // All rows of data are copied in a single WriteToServer call. Any error is
                    // rethrown with a "BulkInserts: " prefix, so the method either returns true or
                    // throws.
                    sqlBulk.WriteToServer(data);

                }

                return true;
            }
            catch (Exception e)
            {
                throw new Exception("BulkInserts: " + e.Message);
            }
        }

        //Regresa el total de registros importados
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante)
        {
            try
            {
                CLS_MAESTRA MAESTRA_DAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                // Both header names are resolved through the CLS_MAESTRA created in the
                // constructor, on the instance connection string.
                string PHPMetadatosHeaderName = MaestraDal.GetHeaderTableName(BookName);
                string MaestraHeaderTableName = MaestraDal.GetHeaderTableName("gMaestraSAT");

                //Construccion de la consulta
                string localquery = "SELECT COUNT(M.UUID) AS REGISTROS FROM ";
                localquery += PHPMetadatosHeaderName + " AS M ";
                localquery += "INNER JOIN ";
                // Counts metadata rows whose UUID matches a UUIDSAT in the gMaestraSAT header,
                // with deleted rows (NUM_DOC <= 0) excluded on both sides.
                localquery += MaestraHeaderTableName + " AS MA ON M.UUID = MA.UUIDSAT AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 ";

                localquery += "WHERE ";
                // TipoComprobante 0 counts master rows whose OrigenSAT is 'Clientes' and 1 counts
                // those whose OrigenSAT is 'Proveedores'. Any other value throws, and the catch
                // below adds the method-name prefix.
                switch (TipoComprobante)
                {
                    case 0: //Emitidos
                        localquery += "MA.OrigenSAT = 'Clientes' ";
                        break;

                    case 1: //Recibidos
                        localquery += "MA.OrigenSAT = 'Proveedores' ";
                        break;

                    default:
                        throw new Exception("Tipo de comprobante no valido.");
                }

                // The dates are inserted in the sortable "s" format, so they read the same
                // regardless of the current culture and the server's language settings.
                localquery += string.Format("AND M.FechaEmision BETWEEN '{0}' AND '{1}'", FechaInicial.ToString("s"), FechaFinal.ToString("s"));

                // COUNT always returns exactly one row, so Rows[0] is present whenever the query
                // itself succeeds.
                return Convert.ToInt32(SqlHelper.ExecuteDatatable(localquery, ConnectionString).Rows[0]["REGISTROS"]);
            }
            catch (Exception ex)
            {
                // Rewrapping adds the method name to the message, for example
                // "GetCountImportedMetadata: Tipo de comprobante no valido.".
                throw new Exception("GetCountImportedMetadata: " + ex.Message); 
            }
        }

        /// <summary>
        /// Returns the raw DataTable rather than mapped objects, and the bare rethrow in the catch
        /// keeps the original exception.
        /// </summary>
        public DataTable GetCanceled(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                string PHPMetadatosHeaderName = MaestraDal.GetHeaderTableName(BookName);
                // Only the date parts of both arguments are used, because the "yyyy-MM-dd" format
                // drops the time of day.
                string localquery = "SELECT * FROM " + PHPMetadatosHeaderName + " WHERE Estatus = 0 AND NUM_DOC > 0 AND FechaEmision >= '" + FechaInicial.ToString("yyyy-MM-dd") + "' AND FechaEmision < '" + FechaFinal.AddDays(1).ToString("yyyy-MM-dd") + "'";
                // Estatus = 0 selects canceled records. The range ends with '<' on the day after
                // FechaFinal, so the whole last day is included.
                return SqlHelper.ExecuteDatatable(localquery, ConnectionString);
            }
            catch (Exception ) { throw; }
        }

        #region GetMetadatosXRango
        /// <summary>
        /// Obtiene la cadena de conexión del book del proyecto especificado
        /// </summary>
        /// <param name="projectID">Id del proyecto</param>
        /// <returns>Cadena de conexión</returns>
        public string getConnectionMinetraCorp(int projectID)
        {
            try
            {
                // Reads the project row from DBPROJECTS in the corporate database named by
                // CONFIG_CORP, not from this instance's connection.
                string localquery = string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID);
                var Table = SqlHelper.ExecuteDatatable(localquery, PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                CoreFoundation.Chk_Net.BusinessLayer.CLS_Project objp = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                // Only the first row is used. An unknown projectID leaves the table empty, so
                // Rows[0] throws, and the catch rethrows it with the "getConnectionMinetraCorp: "
                // prefix.
                CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo project = objp.GetEntityObjectDecrypt(Table.Rows[0]);
                // The returned string points at the project's eBook database, built from the
                // server, user, password and database read from the project row.
                return SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase);
            }
            catch (Exception ex)
            {
                throw new Exception("getConnectionMinetraCorp: " + ex.Message);
            }

        }

        /// <summary>
        /// Same query and mapping as GetEntityObjectByRankFechas, but run entirely against
        /// builderconnection: the header table name is looked up there, and the table is queried
        /// there.
        /// </summary>
        public List<CLS_PHPMetadatos_Info> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                List<CLS_PHPMetadatos_Info> lstResult = new List<CLS_PHPMetadatos_Info>();
                // This local CLS_MAESTRA hides the MaestraDal field, so the field and its
                // connection are not used in this method.
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = builderconnection };
                //Obtener el nombre del header
                string headerTable = MaestraDal.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(headerTable))
                {
                    //Construccion de la consulta
                    string fields = string.Format("{0}", "*");
                    // Selects non-deleted rows that have an amount, with FechaEmision from
                    // midnight of InitialDate up to but not including midnight after FinalDate.
                    // When InitialDate and FinalDate fall on the same day, that whole day is
                    // covered.
                    string filter = string.Format("{0} >= '{1}' AND {0} < '{2}' AND NUM_DOC > 0 AND {3} is not null", "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto"); //Numdoc > 0 y Monto no sea null
                    string sqlString = string.Format("SELECT {0} FROM {1} WHERE {2}", fields, headerTable, filter);

                    //Ejecutar la consulta
                    DataTable table = SqlHelper.ExecuteDatatable(sqlString, builderconnection);

                    //Completar el resultado a devolver
                    if (table != null && table.Rows.Count > 0)
                    {
                        // Rows are mapped in the order the database returns them; the query has no
                        // ORDER BY.
                        foreach (DataRow row in table.Rows)
                        {
                            lstResult.Add(GetEntityObject(row));
                        }
                    }

                    // An empty list means the header table exists but no row matched, which
                    // differs from the exception thrown just below.
                    return lstResult;
                }

                // Thrown when builderconnection has no gPHPMetadatosSAT header. The catch turns
                // the message into "GetEntityObjectByRank: No encontré …".
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        /// <summary>
        /// obtiene los metadatos dado el rango de fechas
        /// </summary>
        public List<CLS_PHPMetadatos_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<CLS_PHPMetadatos_Info> lstResult = new List<CLS_PHPMetadatos_Info>();
                //Crear Dal para el PHPMETADATOS header
                CLS_MAESTRA dal = new CLS_MAESTRA { ConnectionString = ConnectionString };
                //Obtener el nombre del header
                string headerTable = dal.GetHeaderTableName(BookName);

                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    //Construccion de la consulta
                    string fields = string.Format("{0}", "*");
                    // Same filter as the project variant: whole days from InitialDate through
                    // FinalDate, NUM_DOC > 0, and Monto not null.
                    string filter = string.Format("{0} >= '{1}' AND {0} < '{2}' AND NUM_DOC > 0 AND {3} is not null", "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto"); //Numdoc > 0 y Monto no sea null
                    string sqlString = string.Format("SELECT {0} FROM {1} WHERE {2}", fields, headerTable, filter);

                    //Ejecutar la consulta
                    DataTable table = SqlHelper.ExecuteDatatable(sqlString, ConnectionString);

                    //Completar el resultado a devolver
                    if (table != null && table.Rows.Count > 0)
                    {
                        foreach (DataRow row in table.Rows)
                        {
                            lstResult.Add(GetEntityObject(row));
                        }
                    }

                    // Returns an empty list when no rows match, and never returns null.
                    return lstResult;
                }

                // Errors from this method carry the "GetEntityObjectByRank: " prefix, the same
                // prefix the other two range methods use.
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        #endregion

        #region Sat Cfdi Diario, obtiene los metadatos de facturas recibidas y emitidas
        /// <summary>
        /// Obtiene los metadatos de facturas recibidas y emitidas
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                //Crear Dal para el PHPMETADATOS header
                CLS_MAESTRA dal = new CLS_MAESTRA { ConnectionString = ConnectionString };
                //Obtener el nombre del header
                string headerTable = dal.GetHeaderTableName(BookName);

                List<CLS_SatCfdiDiarioInfo> lstResult = new List<CLS_SatCfdiDiarioInfo>();
                LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL compbal = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL() { ConnectionString = ConnectionString };
                // The company record gives the RFC that decides whether a row counts as issued
                // (RFCEmisor) or received (RfcReceptor).
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo compania = compbal.GetCompaniaInfo();

                if (!string.IsNullOrEmpty(headerTable))
                {
                    StringBuilder strquery = new StringBuilder();
                    strquery.AppendLine("SELECT * FROM " + headerTable + " WHERE FechaEmision >= '" + InitialDate.ToString("yyyy-MM-dd") + "'");
                    // Like the other range queries, this bound is '<' on the day after FinalDate,
                    // so rows on FinalDate after 00:00:00 are returned. The
                    // per-day counts below then see only what this query fetched.
                    strquery.AppendLine("AND FechaEmision < '" + FinalDate.AddDays(1).ToString("yyyy-MM-dd") + "' AND NUM_DOC > 0");
                    // The rows are ordered here, but the per-day counts below filter the whole
                    // table again for each day, so the counts do not depend on this order.
                    strquery.AppendLine("ORDER BY FechaEmision");

                    string localquery = strquery.ToString();

                    //Ejecutar la consulta
                    DataTable table = SqlHelper.ExecuteDatatable(localquery, ConnectionString);

                    //Completar el resultado a devolver
                    if (table != null && table.Rows.Count > 0)
                    {

                        // One "yyyy-MM-dd" string per calendar day from InitialDate to FinalDate
                        // inclusive. Three days give three strings, and an InitialDate later than
                        // FinalDate gives none. The dates only increase, so the Contains check
                        // never finds a duplicate.
                        List<string> fechaslocales = new List<string>();
                        for (DateTime dia = InitialDate.Date; dia <= FinalDate.Date; dia = dia.AddDays(1))
                        {
                            string fecha = dia.ToString("yyyy-MM-dd");
                            if (!fechaslocales.Contains(fecha))
                                fechaslocales.Add(fecha);
                        }

                        //Emitidos
                        for (int i = 0; i < fechaslocales.Count; i++)
                        {
                            // DataTable.Select runs in memory on the fetched rows, matching the
                            // company RFC as issuer within one calendar day. Days with no rows
                            // still produce an entry, with Cantidad 0.
                            DataRow[] filtrado = table.Select("RFCEmisor = '" + compania.Rfc + "' AND FechaEmision >= '" + fechaslocales[i] + " 00:00:00' AND FechaEmision <= '" + fechaslocales[i] + " 23:59:59'");
                            CLS_SatCfdiDiarioInfo datos_sat = new CLS_SatCfdiDiarioInfo();
                            // Every entry gets fixed values: MasQuinientos false, Estatus
                            // Existente and IdSolicitud 0. Only Fecha, TipoComprobante and
                            // Cantidad vary.
                            datos_sat.MasQuinientos = false;
                            datos_sat.Fecha = Convert.ToDateTime(fechaslocales[i]);
                            datos_sat.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            datos_sat.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                            datos_sat.Cantidad = filtrado.Length;
                            datos_sat.IdSolicitud = 0;
                            lstResult.Add(datos_sat);
                        }
                        //Recibidos
                        for (int i = 0; i < fechaslocales.Count; i++)
                        {
                            // Matches the company RFC as receiver. A row in which the company is
                            // both issuer and receiver is counted in both lists.
                            DataRow[] filtrado = table.Select("RfcReceptor = '" + compania.Rfc + "' AND FechaEmision >= '" + fechaslocales[i] + " 00:00:00' AND FechaEmision <= '" + fechaslocales[i] + " 23:59:59' ");
                            CLS_SatCfdiDiarioInfo datos_sat = new CLS_SatCfdiDiarioInfo();
                            datos_sat.MasQuinientos = false;
                            datos_sat.Fecha = Convert.ToDateTime(fechaslocales[i]);
                            datos_sat.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            datos_sat.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                            datos_sat.Cantidad = filtrado.Length;
                            datos_sat.IdSolicitud = 0;
                            lstResult.Add(datos_sat);
                        }
                    }

                    // For a three-day range with rows, the list holds six entries: three Emitidos
                    // in date order, then three Recibidos. If the query returns no rows at all,
                    // the list is empty and has no zero-count entries.
                    return lstResult;
                }

                // The hard-coded book name in this message matches the BookName constant.
                throw new Exception("No encontré la tabla de encabezado del book [gPHPMetadatosSAT].");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
        #endregion

        #region Metodos para la Carga de periodos

        /// <summary>
        /// Obtiene la información para la carga inicial de periodos
        /// </summary>
        /// <param name="FechaInicial">Fecha Inicial</param>
        /// <param name="FechaFinal">Fecha Final</param>
        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                CLS_MAESTRA MAESTRA_DAL = new CLS_MAESTRA { ConnectionString = ConnectionString };
                // The header table name is looked up again on each call, and a blank result throws
                // right after.
                string PHPMetadatosHeaderName = MAESTRA_DAL.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(PHPMetadatosHeaderName))
                    throw new Exception("No se cargo el nombre del encabezado del book");

                StringBuilder squery = new StringBuilder();
                squery.AppendLine("SELECT * FROM " + PHPMetadatosHeaderName + " WHERE NUM_DOC > 0 AND");
                squery.AppendLine("FechaEmision >= '" + FechaInicial.ToString("s") + "' AND");
                // Unlike the day-based methods, this range uses full timestamps. Adding one second
                // and using '<' includes rows stamped at exactly FechaFinal; a FechaFinal of
                // 23:59:59 makes the bound the following midnight.
                squery.AppendLine("FechaEmision < '" + FechaFinal.AddSeconds(1).ToString("s") + "' AND");
                squery.AppendLine("Monto IS NOT NULL");

                var dataTable = SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
                // An empty result throws "No se encontraron registros" instead of returning an
                // empty table, so callers must treat that exception as "no data".
                if (dataTable == null || dataTable.Rows.Count <= 0)
                    throw new Exception("No se encontraron registros");


                return dataTable;

            }
            catch (Exception )
            {
                // The bare throw passes the original exception on unchanged, stack trace included.
                throw;
            }
        }


        #endregion

        #region Metodos para los calculos de cantidad de metadatos
        /// <summary>
        /// Obtiene la cantidad de facturas emitidas ya almacenada en el erp
        /// </summary>
        /// <param name="Fecha">Fecha a filtar</param>
        /// <param name="RFCEmisor">RFC de la empresa</param>
        public int ConteoMetadatosEmitidos(string Fecha, string RFCEmisor, string Connection)
        {
            try
            {
                CLS_MAESTRA MAESTRA_DAL = new CLS_MAESTRA { ConnectionString = Connection };
                string PHPMetadatosHeaderName = MAESTRA_DAL.GetHeaderTableName(BookName);
                // Fecha is parsed with Convert.ToDateTime under the current culture, and any time
                // of day it carries is dropped by the date-only format below.
                DateTime date = Convert.ToDateTime(Fecha);

                //Construccion de la consulta
                string localquery = string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'",
                    PHPMetadatosHeaderName,
                    "RFCEmisor",
                    "FechaEmision",
                    EscapeSql(RFCEmisor), date.ToString("yyyy/MM/dd"), date.AddDays(1).ToString("yyyy/MM/dd"));

                //Ejecutar la consulta
                DataTable table = SqlHelper.ExecuteDatatable(localquery, Connection);
                // The count is the number of rows fetched. It covers one calendar day, from that
                // day's midnight up to but not including the next midnight, and only records with
                // a positive NUM_DOC.
                return table.Rows.Count;

            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Obtiene la cantidad de facturas recibidas ya almacenada en el erp
        /// </summary>
        /// <param name="Fecha">Fecha a filtar</param>
        /// <param name="RFCReceptor">RFC de la empresa</param>
        public int ConteoMetadatosRecibidos(string Fecha, string RFCReceptor, string Connection)
        {
            try
            {
                // Parsed first, so an unparseable Fecha throws before any database lookup; the
                // catch then adds a prefix to the message.
                DateTime date = Convert.ToDateTime(Fecha);

                CLS_MAESTRA MAESTRA_DAL = new CLS_MAESTRA { ConnectionString = Connection };
                string PHPMetadatosHeaderName = MAESTRA_DAL.GetHeaderTableName(BookName);

                //Construccion de la consulta
                string localquery = string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'",
                    PHPMetadatosHeaderName,
                    "RfcReceptor",
                    "FechaEmision",
                    EscapeSql(RFCReceptor), date.ToString("yyyy/MM/dd"), date.AddDays(1).ToString("yyyy/MM/dd"));


                //Ejecutar la consulta
                DataTable table = SqlHelper.ExecuteDatatable(localquery, Connection);
                // Same single-day window as ConteoMetadatosEmitidos, matched on RfcReceptor. A
                // document that the company issued to itself is counted by both methods.
                return table.Rows.Count;


            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }

        }
        #endregion

        #region Primera carga de datos  
        /// <summary>
        /// Hace la consulta a la base de datos de los registros insertados de las facturas emitidas por la compañia
        /// </summary>
        /// <param name="FechaInicial">Fecha Inicial</param>
        /// <param name="FechaFinal">Fecha Final</param>
        /// <param name="CompanyRFC">RFC de la compañia</param>
        /// <param name="Connection">Conexión</param>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                // Queries the gMaestrasat table by its literal name, without GetHeaderTableName.
                // It returns one row per calendar day of FechaFacturacionSAT (columns Fecha and
                // cantidad), and days with no invoices are absent. Only active rows whose UUIDSAT
                // is exactly 36 characters long and whose trimmed issuer RFC equals the trimmed
                // company RFC are counted.
                string localquery = $"select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) >= '{FechaInicial.ToString("yyyy-MM-dd")}' and (Convert(date,FechaFacturacionSAT)) <'{FechaFinal.AddDays(1).ToString("yyyy-MM-dd")}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{EscapeSql(CompanyRFC)}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha";

                // The grouped table is returned as is; empty days are not filled in.
                return SqlHelper.ExecuteDatatable(localquery, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }
        /// <summary>
        /// Hace la consulta a la base de datos de los registros insertados de las facturas recibidas por la compañia
        /// </summary>
        /// <param name="FechaInicial">Fecha Inicial</param>
        /// <param name="FechaFinal">Fecha Final</param>
        /// <param name="CompanyRFC">RFC de la compañia</param>
        /// <param name="Connection">Conexión</param>
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {

                // Counts per day the invoices whose receiver is the company and whose issuer is
                // not, so self-issued invoices counted by ConsultarEmitidosBD are left out here. A
                // null CompanyRFC throws at Trim() before EscapeSql runs, and the catch rewraps
                // that error.
                string localquery = $"select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) >= '{FechaInicial.ToString("yyyy-MM-dd")}' and (Convert(date,FechaFacturacionSAT)) <'{FechaFinal.AddDays(1).ToString("yyyy-MM-dd")}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = ltrim(rtrim('{EscapeSql(CompanyRFC.Trim())}')) AND ltrim(rtrim(RFCEmisorSAT)) <> ltrim(rtrim('{EscapeSql(CompanyRFC.Trim())}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha";

                return SqlHelper.ExecuteDatatable(localquery, Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Duplica las comillas simples de un valor de texto para usarlo dentro de una consulta
        /// </summary>
        private static string EscapeSql(string value)
        {
            // A null value becomes an empty string, and each single quote is doubled so the value
            // stays inside its quoted SQL literal: AB'C becomes AB''C.
            return (value ?? string.Empty).Replace("'", "''");
        }
    }


}
