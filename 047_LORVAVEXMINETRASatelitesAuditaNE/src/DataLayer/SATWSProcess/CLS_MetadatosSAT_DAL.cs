/*
 * Reads, writes and counts SAT metadata records kept in the header table of the gMetadatosSAT
 * book, and counts gMaestrasat entries per day. The constructor takes the connection string from
 * the global configuration and resolves the header table name once. GetEntityObject(int), Insert,
 * Update and Delete then work with those cached values. GetEntityObject(DataRow) turns a row into
 * a CLS_MetadatoSAT_Info and is reused by the date-range query. GetEntityObjectByRankandproject,
 * the two Conteo methods and the two Consultar methods take a connection string argument, which
 * getConnectionMinetraCorp can build from a project record, and the first three of them resolve
 * the table name in that database.
 */
using System;

using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using System.Text;
using System.Globalization;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Most methods wrap any failure in a new Exception that carries only the inner message, often
    /// prefixed with the method name, so callers get neither the original exception type nor its
    /// stack trace.
    /// </summary>
    public class CLS_MetadatosSAT_DAL
    {
        /// <summary>
        /// Created only when the constructor finds a configured server; otherwise it stays null, so
        /// GetCountImportedMetadata, which calls it directly, needs that server to be set.
        /// </summary>
        private CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Book key passed to GetHeaderTableName and to the Functions insert and update calls; the
        /// physical table name is looked up from it rather than fixed here.
        /// </summary>
        public const string BookName = "gMetadatosSAT";

        /// <summary>
        /// Setting this after construction does not refresh MaestraDal's connection or
        /// HeaderTableName, which keep the values taken in the constructor.
        /// </summary>
        public string ConnectionString { get; set; }

        /// <summary>
        /// Stays empty when no server is configured or the lookup yields nothing;
        /// GetEntityObject(int), Insert and Update check it and then do nothing, while Delete uses
        /// it as it is.
        /// </summary>
        public string HeaderTableName = string.Empty;

        public CLS_MetadatosSAT_DAL()
        {
            // Everything below depends on the server setting; without it the instance keeps a null
            // connection string, a null MaestraDal and an empty table name.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.Server))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;

                MaestraDal = new CLS_MAESTRA();
                MaestraDal.ConnectionString = this.ConnectionString;

                // Resolved once through the same connection and reused by the per-instance
                // methods.
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
            }
        }

        /// <summary>
        /// Duplica las comillas simples de un valor que se incluye en una consulta SQL.
        /// </summary>
        private static string EscapeSql(string value)
        {
            // A null value stays null, which string.Format writes as nothing, so a null RFC is
            // compared with ''; O'Brien becomes O''Brien so the quote stays inside the SQL
            // literal.
            return value == null ? null : value.Replace("'", "''");
        }

        /// <summary>
        /// Este método recupera un renglon del metadato SAT.
        /// </summary>
        /// <param name="Id">Identificador del registro del cual se desea recuperar información.</param>
        public CLS_MetadatoSAT_Info GetEntityObject(int Id)
        {
            // Id is an int, so its text goes into the WHERE clause directly; a record removed by
            // Delete has a negated NUM_DOC and is no longer found by its original Id.
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                //Recuperamos la información del encabezado.
                DataTable HeaderData = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id), this.ConnectionString);

                // When several rows share the NUM_DOC only the first is used; no row gives null,
                // the same result as a missing table name.
                if (HeaderData != null && HeaderData.Rows.Count > 0)
                {
                    return GetEntityObject(HeaderData.Rows[0]);
                }
            }

            return null;
        }

        /// <summary>
        /// Este método permite extraer la información de una fila de encabezados.
        /// </summary>
        /// <param name="row">Fila de encabezados que contiene los datos de un registro del metadato SAT.</param>
        /// <returns>Objeto de negocios.</returns>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {

            // Columns are read by name, so the row must contain all thirteen columns read here
            // even when their values are null; a missing column makes the DataRow indexer throw.
            if (row != null)
            {
                CLS_MetadatoSAT_Info EntityObject = new CLS_MetadatoSAT_Info();

                // DBNull columns are skipped, leaving the property as the new object holds it.
                if (row["NUM_DOC"] != DBNull.Value) EntityObject.Id = Convert.ToInt32(row["NUM_DOC"]);

                if (row["UUID"] != DBNull.Value) EntityObject.UUID = row["UUID"].ToString();
                if (row["RFCEmisor"] != DBNull.Value) EntityObject.RFCEmisor = row["RFCEmisor"].ToString();
                if (row["NombreEmisor"] != DBNull.Value) EntityObject.NombreEmisor = row["NombreEmisor"].ToString();
                if (row["RfcReceptor"] != DBNull.Value) EntityObject.RfcReceptor = row["RfcReceptor"].ToString();
                if (row["NombreReceptor"] != DBNull.Value) EntityObject.NombreReceptor = row["NombreReceptor"].ToString();
                if (row["RfcPac"] != DBNull.Value) EntityObject.RfcPac = row["RfcPac"].ToString();
                if (row["FechaCertificacion"] != DBNull.Value) EntityObject.FechaCertificacion = Convert.ToDateTime(row["FechaCertificacion"]);
                if (row["FechaEmision"] != DBNull.Value) EntityObject.FechaEmision = Convert.ToDateTime(row["FechaEmision"]);
                // Monto is kept as text whatever the column type, using the default ToString of
                // the stored value.
                if (row["Monto"] != DBNull.Value) EntityObject.Monto = row["Monto"].ToString();
                if (row["EfectoComprobante"] != DBNull.Value) EntityObject.EfectoComprobante = row["EfectoComprobante"].ToString();
                if (row["Estatus"] != DBNull.Value) EntityObject.Estatus = row["Estatus"].ToString();
                // Unlike the other dates, FechaCancelacion is turned into text first and then
                // parsed back, so that parse follows the current culture.
                if (row["FechaCancelacion"] != DBNull.Value) EntityObject.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacion"].ToString());

                return EntityObject;
            }
            else
            {
                // A null row throws instead of returning null, which differs from
                // GetEntityObject(int).
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
            }
        }

        /// <summary>
        /// Este método permite guardar la información de un MetadatoSAT en la tabla de encabezado correspondiente.
        /// </summary>
        /// <param name="MetadatoSAT">Objeto de negócios MetadatoSAT</param>
        public int Insert(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            try
            {
                // A null object, or an empty HeaderTableName, skips the write and returns 0.
                if (MetadatoSAT != null)
                {
                    //Insertamos el registro del encabezado.
                    List<CLS_FieldValues> HeaderFieldValues = new List<CLS_FieldValues>();
                    // Each entry pairs a column name with its value as text and a field type; the
                    // twelve columns are the ones GetEntityObject reads, and NUM_DOC is not sent.
                    HeaderFieldValues.Add(new CLS_FieldValues("UUID", MetadatoSAT.UUID, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("RfcReceptor", MetadatoSAT.RfcReceptor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("RfcPac", MetadatoSAT.RfcPac, ModEnums.FieldType.dbString));
                    // Dates pass through DateTime.ToString with the current culture;
                    // FechaCertificacion and FechaEmision are typed dbDate, while FechaCancelacion
                    // goes as dbString.
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaCertificacion", MetadatoSAT.FechaCertificacion.ToString(), ModEnums.FieldType.dbDate));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), ModEnums.FieldType.dbDate));
                    HeaderFieldValues.Add(new CLS_FieldValues("Monto", MetadatoSAT.Monto, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("Estatus", MetadatoSAT.Estatus, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaCancelacion", MetadatoSAT.FechaCancelacion.ToString(), ModEnums.FieldType.dbString));

                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        // The returned number is whatever InsertinBook reports; the table name is
                        // only checked here, and BookName is what gets passed on.
                        return Functions.InsertinBook(BookName, HeaderFieldValues, null, this.ConnectionString);
                    }
                }
            }
            catch (Exception Err)
            {
                throw new Exception(Err.Message);
            }

            return 0;
        }

        /// <summary>
        /// Este método permite actualizar la información de un MetadatoSAT en la tabla de encabezado correspondiente.
        /// </summary>
        /// <param name="MetadatoSAT">Objeto de negócios MetadatoSAT</param>
        public int Update(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            try
            {
                // All twelve columns are written on every call, so each stored value is replaced
                // by whatever the object currently holds.
                if (MetadatoSAT != null)
                {
                    //Actualizamos el registro del encabezado.
                    List<CLS_FieldValues> HeaderFieldValues = new List<CLS_FieldValues>();
                    HeaderFieldValues.Add(new CLS_FieldValues("UUID", MetadatoSAT.UUID, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("RfcReceptor", MetadatoSAT.RfcReceptor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("RfcPac", MetadatoSAT.RfcPac, ModEnums.FieldType.dbString));
                    // Here only FechaEmision is typed dbDate; FechaCertificacion and
                    // FechaCancelacion are passed as dbString text.
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaCertificacion", MetadatoSAT.FechaCertificacion.ToString(), ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), ModEnums.FieldType.dbDate));
                    HeaderFieldValues.Add(new CLS_FieldValues("Monto", MetadatoSAT.Monto, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("Estatus", MetadatoSAT.Estatus, ModEnums.FieldType.dbString));
                    HeaderFieldValues.Add(new CLS_FieldValues("FechaCancelacion", MetadatoSAT.FechaCancelacion.ToString(), ModEnums.FieldType.dbString));

                    if (!string.IsNullOrEmpty(this.HeaderTableName))
                    {
                        // The record is picked by MetadatoSAT.Id, which GetEntityObject fills from
                        // NUM_DOC.
                        return Functions.UpdateinBook(BookName, HeaderFieldValues, null, MetadatoSAT.Id, this.ConnectionString);
                    }
                }
            }
            catch (Exception Err)
            {
                throw new Exception(Err.Message);
            }

            return 0;
        }


        /// <summary>
        /// Este método permite eliminar un registro del metadatoSAT del libro de metadatosSAT.
        /// </summary>    
        /// <param name="Id">Identificador del metadatoSAT deseado</param>
        /// <returns>Resultado de la ejecución de la instrucción.</returns>
        public int Delete(int Id)
        {
            // The row is kept and its NUM_DOC is negated, e.g. 57 becomes -57, so queries here
            // that require NUM_DOC > 0 or look up the positive id skip it; calling it with an
            // already negative id flips the value back to positive.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(string.Format(@"UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", this.HeaderTableName, Id), this.ConnectionString));
        }

        /// <summary>
        /// Este método permite realizar operaciones bulk sobre una tabla.
        /// </summary>
        /// <param name="data">Datos a insertar.</param>
        /// <returns>True / False.</returns>
        private bool BulkInserts(DataTable data, SqlConnection SqlConnection)
        {
            try
            {
                // A name starting with # is a SQL Server temporary table, visible only to the
                // session that created it, so the CREATE and the bulk copy must run on the same
                // SqlConnection.
                string N_Table = "#TEMP_METADATA";

                StringBuilder strSql = new StringBuilder();
                // The table is created on each call, so a second call in the same session fails
                // unless the table was dropped first; Monto becomes FLOAT here although the entity
                // keeps it as text.
                strSql.Append("CREATE TABLE[dbo].[" + N_Table + "](");
                strSql.Append("UUID NVARCHAR(50),");
                strSql.Append("RFCEmisor NVARCHAR(50),");
                strSql.Append("NombreEmisor NVARCHAR(200),");
                strSql.Append("RfcReceptor NVARCHAR(50), ");
                strSql.Append("NombreReceptor NVARCHAR(200),");
                strSql.Append("RfcPac NVARCHAR(50),");
                strSql.Append("FechaCertificacion DATETIME,");
                strSql.Append("FechaEmision DATETIME,");
                strSql.Append("Monto FLOAT,");
                strSql.Append("EfectoComprobante NVARCHAR(50),");
                strSql.Append("Estatus NVARCHAR(50), ");
                strSql.Append("FechaCancelacion DATETIME)");

                // ExecuteDatatable only runs the CREATE statement on the given connection; its
                // result is ignored.
                SqlHelper.ExecuteDatatable(strSql.ToString(), SqlConnection);

                // Mappings are by column name, so the source DataTable needs columns with these
                // twelve names but may hold them in any order.
                using (SqlBulkCopy SqlBulk = new SqlBulkCopy(SqlConnection))
                {
                    // Defner las columnas
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacion", "FechaCertificacion"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    SqlBulk.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));

                    // The timeout is in seconds, so the copy may run for 1000 seconds before
                    // failing.
                    SqlBulk.BulkCopyTimeout = 1000;
                    SqlBulk.DestinationTableName = N_Table;
                    SqlBulk.WriteToServer(data);
                }

                // The method returns true or throws; it never returns false.
                return true;
            }
            catch (Exception Err)
            {
                throw new Exception("BulkInserts: " + Err.Message);
            }
        }




        /// <summary>
        ///  Este método obtiene el número de metadatos importados que tienen registro en el maestro SAT dentro de un rango de fechas de emisión.
        /// </summary>
        /// <param name="FechaInicial">Fecha inicial a filtrar.</param>
        /// <param name="FechaFinal">Fecha final a filtrar.</param>
        /// <param name="TipoComprobante">Tipo de comprobante (0 o 1).</param>
        /// <returns>Número de registros existentes</returns>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante) 
        {
            try
            {
                // Uses the MaestraDal and ConnectionString set by the constructor and resolves
                // both table names on each call instead of using the cached HeaderTableName.
                string HeaderTableNameMetaData = MaestraDal.GetHeaderTableName(CLS_MetadatosSAT_DAL.BookName);
                string HeaderTableNameMaestro = MaestraDal.GetHeaderTableName("gMaestraSAT");

                // Only UUIDs present in both tables with a positive NUM_DOC on each side are
                // counted, and a UUID matching several rows of the other table is counted once per
                // match.
                string Query = @"SELECT COUNT(M.UUID) AS REGISTROS 
                            FROM " + HeaderTableNameMetaData + @" AS M INNER JOIN " + HeaderTableNameMaestro + @" AS MA 
                            ON M.UUID = MA.UUIDSAT AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 WHERE ";

                // Values 0 and 1 both add the same OrigenSAT filter; any other value throws, and
                // the catch below adds the method name to the message.
                switch (TipoComprobante)
                {
                    case 0:
                        Query += "MA.OrigenSAT = 'Proveedores' ";
                        break;

                    case 1:
                        Query += "MA.OrigenSAT = 'Proveedores' ";
                        break;

                    default:
                        throw new Exception("Tipo de comprobante no valido.");
                }

                // Dates use an invariant yyyyMMdd form, e.g. 2024-03-01 08:05 gives '20240301
                // 08:05:00'; BETWEEN includes both ends, so a FechaFinal at midnight leaves out
                // the rest of that day.
                Query += string.Format("AND M.FechaEmision BETWEEN '{0}' AND '{1}'",
                                       FechaInicial.ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture),
                                       FechaFinal.ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture));


                DataTable Datos = SqlHelper.ExecuteDatatable(Query, this.ConnectionString);

                // COUNT returns one row, so Rows[0] exists even when nothing matches.
                return Convert.ToInt32(Datos.Rows[0]["REGISTROS"]);
            }
            catch (Exception Err)
            {
                throw new Exception("GetCountImportedMetadata: " + Err.Message);
            }
        }

        public string getConnectionMinetraCorp(int projectID)
        {
            try
            {
                // projectID is an int and is written into the query directly; the project row is
                // read through the corporate connection from the global configuration.
                DataTable idbproject = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID), PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                CLS_Project project = new CLS_Project();
                // Only the first row is used; when no project matches, Rows[0] throws and the
                // catch rewraps the error.
                var proydtls = project.GetEntityObjectDecrypt(idbproject.Rows[0]);
                // The resulting connection string points at the project's Ebook database and can
                // be passed as the connection argument of the methods below.
                return SqlHelper.BuildSQLConnectionString(proydtls.EbookServer, proydtls.EbookUser, proydtls.EbookPassword, proydtls.EbookDatabase);
            }
            catch (Exception err)
            {
                throw new Exception("getConnectionMinetraCorp: " + err.Message);
            }
        }

        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                List<CLS_MetadatoSAT_Info> list = new List<CLS_MetadatoSAT_Info>();
                // A local CLS_MAESTRA and a local HeaderTableName hide the fields, so the table
                // name is resolved in the database behind builderconnection and the instance state
                // stays unchanged.
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA();
                MaestraDal.ConnectionString = builderconnection;
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosSAT_DAL.BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The dates are compared as strings at midnight, e.g. FinalDate 2024-03-31
                    // gives an exclusive upper bound of '2024-04-01', so the whole final day is returned.
                    // Rows with a null Monto or a non-positive NUM_DOC are skipped.
                    DataTable dt = SqlHelper.ExecuteDatatable(string.Format(@"SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<'{3}' AND NUM_DOC>0 AND {4} is not null", HeaderTableName,
                                                                "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"),
                                                                "Monto"),
                                                            builderconnection);
                    
                    // No matching rows give an empty list, never null.
                    if (dt != null && dt.Rows.Count > 0)
                    {

                        foreach (DataRow row in dt.Rows)
                        {
                            // Each row goes through GetEntityObject(DataRow), so the selected
                            // table must have every column it reads.
                            list.Add(GetEntityObject(row));
                        }

                    }

                    return list;
                }

                // The catch below rewraps this error, so callers see it prefixed with
                // 'GetEntityObjectByRank: '.
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", CLS_MetadatosSAT_DAL.BookName));
            }
            catch (Exception Err)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", Err.Message));
            }
        }

        public int ConteoMetadatosEmitidos(string Fecha, string RFCEmisor, string Connection) 
        {
            try
            {
                // Fecha is parsed with the current culture, so 03/04/2024 can mean either month; a
                // null Fecha gives DateTime.MinValue, and unparsable text throws and is rewrapped
                // below.
                DateTime fe = Convert.ToDateTime(Fecha);

                // The window covers one calendar day: for Fecha "2024-03-10" it is
                // FechaEmision >= 2024/03/10 and < 2024/03/11. Soft-deleted rows with negative
                // NUM_DOC are excluded. The table name is looked up in the database behind Connection.
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA();
                MaestraDal.ConnectionString = Connection;
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosSAT_DAL.BookName);

                // The count is the number of rows returned, so every matching row is fetched; the
                // '/' in yyyy/MM/dd is the current culture's date separator, and the RFC is
                // compared as given, without trimming.
                return SqlHelper.ExecuteDatatable(string.Format(@" select * FROM {0} where {1}= '{3}' and {2} >= '{4}' and FechaEmision < '{5}' and NUM_DOC > 0",
                                                        HeaderTableName,
                                                        "RFCEmisor",
                                                        "FechaEmision",
                                                        EscapeSql(RFCEmisor),
                                                        fe.ToString("yyyy/MM/dd"),
                                                        fe.AddDays(1).ToString("yyyy/MM/dd")),
                                                        Connection).Rows.Count;

            }
            catch (Exception Err)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + Err.Message);
            }

        }

        public int ConteoMetadatosRecibidos(string Fecha, string RFCReceptor, string Connection)
        {
            try
            {
                // Parsing follows the current culture as in ConteoMetadatosEmitidos; any time part
                // of Fecha is dropped by the date-only format, so the window still starts at
                // midnight.
                DateTime fe = Convert.ToDateTime(Fecha);

                CLS_MAESTRA MaestraDal = new CLS_MAESTRA();
                MaestraDal.ConnectionString = Connection;
                string HeaderTableName = MaestraDal.GetHeaderTableName(CLS_MetadatosSAT_DAL.BookName);

                // Same one-day window as ConteoMetadatosEmitidos, and the table name is looked up
                // in the database behind Connection instead of using the table name cached by the
                // constructor.
                return SqlHelper.ExecuteDatatable(string.Format(@" select * FROM {0} where {1}= '{3}' and {2} >= '{4}' and FechaEmision < '{5}' and NUM_DOC > 0",
                                                        HeaderTableName,
                                                        "RfcReceptor",
                                                        "FechaEmision",
                                                        EscapeSql(RFCReceptor),
                                                        fe.ToString("yyyy/MM/dd"),
                                                        fe.AddDays(1).ToString("yyyy/MM/dd")),
                                                        Connection).Rows.Count;

            }
            catch (Exception Err)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + Err.Message);
            }


        }

        /// <summary>
        /// Returns one row per day with at least one record issued by the company, using the
        /// Connection argument rather than the instance connection; the issuer RFC is trimmed on
        /// both sides inside SQL.
        /// </summary>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try 
            {
                // The query names gMaestrasat directly, groups by the calendar day of
                // FechaFacturacionSAT, and keeps only UUIDSAT values of 36 characters, the length
                // of a hyphenated GUID. Because both sides are dates, BETWEEN covers the whole
                // final day; 2024-03-01 to 2024-03-31 spans 31 days, and days without rows are
                // absent.
                return SqlHelper.ExecuteDatatable(string.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}' and '{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{2}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha",
                                                FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"), EscapeSql(CompanyRFC)),
                                                Connection);
            }
            catch (Exception Err)
            {
                throw new Exception("ConsultarEmitidosBD: " + Err.Message);
            }
        }

        /// <summary>
        /// Counts received records per day as ConsultarEmitidosBD does, but matches the company as
        /// receptor and drops records it also issued, so self-issued documents are not counted.
        /// </summary>
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                // CompanyRFC is trimmed in C# before escaping, so a null value throws before the
                // query runs; the stored RFCs are trimmed in SQL.
                return SqlHelper.ExecuteDatatable(string.Format(@"select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) between '{0}' and '{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = '{2}' and ltrim(rtrim(RFCEmisorSAT)) <> '{2}' group by (Convert(date,FechaFacturacionSAT)) order by fecha",
                                                FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"), EscapeSql(CompanyRFC.Trim())),
                                                Connection);
            }
            catch (Exception Err)
            {
                throw new Exception("ConsultarEmitidosBD: " + Err.Message);
            }
        }
    }
}
