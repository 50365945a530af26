/*
 * Reads and writes SAT metadata records kept in the header table of the "gMetadatosSAT" book, and
 * computes per-day and per-range counts over them. The constructor settles a connection string
 * and, through a CLS_MAESTRA instance, the header table name; most queries then build SQL text
 * around that name and run it through SqlHelper. The DataRow overload of GetEntityObject maps rows
 * to CLS_MetadatoSAT_Info, and the single-record and date-range lists reuse it. A removed record
 * keeps its row but gets a negated NUM_DOC, so the range and count queries filter on NUM_DOC > 0.
 * Several methods take their own connection string and look up the table name themselves instead
 * of using the instance state.
 */
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Instance state is the connection string and the header table name, both set in the
    /// constructor; HeaderTableName is a public field, so a caller can replace it, and some methods
    /// use it while others look the name up again.
    /// </summary>
    public class CLS_MetadatosSAT_DAL
    {
        #region Variables y propiedades

        /// <summary>
        /// Objeto que administra la URL y catalogos del book seleccionado
        /// </summary>
        CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Libro completo
        /// </summary>
        public const string BookName = "gMetadatosSAT";
        /// <summary>
        /// Propiedad para obtener y/o establecer la cadena de conexión del libro.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Nombre de la tabla de encabezado del libro de Maestra
        /// </summary>
        public string HeaderTableName = string.Empty;
        #endregion
        #region constructor
        ///<sumary>Constructor de la clase</sumary>
        public CLS_MetadatosSAT_DAL(string ConnectionString = "")
        {


            // An empty or whitespace argument, including the default, falls back to the
            // system-wide connection string from CONFIG.
            if (string.IsNullOrWhiteSpace(ConnectionString))
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            else this.ConnectionString = ConnectionString;
            
            // MaestraDal shares this instance's connection string, so table-name lookups hit the
            // same database the queries run against.
            MaestraDal = new CLS_MAESTRA()
            {
                ConnectionString = this.ConnectionString
            };
            // When the name comes back null or empty, GetEntityObject(int), Insert and Update skip
            // their work and return null or 0 instead of failing.
            HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }
        #endregion
        #region Get Methods

        /// <summary>
        /// Regresa el objeto de tipo <see cref="LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatoSAT_Info"/> de la metadata seleccionada.
        /// </summary>
        /// <param name="Id">Identificador del registro</param>
        /// <returns></returns>
        public CLS_MetadatoSAT_Info GetEntityObject(int Id)
        {
            // Without a table name there is nothing to query, so control falls through to the null
            // return.
            if (!string.IsNullOrEmpty(HeaderTableName))
            {

                // Because NUM_DOC is negated by Delete, a removed record is found only by its
                // negative id: after Delete(42), GetEntityObject(42) returns null and
                // GetEntityObject(-42) returns the record. Only the first returned row is mapped.
                DataTable MetadatosTable = SqlHelper.ExecuteDatatable
                    (
                        $"SELECT * FROM {HeaderTableName} WHERE NUM_DOC = {Id};"
                        , ConnectionString
                    );

                // A null table and a table with zero rows both end in the null return below.
                if (MetadatosTable != null)
                {
                    if (MetadatosTable.Rows.Count > 0)
                        return GetEntityObject(MetadatosTable.Rows[0]);

                }


            }


            // Null covers both a missing table name and a missing row; the caller cannot tell
            // which.
            return null;
        }

        /// <summary>
        /// Regresa el objeto de tipo <see cref="LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_MetadatoSAT_Info"/> de la tabla y registro especificados. El valor del registro se convierte al tipo del objeto.
        /// </summary>
        /// <param name="row">Registro del cuál se convertirá al tipo de entidad.</param>
        /// <returns></returns>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {
            // A null row is rejected with ArgumentNullException, unlike the int overload, which
            // returns null when nothing is found.
            if (row != null)
            {
                // Each column is copied only when it is not DBNull, so a null column leaves the
                // property at whatever a new CLS_MetadatoSAT_Info holds. Every column named below
                // must exist in the row's table, or the DataRow indexer throws.
                CLS_MetadatoSAT_Info objMetadatoSAT = new CLS_MetadatoSAT_Info();

                if (row["NUM_DOC"] != DBNull.Value)
                {
                    // Convert.ToInt32 accepts any numeric column type; a negative NUM_DOC from a
                    // removed record is copied unchanged.
                    objMetadatoSAT.Id = Convert.ToInt32(row["NUM_DOC"]);
                }
                if (row["UUID"] != DBNull.Value)
                {
                    objMetadatoSAT.UUID = row["UUID"].ToString();
                }
                if (row["RFCEmisor"] != DBNull.Value)
                {
                    objMetadatoSAT.RFCEmisor = row["RFCEmisor"].ToString();
                }
                if (row["NombreEmisor"] != DBNull.Value)
                {
                    objMetadatoSAT.NombreEmisor = row["NombreEmisor"].ToString();
                }
                if (row["RfcReceptor"] != DBNull.Value)
                {
                    objMetadatoSAT.RfcReceptor = row["RfcReceptor"].ToString();
                }
                if (row["NombreReceptor"] != DBNull.Value)
                {
                    objMetadatoSAT.NombreReceptor = row["NombreReceptor"].ToString();
                }
                if (row["RfcPac"] != DBNull.Value)
                {
                    objMetadatoSAT.RfcPac = row["RfcPac"].ToString();
                }                
                // The column FechaCertificacionSat feeds the property FechaCertificacion; Insert
                // and Update write it back under the same column name.
                if (row["FechaCertificacionSat"] != DBNull.Value)
                {
                    objMetadatoSAT.FechaCertificacion = Convert.ToDateTime(row["FechaCertificacionSat"]);
                }
                if (row["FechaEmision"] != DBNull.Value)
                {
                    objMetadatoSAT.FechaEmision = Convert.ToDateTime(row["FechaEmision"]);
                }
                // Monto is kept as text; a numeric column is turned into a string with ToString,
                // so the text follows the current culture's number format.
                if (row["Monto"] != DBNull.Value)
                {
                    objMetadatoSAT.Monto = row["Monto"].ToString();
                }
                if (row["EfectoComprobante"] != DBNull.Value)
                {                    
                    objMetadatoSAT.EfectoComprobante= row["EfectoComprobante"].ToString();
                }
                if (row["Estatus"] != DBNull.Value)
                {
                    objMetadatoSAT.Estatus = row["Estatus"].ToString();
                }
                // Unlike the other two dates, this value is turned into a string and then parsed
                // back with Convert.ToDateTime, both in the current culture.
                if (row["FechaCancelacion"] != DBNull.Value)
                {
                    objMetadatoSAT.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacion"].ToString());
                }

                return objMetadatoSAT;
            }
            else
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }
        #endregion
        #region Métodos para actualizar/eliminar/insertar Registros

        /// <summary>
        /// Guarda el registro de metadatos SAT
        /// </summary>
        /// <param name="MetadatoSAT"></param>
        /// <returns></returns>
        public int Insert(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            // Any failure is rethrown as a plain Exception carrying only the message, so the
            // original exception type and stack trace are not kept.
            try
            {
                // A null argument is not an error here; the method simply returns 0.
                if (MetadatoSAT != null)
                {
                    #region Variables
                    // NUM_DOC is not among the values. Dates go in as ToString text in the current
                    // culture; FechaCertificacionSat and FechaEmision are tagged as Datetime,
                    // while FechaCancelacion is passed with the default field type.
                    List<CLS_FieldValues> NewRow = new List<CLS_FieldValues>()
                    {                                              
                        new CLS_FieldValues("UUID", MetadatoSAT.UUID),
                        new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor),
                        new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor),
                        new CLS_FieldValues("RfcReceptor", MetadatoSAT.RfcReceptor),
                        new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor),
                        new CLS_FieldValues("RfcPac", MetadatoSAT.RfcPac),                        
                        new CLS_FieldValues("FechaCertificacionSat", MetadatoSAT.FechaCertificacion.ToString(), ModEnums.FieldType.Datetime),                        
                        new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), ModEnums.FieldType.Datetime),                        
                        new CLS_FieldValues("Monto", MetadatoSAT.Monto),
                        new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante),
                        new CLS_FieldValues("Estatus", MetadatoSAT.Estatus),
                        new CLS_FieldValues("FechaCancelacion", MetadatoSAT.FechaCancelacion.ToString()),
                    };
                    #endregion

                    // The table name only gates the call; InsertinBook receives the book name, not
                    // the table name, and its result is returned as is.
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return Functions.InsertinBook(BookName, NewRow, null, ConnectionString);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            // Reached when the argument is null or no header table name was found.
            return 0;

        }

        /// <summary>
        /// Metodo que actualiza el registro de MetadatoSAT.
        /// </summary>
        /// <param name="MetadatoSAT"></param>
        /// <returns></returns>
        public int Update(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            try
            {
                if (MetadatoSAT != null)
                {
                    #region variables
                    // Same column list as Insert, but here only FechaEmision is tagged as
                    // Datetime; FechaCertificacionSat goes in with the default field type.
                    List<CLS_FieldValues> Rows = new List<CLS_FieldValues>()
                    {      
                        new CLS_FieldValues("UUID", MetadatoSAT.UUID),
                        new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor),
                        new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor),
                        new CLS_FieldValues("RfcReceptor", MetadatoSAT.RfcReceptor),
                        new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor),
                        new CLS_FieldValues("RfcPac", MetadatoSAT.RfcPac),                        
                        new CLS_FieldValues("FechaCertificacionSat", MetadatoSAT.FechaCertificacion.ToString()),                        
                        new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), ModEnums.FieldType.Datetime),                        
                        new CLS_FieldValues("Monto", MetadatoSAT.Monto),
                        new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante),
                        new CLS_FieldValues("Estatus", MetadatoSAT.Estatus),
                        new CLS_FieldValues("FechaCancelacion", MetadatoSAT.FechaCancelacion.ToString()),
                    };
                    #endregion

                    // MetadatoSAT.Id selects the record to change, so the object must carry a
                    // stored NUM_DOC, such as one returned by GetEntityObject.
                    if (!string.IsNullOrEmpty(HeaderTableName))
                        return Functions.UpdateinBook(BookName, Rows, null, MetadatoSAT.Id, ConnectionString);
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }
            // 0 when the argument is null or no header table name was found.
            return 0;
        }

        /// <summary>
        /// Marca como cancelado el registro de MetadatoSAT.
        /// </summary>
        /// <param name="Id"> Identificador unico del registro</param>
        /// <returns></returns>
        public int Delete(int Id)
        {
            // The row is kept and its NUM_DOC is negated, so Delete(15) turns 15 into -15, a
            // second Delete(15) matches nothing, and Delete(-15) would turn it back into 15. The
            // batch ends with SELECT @@RowCount, and the method returns whatever ExecuteNonQuery
            // yields, converted to int.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery($"UPDATE {HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {Id}; SELECT @@RowCount ", ConnectionString));
        }
        #endregion
        #region OLDAPPMETADATADAL


        /// <summary>
        /// Realiza la copia a la tabla temporal para la validación de metadatos. 
        /// </summary>
        /// <param name="data"></param>
        /// <param name="SqlConnection"></param>
        /// <remarks>
        /// Utiliza la clase <see cref="System.Data.SqlClient.SqlBulkCopy"/> para realizar una copia base de destino, como SQL Server. 
        /// Se especifica solo las columnas requeridas para el Bulk. Y la creación del objeto BulkCopy recibe la conexión establecida desde el código de la clase UPLOAD
        /// </remarks>
        /// <returns></returns>
        private bool BulkInserts(DataTable data, SqlConnection SqlConnection)
        {
            // Creates a temporary table on the caller's open connection and bulk-copies the given
            // DataTable into it.
            try
            {
                // A name starting with # makes a SQL Server local temporary table, visible only to
                // the session that created it, so the CREATE and the bulk copy must share the
                // passed connection, and the table lasts only as long as that session.
                string TableName = "#TEMP_METADATA";
                StringBuilder CrearTablaSQL = new StringBuilder();
                CrearTablaSQL.Append("CREATE TABLE[dbo].[" + TableName + "](");
                CrearTablaSQL.Append("UUID NVARCHAR(50),");
                CrearTablaSQL.Append("RFCEmisor NVARCHAR(50),");
                CrearTablaSQL.Append("NombreEmisor NVARCHAR(200),");                
                CrearTablaSQL.Append("RfcReceptor NVARCHAR(50), ");
                CrearTablaSQL.Append("NombreReceptor NVARCHAR(200),");
                CrearTablaSQL.Append("RfcPac NVARCHAR(50),");
                CrearTablaSQL.Append("FechaCertificacionSat DATETIME,");
                CrearTablaSQL.Append("FechaEmision DATETIME,");
                CrearTablaSQL.Append("Monto FLOAT,");
                CrearTablaSQL.Append("EfectoComprobante NVARCHAR(50),");
                CrearTablaSQL.Append("Estatus NVARCHAR(50), ");
                CrearTablaSQL.Append("FechaCancelacion DATETIME)");

                // The CREATE is sent through ExecuteDatatable on the open connection; the table
                // must not yet exist in that session, or SQL Server rejects the CREATE.
                SqlHelper.ExecuteDatatable(CrearTablaSQL.ToString(), SqlConnection);

                using (SqlBulkCopy Sbc = new SqlBulkCopy(SqlConnection))
                {

                    // Mappings match columns by name on both sides, so the source DataTable needs
                    // columns with exactly these names; source columns not mapped are not copied.
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSat", "FechaCertificacionSat"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    Sbc.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));


                    // BulkCopyTimeout is in seconds, so 1000 gives about 16.7 minutes before the
                    // copy is aborted.
                    Sbc.BulkCopyTimeout = 1000;
                    Sbc.DestinationTableName = TableName;
                    // Every row of data is sent to the temp table; any error surfaces in the catch
                    // below with a BulkInserts prefix.
                    Sbc.WriteToServer(data);
                }

                // Success returns true and every failure throws, so false is never returned.
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception("BulkInserts: " + ex.Message);
            }
        }


        /// <summary>
        ///  Obtiene el conteo de registros que se importaron de metadatos segun los parámetros del metodo
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <param name="TipoComprobante">0 - Clientes, 1 - Proveedores</param>
        /// <returns></returns>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante)
        {
            try
            {
                // Both names are looked up through MaestraDal on each call, so they follow the
                // constructor's connection even if HeaderTableName was changed.
                string MetadataTableName = MaestraDal.GetHeaderTableName(BookName);
                string MaestraTableName = MaestraDal.GetHeaderTableName("gMaestraSAT");

                // The inner join counts metadata rows with a matching live record in the
                // gMaestraSAT book, with both sides needing NUM_DOC > 0; a UUID matching two live
                // Maestra rows is counted twice.
                string strSQL = "SELECT COUNT(M.UUID) AS REGISTROS FROM " + MetadataTableName + " AS M INNER JOIN " + MaestraTableName + " AS MA ON M.UUID = MA.UUIDSAT AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 WHERE ";

                // TipoComprobante chooses the OrigenSAT value: 0 gives 'Clientes', 1 gives
                // 'Proveedores', and any other value throws before a query runs.
                switch (TipoComprobante)
                {
                    case 0:
                        // The trailing space lets the date condition appended next start with AND.
                        strSQL += "MA.OrigenSAT = 'Clientes' ";
                        break;
                    case 1:
                        strSQL += "MA.OrigenSAT = 'Proveedores' ";
                        break;
                    default:
                        throw new Exception("Tipo de comprobante no valido.");
                }

                // The dates are inserted in the sortable "s" format, time of day included, so they
                // read the same whatever the culture and the server's language. A
                // FechaFinal at midnight excludes the rest of that day, because BETWEEN is
                // inclusive only up to that exact instant.
                strSQL += $"AND M.FechaEmision BETWEEN '{FechaInicial:s}' AND '{FechaFinal:s}'";

                // COUNT returns exactly one row, so Rows[0] exists whenever the query succeeds.
                return System.Convert.ToInt32(SqlHelper.ExecuteDatatable(strSQL, ConnectionString).Rows[0]["REGISTROS"]);

            }
            catch (Exception ex)
            {
                // The message is kept with a method-name prefix; the original exception type is
                // not.
                throw new Exception("GetCountImportedMetadata: " + ex.Message);
            }
        }

        /// <summary>
        /// Consulta la metadata con estatus cancelada en el rango de fechas especificado.
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <returns></returns>
        public DataTable GetCanceled(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                // The table name is looked up again through MaestraDal rather than taken from
                // HeaderTableName.
                string MetadataTable = MaestraDal.GetHeaderTableName(BookName);
                // Estatus is compared with 0, deleted rows are skipped, and the range ends before
                // the day after FechaFinal, so the whole final day is included.
                return SqlHelper.ExecuteDatatable("SELECT * FROM " + MetadataTable + " WHERE Estatus = 0 AND NUM_DOC > 0 AND FechaEmision >= '" + FechaInicial.ToString("yyyy-MM-dd") + "' AND FechaEmision < '" + FechaFinal.AddDays(1).ToString("yyyy-MM-dd") + "'", ConnectionString);
            }
            catch (Exception)
            {
                // A bare throw rethrows the original exception with its stack trace, unlike the
                // methods that wrap only the message.
                throw;
            }
        }
        /// <summary>
        /// Builds a connection string for a project's eBook database out of that project's
        /// DBPROJECTS record in the corporate database.
        /// </summary>
        public string getConnectionMinetraCorp(int projectID)
        {
            try
            {
                // This query uses CONFIG_CORP's connection, not the instance's; when no project
                // matches, Rows[0] throws and is reported with the getConnectionMinetraCorp
                // prefix.
                DataTable dt_ebooks = SqlHelper.ExecuteDatatable($"SELECT * FROM DBPROJECTS WHERE PROJECTID={projectID}", LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                CLS_Project project_bll = new CLS_Project();
                // GetEntityObjectDecrypt maps the row to CLS_ProjectInfo, whose Ebook server,
                // user, password and database then feed BuildSQLConnectionString.
                CLS_ProjectInfo dbinfo = project_bll.GetEntityObjectDecrypt(dt_ebooks.Rows[0]);
                return SqlHelper.BuildSQLConnectionString(dbinfo.EbookServer, dbinfo.EbookUser, dbinfo.EbookPassword, dbinfo.EbookDatabase);
            }
            catch(Exception ex)
            {
                throw new Exception($"getConnectionMinetraCorp: {ex.Message}");
            }
        }

        /// <summary>
        /// Regresa los Metadatos apartir del FechaInicial y FechaFinal.
        /// .
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <returns></returns>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            try
            {
                List<CLS_MetadatoSAT_Info> metadatos = new List<CLS_MetadatoSAT_Info>();
                // Both the table-name lookup and the query run on builderconnection, so the
                // instance's own connection and HeaderTableName play no part.
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = builderconnection };

                string MetadatosTableName = Maestra.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(MetadatosTableName))
                {
                    // The yyyy-MM-dd format drops the time of day, so an InitialDate late in a day
                    // still takes that whole day, and the end bound is midnight of the day after
                    // FinalDate, exclusive. Removed rows (NUM_DOC <= 0) and rows without Monto are
                    // skipped; the {"..."} pieces insert fixed column names.
                    DataTable MetadatosTable = SqlHelper.ExecuteDatatable
                        (
                            $"SELECT * FROM {MetadatosTableName} WHERE {"FechaEmision"}>='{InitialDate.ToString("yyyy-MM-dd")}' AND {"FechaEmision"}<'{FinalDate.AddDays(1).ToString("yyyy-MM-dd")}' AND NUM_DOC>0 AND {"Monto"} is not null"
                            , builderconnection
                        );

                    // A null or empty result leaves the list empty, and an empty list, not null,
                    // is returned.
                    if (MetadatosTable != null)
                        if (MetadatosTable.Rows.Count > 0)
                            foreach (DataRow CurrentRow in MetadatosTable.Rows)
                            {
                                metadatos.Add(GetEntityObject(CurrentRow));
                            }

                    return metadatos;
                }
                else
                    throw new Exception($"No encontré la tabla de encabezado del book [{BookName}].");
            }
            catch (Exception ex)
            {
                // Errors, including the missing-table one above, are rewrapped with a
                // GetEntityObjectByRank prefix.
                throw new Exception($"GetEntityObjectByRank: {ex.Message}");
            }
        }

        /// <summary>
        /// Regresa los Metadatos apartir del FechaInicial y FechaFinal.
        /// .
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <returns></returns>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<CLS_MetadatoSAT_Info> metadatos = new List<CLS_MetadatoSAT_Info>();
                // Same query and filters as GetEntityObjectByRankandproject, but on the instance's
                // connection.
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };

                string MetadatosTableName = Maestra.GetHeaderTableName(BookName);
                // The guard tests the HeaderTableName field set in the constructor, while the
                // query below uses the name just looked up.
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable MetadatosTable = SqlHelper.ExecuteDatatable
                        (
                            $"SELECT * FROM {MetadatosTableName} WHERE {"FechaEmision"}>='{InitialDate.ToString("yyyy-MM-dd")}' AND {"FechaEmision"}<'{FinalDate.AddDays(1).ToString("yyyy-MM-dd")}' AND NUM_DOC>0 AND {"Monto"} is not null"
                            , ConnectionString
                        );

                    if (MetadatosTable != null)
                        if (MetadatosTable.Rows.Count > 0)
                            foreach (DataRow CurrentRow in MetadatosTable.Rows)
                            {
                                metadatos.Add(GetEntityObject(CurrentRow));
                            }

                    // An empty list is returned when no rows fall in the range.
                    return metadatos;
                }
                else
                    throw new Exception($"No encontré la tabla de encabezado del book [{BookName}].");
            }
            catch (Exception ex)
            {
                // Errors are rewrapped with the same GetEntityObjectByRank prefix as the other
                // range methods.
                throw new Exception($"GetEntityObjectByRank: {ex.Message}");
            }
        }

        /// <summary>
        /// Regresa los Metadatos apartir del FechaInicial y FechaFinal.
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <returns></returns>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            // Produces per-day counts of issued and received records for the company over a date
            // range, loading the range once and filtering it in memory.
            try
            {
                CLS_MAESTRA Maestra = new CLS_MAESTRA() { ConnectionString = ConnectionString };

                string MetadatosTableName = Maestra.GetHeaderTableName(BookName);
                List<CLS_SatCfdiDiarioInfo> diariolist = new List<CLS_SatCfdiDiarioInfo>();
                // The company RFC from GetCompaniaInfo decides which rows count as issued
                // (RFCEmisor) and which as received (RfcReceptor).
                CLS_CompaniaInfo compania = new CLS_CompaniaBAL() { ConnectionString = ConnectionString }.GetCompaniaInfo();

                if (!string.IsNullOrEmpty(MetadatosTableName))
                {
                    StringBuilder strComandoSQL = new StringBuilder();

                    // Like the date-range lists, the upper bound here is "<" the day after
                    // FinalDate, so every row on the final day is loaded.
                    strComandoSQL.AppendLine("SELECT * FROM " + MetadatosTableName + " WHERE FechaEmision >= '" + InitialDate.ToString("yyyy-MM-dd") + "'");
                    strComandoSQL.AppendLine("AND FechaEmision < '" + FinalDate.AddDays(1).ToString("yyyy-MM-dd") + "' AND NUM_DOC > 0");
                    // Ordering by FechaEmision only orders the loaded table; the daily entries are
                    // built from the day keys, not from row order.
                    strComandoSQL.AppendLine("ORDER BY FechaEmision");

                    DataTable MetadatosTable = SqlHelper.ExecuteDatatable
                        (
                            strComandoSQL.ToString(), ConnectionString
                        );

                    // When no row falls in the range the list stays empty; when at least one does,
                    // every day gets two entries, even those with a count of 0.
                    if (MetadatosTable != null && MetadatosTable.Rows.Count > 0)
                    {
                        List<string> diasagregados = new List<string>();

                        // One yyyy-MM-dd key per calendar day from InitialDate to FinalDate
                        // inclusive: a three-day range gives three keys and later six entries. A
                        // FinalDate before InitialDate gives no keys and an empty list.
                        for (DateTime dia = InitialDate.Date; dia <= FinalDate.Date; dia = dia.AddDays(1))
                        {
                            string temporal = dia.ToString("yyyy-MM-dd");
                            if (!(diasagregados.Contains(temporal)))
                                diasagregados.Add(temporal);
                        }

                        CLS_SatCfdiDiarioInfo currentregistry;
                        for (int diascontados = 0; diascontados < diasagregados.Count; diascontados++)
                        {
                            // DataTable.Select filters the rows already loaded, not the database;
                            // each day is bounded by 00:00:00 and 23:59:59 of its key, and
                            // RFCEmisor must equal the company RFC.
                            DataRow[] emitidosrow = MetadatosTable.Select("RFCEmisor = '" + compania.Rfc + "' AND FechaEmision >= '" + diasagregados[diascontados] + " 00:00:00' AND FechaEmision <= '" + diasagregados[diascontados] + " 23:59:59'");
                            // MasQuinientos false, Estatus Existente and IdSolicitud 0 are set on
                            // every entry; only Fecha and Cantidad vary.
                            currentregistry = new CLS_SatCfdiDiarioInfo();
                            currentregistry.MasQuinientos = false;
                            // Fecha is parsed back from the day key with Convert.ToDateTime.
                            currentregistry.Fecha = Convert.ToDateTime(diasagregados[diascontados]);
                            currentregistry.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            currentregistry.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                            currentregistry.Cantidad = emitidosrow.Length;
                            currentregistry.IdSolicitud = 0;
                            diariolist.Add(currentregistry);

                        }

                        // The second pass repeats the days for received rows, so the list holds
                        // every Emitidos entry first and then every Recibidos entry, each in date
                        // order.
                        for (int diascontados = 0; diascontados < diasagregados.Count; diascontados++)
                        {
                            // A row whose emitter and receiver are both the company RFC is counted
                            // in both passes.
                            DataRow[] recibidosrow = MetadatosTable.Select("RfcReceptor = '" + compania.Rfc + "' AND FechaEmision >= '" + diasagregados[diascontados] + " 00:00:00' AND FechaEmision <= '" + diasagregados[diascontados] + " 23:59:59' ");
                            currentregistry = new CLS_SatCfdiDiarioInfo();
                            currentregistry.MasQuinientos = false;
                            currentregistry.Fecha = Convert.ToDateTime(diasagregados[diascontados]);
                            currentregistry.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            currentregistry.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                            currentregistry.Cantidad = recibidosrow.Length;
                            currentregistry.IdSolicitud = 0;
                            diariolist.Add(currentregistry);

                        }
                    }


                    return diariolist;
                }
                else
                    throw new Exception($"No encontré la tabla de encabezado del book [gMetadatosSAT].");
            }
            catch (Exception ex)
            {
                // The missing-table exception above is also rewrapped here with the
                // GetEntityObjectByRank prefix.
                throw new Exception($"GetEntityObjectByRank: {ex.Message}");
            }
        }

        /// <summary>
        /// Consulta los metadatos de la base de datos en el rago de fechas especificado
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <returns></returns>
        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                CLS_MAESTRA Maestra = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString
                };

                string MetadatosTableName = Maestra.GetHeaderTableName(BookName);

                // A missing table name throws rather than producing an empty result.
                if (string.IsNullOrWhiteSpace(MetadatosTableName))
                    throw new Exception("No se cargo el nombre del encabezado del book");

                StringBuilder sb = new StringBuilder();


                sb.AppendLine("SELECT * FROM " + MetadatosTableName + " WHERE NUM_DOC > 0 AND");
                // Unlike the day-based methods, these bounds keep the time of day in the sortable
                // "s" format.
                sb.AppendLine("FechaEmision >= '" + FechaInicial.ToString("s") + "' AND");
                // The end is FechaFinal plus one second, exclusive: a FechaFinal of 18:00:00
                // includes rows stamped within that second and excludes 18:00:01.
                sb.AppendLine("FechaEmision < '" + FechaFinal.AddSeconds(1).ToString("s") + "' AND");
                // Rows without Monto are left out, as are removed rows through NUM_DOC > 0 above.
                sb.AppendLine("Monto IS NOT NULL");

                DataTable dtResult = SqlHelper.ExecuteDatatable(sb.ToString(), ConnectionString);

                // No rows counts as an error: a null or empty result throws, so a caller never
                // receives an empty DataTable.
                if (dtResult == null || dtResult.Rows.Count <= 0)
                    throw new Exception("No se encontraron registros");

                return dtResult;
            }
            catch (Exception)
            {
                // Rethrown unchanged, including the two exceptions raised above.
                throw;
            }
        }

        #endregion
        #region Other Methods

        /// <summary>
        /// Metodo para validar los metadatos emitidos de los CFDI ya descargados. Los metadatos son el respaldo de datos Fírma, UUID, Certificado del SAT
        /// </summary>
        /// <param name="Fecha"></param>
        /// <param name="RFCEmisor"></param>
        /// <param name="Connection"></param>
        /// <returns>1 cuando la metadata de los CFDI emitidos ya se descargaron. 0 cuando no se han descargado</returns>
        public int ConteoMetadatosEmitidos(string Fecha, string RFCEmisor, string Connection)
        {
            try
            {
                // The passed Connection is used for both the table-name lookup and the query; the
                // instance state is not used.
                string MetadatosTableName = new CLS_MAESTRA() { ConnectionString = Connection }.GetHeaderTableName(BookName);
                // Fecha is parsed in the current culture; a string that cannot be parsed throws
                // and is wrapped below.
                DateTime Fechavalidar = Convert.ToDateTime(Fecha);
                // Single quotes in the RFC are doubled so it stays one SQL literal, and a null RFC
                // becomes an empty literal. In the custom format yyyy/MM/dd the / is replaced by
                // the current culture's date separator, so the text depends on culture.
                string Query = $" select * FROM {MetadatosTableName} where " +
                        $"NUM_DOC > 0 AND " +
                        $"{"RFCEmisor"}= '{RFCEmisor?.Replace("'", "''")}' and " +
                        $"{"FechaEmision"} >= '{Fechavalidar.ToString("yyyy/MM/dd")}' and " +
                        $"{"FechaEmision"} < '{Fechavalidar.AddDays(1).ToString("yyyy/MM/dd")}'";
                // The result is the number of live rows for that day, which can be more than 1;
                // the rows are fetched in full and only counted.
                return SqlHelper.ExecuteDatatable(Query, Connection).Rows.Count;
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Metodo para validar los metadatos recibidos de los CFDI ya descargados. Los metadatos son el respaldo de datos Fírma, UUID, Certificado del SAT
        /// </summary>
        /// <param name="Fecha"></param>
        /// <param name="RFCReceptor"></param>
        /// <param name="Connection"></param>
        /// <returns>1 cuando la metadata de los CFDI emitidos ya se descargaron. 0 cuando no se han descargado</returns>
        public int ConteoMetadatosRecibidos(string Fecha, string RFCReceptor, string Connection)
        {
            try
            {
                // Same parsing as in ConteoMetadatosEmitidos; a bad Fecha string throws and is
                // wrapped below.
                DateTime Fechavalidar = Convert.ToDateTime(Fecha);
                string MetadatosTableName = new CLS_MAESTRA() { ConnectionString = Connection }.GetHeaderTableName(BookName);
                // Same query shape as ConteoMetadatosEmitidos, matched on RfcReceptor instead of
                // RFCEmisor, with the same quote doubling and null handling.
                string Query = $" select * FROM {MetadatosTableName} where " +
                        $"NUM_DOC > 0 AND " +
                        $"{"RfcReceptor"}= '{RFCReceptor?.Replace("'", "''")}' and " +
                        $"{"FechaEmision"} >= '{Fechavalidar.ToString("yyyy/MM/dd")}' and " +
                        $"{"FechaEmision"} < '{Fechavalidar.AddDays(1).ToString("yyyy/MM/dd")}'";
                // Returns the count of live rows received on that day, not a 0 or 1 flag.
                return SqlHelper.ExecuteDatatable(Query, Connection).Rows.Count;
            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Metodo para Consultar La Cantidad de Emitidos por Fecha del Contribuyente y que se encuentra Vigente
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <param name="CompanyRFC"></param>
        /// <param name="Connection"></param>
        /// <returns></returns>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                // Queries the table gMaestrasat by that literal name, with no header-table lookup,
                // and groups live records by the date part of FechaFacturacionSAT, one result row
                // per day that has records. LEN(UUIDSAT) = 36 keeps only UUIDs in the 36-character
                // text form, and RFCs are compared with surrounding spaces trimmed on both sides.
                string sql = "select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) >= '{0}' and (Convert(date,FechaFacturacionSAT)) <'{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{2}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha";
                // The end bound is the day after FechaFinal, exclusive, so FechaFinal's whole day
                // is counted; a null CompanyRFC becomes an empty literal.
                return SqlHelper.ExecuteDatatable(string.Format(sql, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"), CompanyRFC?.Replace("'", "''")), Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }

        /// <summary>
        /// Metodo para Consultar La Cantidad de Recibidos por Fecha del Contribuyente y que se encuentra Vigente
        /// </summary>
        /// <param name="FechaInicial"></param>
        /// <param name="FechaFinal"></param>
        /// <param name="CompanyRFC"></param>
        /// <param name="Connection"></param>
        /// <returns></returns>
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                // Received means the company is the receiver but not also the emitter, so records
                // the company issued to itself are counted only by ConsultarEmitidosBD.
                string sql = "select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and (Convert(date,FechaFacturacionSAT)) >= '{0}' and (Convert(date,FechaFacturacionSAT)) <'{1}' and LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = ltrim(rtrim('{2}')) AND ltrim(rtrim(RFCEmisorSAT)) <> ltrim(rtrim('{2}')) group by (Convert(date,FechaFacturacionSAT)) order by fecha";
                // Unlike the emitted version, CompanyRFC is trimmed before its quotes are doubled,
                // and a null value throws NullReferenceException, which is wrapped below.
                return SqlHelper.ExecuteDatatable(string.Format(sql, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"), CompanyRFC.Trim().Replace("'", "''")), Connection);
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }
        #endregion
    }
}
