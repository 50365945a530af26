/*
 * Stores, reads and counts SAT invoice metadata records held in the header table of the book named
 * by BookName. The constructor settles the connection string and resolves that table name once.
 * Most reads then build SQL text with the table name and turn each result row into a
 * CLS_PHPMetadatos_Info through GetEntityObject(DataRow); some methods resolve the name again, on
 * this or a caller-given connection. Inserts and updates hand column/value lists to
 * Functions.InsertinBook and Functions.UpdateinBook. Delete makes NUM_DOC negative, which is why
 * the queries filter on NUM_DOC > 0. Daily counts come either from one range query split in memory
 * or from grouped queries on gMaestrasat.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using eBOOK = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects;
using eBookBAL = LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using Chk_Business = LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.EVRERA.GLOBAL;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using CLS_MAESTRA = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA;
using System.Data.SqlClient;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Acciones de datos de la clase CLS_PHPMetadatos
    /// </summary>
    public class CLS_PHPMetadatos_DAL
    {
        #region <-- Atributos -->
        /// <summary>
        /// Bound to this.ConnectionString in the constructor. The constructor,
        /// GetCountImportedMetadata and GetCanceled use it to resolve table names; the other
        /// methods build their own local instance with the same name.
        /// </summary>
        private CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Set once by the constructor and passed to every SqlHelper and Functions call that has no
        /// connection argument. Changing it later does not rebind MaestraDal or re-resolve
        /// HeaderTableName.
        /// </summary>
        public string ConnectionString { get; set; }
        /// <summary>
        /// Nombre de la tabla del Encabezado del Book
        /// </summary>
        public string HeaderTableName = string.Empty;
        /// <summary>
        /// Book key passed both to GetHeaderTableName and to InsertinBook/UpdateinBook, so reads
        /// and writes address the same book.
        /// </summary>
        public const string BookName = "gPHPMetadatosSAT";

        #endregion <-- Atributos -->

        #region <-- Constructor -->
        /// <summary>
        /// A null, empty or whitespace argument, such as " ", falls back to
        /// CONFIG.SystemConnectionString. The connection string has to be set before MaestraDal is
        /// built, because the table-name lookup on the next lines runs on it.
        /// </summary>
        public CLS_PHPMetadatos_DAL(string ConnectionString = "")
        {
            if( string.IsNullOrWhiteSpace( ConnectionString ) )
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
            }
            else
            {
                this.ConnectionString = ConnectionString;
            }
            MaestraDal = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
            HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }
        #endregion <-- Constructor -->

        #region <-- Metodos publicos -->

        /// <summary>
        /// Returns null when the header table name is empty or no row has NUM_DOC equal to Id. A
        /// record removed by Delete holds -Id, so looking it up by its original Id also gives null.
        /// Only the first row found is mapped.
        /// </summary>
        public CLS_PHPMetadatos_Info GetEntityObject(int Id)
        {
            if( !string.IsNullOrEmpty(HeaderTableName) )
            {
                string Query = string.Format( "SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id );
                DataTable tbl = SqlHelper.ExecuteDatatable( Query, ConnectionString );
                if( tbl != null && tbl.Rows.Count > 0 )
                {
                    return GetEntityObject( tbl.Rows[0] );
                }
            }
            return null;
        }

        /// <summary>
        /// Each column that is DBNull leaves the matching property at its default. Every column
        /// name read here must exist in the row, because the DataRow indexer throws for an unknown
        /// column.
        /// </summary>
        public CLS_PHPMetadatos_Info GetEntityObject(DataRow row)
        {
            if( row != null )
            {
                CLS_PHPMetadatos_Info MetadataObject = new CLS_PHPMetadatos_Info();

                if( row["NUM_DOC"] != DBNull.Value )
                    MetadataObject.Id = Convert.ToInt32(row["NUM_DOC"]);

                if( row["UUID"] != DBNull.Value )
                    MetadataObject.UUID = row["UUID"].ToString();

                if( row["RFCEmisor"] != DBNull.Value )
                    MetadataObject.RFCEmisor = row["RFCEmisor"].ToString();

                if( row["NombreEmisor"] != DBNull.Value )
                    MetadataObject.NombreEmisor = row["NombreEmisor"].ToString();

                if( row["RfcReceptor"] != DBNull.Value )
                    MetadataObject.RfcReceptor = row["RfcReceptor"].ToString();

                if( row["NombreReceptor"] != DBNull.Value )
                    MetadataObject.NombreReceptor = row["NombreReceptor"].ToString();

                if( row["RfcPac"] != DBNull.Value )
                    MetadataObject.RfcPac = row["RfcPac"].ToString();

                // The table column is FechaCertificacionSat while the property is
                // FechaCertificacion; Insert and Update write back to the same column name.
                if( row["FechaCertificacionSat"] != DBNull.Value )
                    MetadataObject.FechaCertificacion = Convert.ToDateTime(row["FechaCertificacionSat"]);

                if( row["FechaEmision"] != DBNull.Value )
                    MetadataObject.FechaEmision = Convert.ToDateTime(row["FechaEmision"]);

                if( row["Monto"] != DBNull.Value )
                    MetadataObject.Monto = row["Monto"].ToString();

                if( row["EfectoComprobante"] != DBNull.Value )
                    MetadataObject.EfectoComprobante = row["EfectoComprobante"].ToString();

                if( row["Estatus"] != DBNull.Value )
                    MetadataObject.Estatus = row["Estatus"].ToString();

                // The value goes through ToString before Convert.ToDateTime, so it is parsed as
                // text under the current thread culture.
                if( row["FechaCancelacion"] != DBNull.Value )
                    MetadataObject.FechaCancelacion = Convert.ToDateTime( row["FechaCancelacion"].ToString() );

                return MetadataObject;
            }
            else
            {
                throw new ArgumentNullException( "El Valor del registro especificado está vacio." );
            }
        }
#endregion <-- Metodos publicos -->

#region <-- Registro de SAT -->

        /// <summary>
        /// Inserta un registro en la tabla PHPMetadatos.
        /// </summary>
        /// <param name="PHPMetadatosInfo">Información para crear un registro.</param>
        public int Insert(CLS_PHPMetadatos_Info PHPMetadatosInfo)
        {
            // Returns the NUM_DOC that InsertinBook gives for the new record. It returns 0 without
            // touching the database when the info is null or the header table name is empty.
            try
            {
                if( PHPMetadatosInfo != null )
                {
                    // Column names must match the header table. The dates are written with
                    // DateTime.ToString, which follows the current culture; FechaCertificacionSat
                    // and FechaEmision are typed FECHA here and FechaCancelacion TEXT.
                    List<CLS_FieldValues> HeaderColumns = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues( "UUID", PHPMetadatosInfo.UUID, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "RFCEmisor", PHPMetadatosInfo.RFCEmisor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "NombreEmisor", PHPMetadatosInfo.NombreEmisor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "RfcReceptor", PHPMetadatosInfo.RfcReceptor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "NombreReceptor", PHPMetadatosInfo.NombreReceptor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "RfcPac", PHPMetadatosInfo.RfcPac, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "FechaCertificacionSat", PHPMetadatosInfo.FechaCertificacion.ToString(), ModEnums.FieldType.FECHA ),
                        new CLS_FieldValues( "FechaEmision", PHPMetadatosInfo.FechaEmision.ToString().Trim(), ModEnums.FieldType.FECHA ),
                        new CLS_FieldValues( "Monto", PHPMetadatosInfo.Monto, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "EfectoComprobante", PHPMetadatosInfo.EfectoComprobante, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "Estatus", PHPMetadatosInfo.Estatus, ModEnums.FieldType.TEXT ),
						new CLS_FieldValues( "FechaCancelacion", PHPMetadatosInfo.FechaCancelacion.ToString(), ModEnums.FieldType.TEXT ),
                    };

                    if( !string.IsNullOrEmpty(HeaderTableName) )
                    {
                        int NumDoc = Functions.InsertinBook( BookName, HeaderColumns, null, ConnectionString );
                        return NumDoc;
                    }
                }
            }
            catch( Exception exc )
            {
                // Any failure, including one inside InsertinBook, is rethrown as a plain Exception
                // that carries only the original message.
                throw new Exception( exc.Message );
            }
            return 0;
        }

        /// <summary>
        /// Actualiza un registro de la tabla PHPMetadatos.
        /// </summary>
        /// <param name="PHPMetadatosInfo">Información para actualizar el registro.</param>
        public int Update(CLS_PHPMetadatos_Info PHPMetadatosInfo)
        {
            // Sends the same columns as Insert to the record whose NUM_DOC is PHPMetadatosInfo.Id.
            // It returns UpdateinBook's result, or 0 when the info is null or the header table
            // name is empty.
            try
            {
                if( PHPMetadatosInfo != null )
                {
                    // Unlike Insert, FechaCertificacionSat is typed TEXT in this list; the other
                    // columns and types match Insert.
                    List<CLS_FieldValues> HeaderColumns = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues( "UUID", PHPMetadatosInfo.UUID, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "RFCEmisor", PHPMetadatosInfo.RFCEmisor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "NombreEmisor", PHPMetadatosInfo.NombreEmisor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "RfcReceptor", PHPMetadatosInfo.RfcReceptor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "NombreReceptor", PHPMetadatosInfo.NombreReceptor, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "RfcPac", PHPMetadatosInfo.RfcPac, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "FechaCertificacionSat", PHPMetadatosInfo.FechaCertificacion.ToString(), ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "FechaEmision", PHPMetadatosInfo.FechaEmision.ToString().Trim(), ModEnums.FieldType.FECHA ),
                        new CLS_FieldValues( "Monto", PHPMetadatosInfo.Monto, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "EfectoComprobante", PHPMetadatosInfo.EfectoComprobante, ModEnums.FieldType.TEXT ),
                        new CLS_FieldValues( "Estatus", PHPMetadatosInfo.Estatus, ModEnums.FieldType.TEXT ),
						new CLS_FieldValues( "FechaCancelacion", PHPMetadatosInfo.FechaCancelacion.ToString(), ModEnums.FieldType.TEXT ),
                    };

                    if( !string.IsNullOrEmpty(HeaderTableName) )
                    {
                        int result = Functions.UpdateinBook( BookName, HeaderColumns, null, PHPMetadatosInfo.Id, ConnectionString );
                        return result;
                    }
                }
            }
            catch( Exception exc )
            {
                throw new Exception( exc.Message );
            }
            return 0;
        }

        /// <summary>
        /// Elimina lógicamente un Metadato.
        /// </summary>
        /// <param name="Id">Id del registro</param>
        /// <returns>Valor entero >= 0 que identifica el número de registros afectados de no haber ningún registro afectado o un error, el valor de retorno será -1</returns>
        public int Delete(int Id)
        {
            // A logical delete that keeps the row and changes its key; for example NUM_DOC 42
            // becomes -42. The row then drops out of every query here that filters on NUM_DOC > 0.
            // Calling Delete with 42 again matches nothing. The integer returned is the
            // ExecuteNonQuery result converted with Convert.ToInt32.
            return Convert.ToInt32( SqlHelper.ExecuteNonQuery( String.Format( @"UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id ), ConnectionString ) );
        }


        /// <summary>
        /// Inserta registros de metadatos en una tabla temporar y despues los migra a la tabla definitiva 
        /// </summary>
        /// <param name="data">Tabla en memoria</param>
        /// <param name="SqlConnection">Conexión SQL</param>
        
        private bool BulkInserts(DataTable data, SqlConnection SqlConnection)
        {
            // The table name starts with '#', which SQL Server treats as a temporary table local
            // to the session. The CREATE and the bulk copy therefore both run on the same
            // SqlConnection passed in.
            try
            {
                string TableName = "#TEMP_METADATA";
                var strSqlCreateTable = new StringBuilder();
                strSqlCreateTable.Append( "CREATE TABLE[dbo].[" + TableName + "](" );
                strSqlCreateTable.Append( "UUID NVARCHAR(50)," );
                strSqlCreateTable.Append( "RFCEmisor NVARCHAR(50)," );
                strSqlCreateTable.Append( "NombreEmisor NVARCHAR(200)," );
                strSqlCreateTable.Append( "RfcReceptor NVARCHAR(50), " );
                strSqlCreateTable.Append( "NombreReceptor NVARCHAR(200)," );
                strSqlCreateTable.Append( "RfcPac NVARCHAR(50)," );
                strSqlCreateTable.Append( "FechaCertificacionSat DATETIME," );
                strSqlCreateTable.Append( "FechaEmision DATETIME," );
                strSqlCreateTable.Append( "Monto FLOAT," );
                strSqlCreateTable.Append( "EfectoComprobante NVARCHAR(50)," );
                strSqlCreateTable.Append( "Estatus NVARCHAR(50), " );
                strSqlCreateTable.Append( "FechaCancelacion DATETIME)" );

                //ejecuta Query
                SqlHelper.ExecuteDatatable( strSqlCreateTable.ToString(), SqlConnection );

                // Each mapping is by column name, so the DataTable must have columns with exactly
                // these twelve names. Its values must also convert to the temp table's types, for
                // example Monto to FLOAT and the three dates to DATETIME.
                using( SqlBulkCopy bulkCopy = new SqlBulkCopy( SqlConnection ) )
                {
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID","UUID"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RFCEmisor", "RFCEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreEmisor", "NombreEmisor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcReceptor", "RfcReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("NombreReceptor", "NombreReceptor"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("RfcPac", "RfcPac"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCertificacionSat", "FechaCertificacionSat"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaEmision", "FechaEmision"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Monto", "Monto"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("EfectoComprobante", "EfectoComprobante"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("Estatus", "Estatus"));
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("FechaCancelacion", "FechaCancelacion"));
                    // BulkCopyTimeout is in seconds, so 1000 allows about 16.7 minutes for
                    // WriteToServer.
                    bulkCopy.BulkCopyTimeout = 1000;
                    bulkCopy.DestinationTableName = TableName;
                    bulkCopy.WriteToServer( data );
                }

                return true;
            }
            catch( Exception ex )
            {
                throw new Exception( "BulkInserts: " + ex.Message );
            }
        }

        /// <summary>
        /// Obtiene la cantidad de registros de Metadatos por Fecha y por tipo de comprobante
        /// </summary>
        /// <param name="FechaInicial">Fecha inicial del filtro</param>
        /// <param name="FechaFinal">Fecha final del filtro</param>
        /// <param name="TipoComprobante"></param>
        /// <returns>Entero</returns>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante)
        {
            // Counts metadata UUIDs that also appear in the gMaestraSAT book, filtered by origin
            // and emission date. Errors, including a bad TipoComprobante, come back as an
            // Exception prefixed with the method name.
            try
            {
                CLS_MAESTRA MaestraDAL = new CLS_MAESTRA(  );
                MaestraDAL.ConnectionString = this.ConnectionString;
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                string BookMaestraSAT = MaestraDal.GetHeaderTableName("gMaestraSAT");
                // The join keeps a metadata row only if a master row has the same UUID. The
                // NUM_DOC > 0 checks in the ON clause leave out soft-deleted rows on both sides.
                string QueryString = "SELECT COUNT(M.UUID) AS REGISTROS FROM " + BookPHPMetadatos + " AS M INNER JOIN " + BookMaestraSAT + " AS MA ON M.UUID = MA.UUIDSAT AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 WHERE ";

                // 0 selects master rows with OrigenSAT 'Clientes' and 1 selects 'Proveedores'. Any
                // other value throws before a query is sent.
                switch( TipoComprobante )
                {
                    case 0://Emitidas
                        QueryString += "MA.OrigenSAT = 'Clientes' ";
                        break;
                    case 1://Recibidas
                        QueryString += "MA.OrigenSAT = 'Proveedores' ";
                        break;
                    default:
                        throw new Exception( "Tipo de comprobante no valido." );
                }
                // The dates go into the SQL text in the sortable "s" format, so the literal reads
                // the same whatever the thread culture and the server's date settings. With a
                // date-only FechaFinal, only rows at midnight that day are counted.
                QueryString += string.Format( "AND M.FechaEmision BETWEEN '{0}' AND '{1}'", FechaInicial.ToString("s"), FechaFinal.ToString("s") );
                
                // COUNT always returns exactly one row, so Rows[0] exists even when nothing
                // matches; the total is then 0.
                int Total = Convert.ToInt32(SqlHelper.ExecuteDatatable(QueryString,ConnectionString).Rows[0]["REGISTROS"]);
                return Total;
            }
            catch( Exception ex )
            {
                throw new Exception( "GetCountImportedMetadata: " + ex.Message );
            }
        }

        /// <summary>
        /// Obtiene lo metadatos canceladoss en SAT
        /// </summary>
        /// <param name="FechaInicial"> Fecha Inicial</param>
        /// <param name="FechaFinal">Fecha Final</param>
        /// <returns></returns>
        public DataTable GetCanceled(DateTime FechaInicial, DateTime FechaFinal)
        {
            // Resolves the table name again through the field MaestraDal on this.ConnectionString.
            // Errors are rethrown unchanged by the bare throw.
            try
            {
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                // Estatus = 0 selects the cancelled records. The range ends before the day after
                // FechaFinal, so the whole last day is included. Soft-deleted rows (negative
                // NUM_DOC) are left out.
                DataTable MetadataTable = SqlHelper.ExecuteDatatable("SELECT * FROM " + BookPHPMetadatos + " WHERE Estatus = 0 AND NUM_DOC > 0 AND FechaEmision >= '" + FechaInicial.ToString("yyyy-MM-dd") + "' AND FechaEmision < '" + FechaFinal.AddDays(1).ToString("yyyy-MM-dd") + "'", ConnectionString);
                return MetadataTable;
            }
            catch( Exception )
            {
                throw;
            }
        }

        /// <summary>
        /// Reads the DBPROJECTS row for projectID over the corporate connection and decrypts it
        /// with CLS_Project.GetEntityObjectDecrypt. It then builds a SQL connection string from the
        /// project's Ebook server, user, password and database. An unknown projectID leaves no row,
        /// so Rows[0] throws, and the error is rewrapped with the method name.
        /// </summary>
        public string getConnectionMinetraCorp(int projectID)
        {
            try
            {
                DataTable data = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID), CONFIG_CORP.DbMinetraConnectionString, 999);
                Chk_Business.CLS_Project clsProject = new Chk_Business.CLS_Project();
                CLS_ProjectInfo project = clsProject.GetEntityObjectDecrypt(data.Rows[0]);

                return SqlHelper.BuildSQLConnectionString(project.EbookServer, project.EbookUser, project.EbookPassword, project.EbookDatabase);
            }
            catch (Exception e)
            {
                throw new Exception("getConnectionMinetraCorp: " + e.Message);
            }
        }

#endregion

#region <-- Para procesos automaticos de SAT -->

        /// <summary>
        /// Obtiene la entidad de meta data con las fechas y builder conexion
        /// </summary>
        /// <param name="InitialDate"> fecha de inicio </param>
        /// <param name="FinalDate"> fecha final </param>
        /// <param name="builderconnection"> datos de conexion </param>
        /// <returns> lista de entidades metadatos</returns>
        public List<CLS_PHPMetadatos_Info> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, string builderconnection)
        {
            // Resolves the table and runs the query on the caller's builderconnection rather than
            // this.ConnectionString. A string such as the one from getConnectionMinetraCorp lets
            // it read a different database. An empty result gives an empty list, not null; an
            // unresolved table throws.
            try
            {
                List<CLS_PHPMetadatos_Info> gPHPMetadatosListInfo = new List<CLS_PHPMetadatos_Info>();
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = builderconnection };
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                if( !string.IsNullOrEmpty(BookPHPMetadatos) )
                {
                    // Placeholder {1} is used twice so both bounds apply to FechaEmision. Both
                    // bounds are formatted without a time, so a range from day D1 to day D2 reads
                    // from D1 00:00 up to, but not including, D2 plus one day. Rows whose Monto is
                    // null are left out.
                    string query = string.Format("SELECT * FROM {0} WHERE {1} >= '{2}' AND {1} < '{3}' AND NUM_DOC > 0 AND {4} is not null", BookPHPMetadatos, "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto");

                    DataTable tbl = SqlHelper.ExecuteDatatable(query, builderconnection);
                    if (tbl != null && tbl.Rows.Count > 0)
                    {
                        foreach (DataRow row in tbl.Rows)
                        {
                            gPHPMetadatosListInfo.Add( GetEntityObject( row ) );
                        }
                    }
                    return gPHPMetadatosListInfo;

                }
                throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Obtiene lo valores por fechas.
        /// </summary>
        /// <param name="InitialDate">Fecha inicial</param>
        /// <param name="FinalDate">Fecha final</param>
        /// <returns>Lista de entidades de metadatos</returns>
        public List<CLS_PHPMetadatos_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            // Same query and mapping as GetEntityObjectByRankandproject, but run on
            // this.ConnectionString.
            try
            {
                List<CLS_PHPMetadatos_Info> gPHPMetadatosListInfo = new List<CLS_PHPMetadatos_Info>();
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                // The guard tests the constructor's HeaderTableName, while the query below uses
                // BookPHPMetadatos. Both are looked up for BookName on this.ConnectionString.
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    string query = string.Format( "SELECT * FROM {0} WHERE {1} >= '{2}' AND {1} < '{3}' AND NUM_DOC > 0 AND {4} is not null", BookPHPMetadatos, "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto");

                    DataTable tbl = SqlHelper.ExecuteDatatable(query, ConnectionString);
                    if (tbl != null && tbl.Rows.Count > 0)
                    {
                        foreach (DataRow row in tbl.Rows)
                        {
                            gPHPMetadatosListInfo.Add(GetEntityObject(row));
                        }
                    }
                    return gPHPMetadatosListInfo;

                }
                throw new Exception(String.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch( Exception ex )
            {
                throw new Exception(String.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Builds per-day counts of invoices emitted by and received by the company whose RFC comes
        /// from CLS_CompaniaBAL. It loads every non-deleted row in the range once and splits it per
        /// day in memory with DataTable.Select. If the range has no rows at all, the list comes
        /// back empty rather than holding zero counts.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                List<CLS_SatCfdiDiarioInfo> cfdiDiarioList = new List<CLS_SatCfdiDiarioInfo>();
                eBookBAL.CLS_CompaniaBAL companiaBAL = new eBookBAL.CLS_CompaniaBAL() { ConnectionString = this.ConnectionString };
                eBOOK.DefaultBooks.CLS_CompaniaInfo Compania = companiaBAL.GetCompaniaInfo();
                if( !string.IsNullOrEmpty(BookPHPMetadatos) )
                {
                    StringBuilder query = new StringBuilder();
                    // Both bounds are dates without a time, and "<" the day after FinalDate keeps
                    // every row of that day for the daily Select below.
                    query.AppendLine("SELECT * FROM " + BookPHPMetadatos + " WHERE FechaEmision >= '" + InitialDate.ToString("yyyy-MM-dd") + "'");
                    query.AppendLine("AND FechaEmision < '" + FinalDate.AddDays(1).ToString("yyyy-MM-dd") + "' AND NUM_DOC > 0");
                    query.AppendLine("ORDER BY FechaEmision");

                    DataTable Starttbl = SqlHelper.ExecuteDatatable(query.ToString(), ConnectionString);
                    if( Starttbl != null && Starttbl.Rows.Count > 0 )
                    {
                        List<string> dateList = new List<string>();
                        // Makes one "yyyy-MM-dd" string per calendar day, counting both ends. For
                        // a three-day range it holds three strings, which gives six list entries.
                        // If FinalDate falls before InitialDate the list is empty and so is the
                        // result.
                        for( DateTime day = InitialDate.Date; day <= FinalDate.Date; day = day.AddDays(1) )
                        {
                            var date = day.ToString("yyyy-MM-dd");
                            if( !dateList.Contains( date ) )
                            {
                                dateList.Add( date );
                            }
                        }
                        for( int i = 0; i < dateList.Count; i++ )
                        {
                            // Days with no rows still get an entry with Cantidad 0. The upper
                            // bound 23:59:59 is inclusive, so a time with fractional seconds after
                            // that moment is not counted for the day.
                            DataRow[] filastblEmitidos = Starttbl.Select("RFCEmisor = '" + Compania.Rfc + "' AND FechaEmision >= '" + dateList[i] + " 00:00:00' AND FechaEmision <= '" + dateList[i] + " 23:59:59'");
                            // MasQuinientos, Estatus and IdSolicitud take the same fixed values in
                            // every entry. Only Fecha, TipoComprobante and Cantidad vary.
                            CLS_SatCfdiDiarioInfo Emisor = new CLS_SatCfdiDiarioInfo
                            {
                                MasQuinientos = false,
                                Fecha = Convert.ToDateTime( dateList[i] ),
                                Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente,
                                TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos,
                                Cantidad = filastblEmitidos.Length,
                                IdSolicitud = 0,
                            };
                            cfdiDiarioList.Add( Emisor );
                        }
                        // Received entries are appended after all emitted entries, so the list
                        // holds the N Emitidos days in date order followed by the N Recibidos
                        // days.
                        for( int i = 0; i < dateList.Count; i++ )
                        {
                            // An invoice whose emitter and receiver are both the company RFC
                            // matches both filters, so it is counted in both halves.
                            DataRow[] filastblRecibidos = Starttbl.Select("RfcReceptor = '" + Compania.Rfc + "' AND FechaEmision >= '" + dateList[i] + " 00:00:00' AND FechaEmision <= '" + dateList[i] + " 23:59:59' ");
                            CLS_SatCfdiDiarioInfo recibos = new CLS_SatCfdiDiarioInfo
                            {
                                MasQuinientos = false,
                                Fecha = Convert.ToDateTime(dateList[i]),
                                Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente,
                                TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos,
                                Cantidad = filastblRecibidos.Length,
                                IdSolicitud = 0,
                            };
                            cfdiDiarioList.Add( recibos );
                        }
                    }
                return cfdiDiarioList;
                }
                throw new Exception( "No encontré la tabla de encabezado del book [gPHPMetadatosSAT]." );
            }
            catch( Exception ex )
            {
                throw new Exception(String.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }
#endregion

        /// <summary>
        /// Unlike the other range methods, this keeps the time of day: bounds use the "s" format
        /// and the end is FechaFinal plus one second, exclusive. With FechaFinal at 18:30:00, rows
        /// through 18:30:00.999 are included. A date-only FechaFinal covers only the first second
        /// of that day.
        /// </summary>
        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = this.ConnectionString };
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                //validamos nombre de tabla valido 
                if(string.IsNullOrWhiteSpace(BookPHPMetadatos))
                {
                    throw new Exception("No se cargo el nombre del encabezado del book");
                }
                StringBuilder query = new StringBuilder();
                query.AppendLine("SELECT * FROM "+BookPHPMetadatos+" WHERE NUM_DOC > 0 AND");
                query.AppendLine("FechaEmision >= '"+ FechaInicial.ToString("s")+"' AND");
                query.AppendLine("FechaEmision < '"+FechaFinal.AddSeconds(1).ToString("s")+"' AND");
                query.AppendLine("Monto IS NOT NULL");//OBTIENE: Monto visible
                DataTable tbl = SqlHelper.ExecuteDatatable(query.ToString(),this.ConnectionString);
                //validamos si se obtuvieron registros 
                if( tbl == null || tbl.Rows.Count <= 0 )
                {
                    throw new Exception("No se encontraron registros");
                }
                return tbl;
            }
            catch( Exception )
            {
                throw;
            }
        } 
        #region
        /// <summary>
        /// Obtiene la cantidad de comprobantes existentes en BD
        /// </summary>
        /// <param name="Fecha"> Fecha</param>
        /// <param name="RFCEmisor"> RFc Emisor</param>
        /// <param name="Connection"> conexion a base de datos </param>
        /// <returns>La cantidad de comprobantes en Metadatos</returns>
        public int ConteoMetadatosEmitidos(string Fecha, string RFCEmisor, string Connection)
        {
            // Counts non-deleted rows for one calendar day of Fecha that have the given emitter
            // RFC. It loads the rows and counts them in memory.
            try
            {
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = Connection };
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                DateTime EmitDateTime = Convert.ToDateTime(Fecha);  
                // Single quotes in the RFC are doubled so it stays one SQL literal. A null RFC
                // becomes an empty string, so the filter then matches RFCEmisor = ''. In the
                // "yyyy/MM/dd" format, '/' is replaced by the current culture's date separator.
                string queryMetadatos = String.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'", BookPHPMetadatos, "RFCEmisor", "FechaEmision", RFCEmisor?.Replace("'", "''"), EmitDateTime.ToString("yyyy/MM/dd"), EmitDateTime.AddDays(1).ToString("yyyy/MM/dd"));
                return SqlHelper.ExecuteDatatable(queryMetadatos,Connection).Rows.Count;
            }
            catch (Exception e)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + e.Message);
            }
        }


        /// <summary>
        /// Obtiene la cantidad de comprobantes existentes en BD
        /// </summary>
        /// <param name="Fecha"> Fecha</param>
        /// <param name="RFCReceptor">RFC Receptor</param>
        /// <param name="Connection"> conexion a base de datos</param>
        /// <returns>La cantidad de comprobantes en Metadatos</returns>
        public int ConteoMetadatosRecibidos(string Fecha, string RFCReceptor, string Connection)
        {
            try
            {
                // Fecha is parsed with Convert.ToDateTime under the current culture, so the text
                // must be in a form that culture reads.
                DateTime EmitDateTime = Convert.ToDateTime(Fecha);
                CLS_MAESTRA MaestraDal = new CLS_MAESTRA { ConnectionString = Connection };
                string BookPHPMetadatos = MaestraDal.GetHeaderTableName(BookName);
                // Same one-day window and quote doubling as ConteoMetadatosEmitidos, but matched
                // on RfcReceptor.
                string queryMetadatos = String.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' and {2} >= '{4}' and {2} < '{5}'", BookPHPMetadatos, "RfcReceptor", "FechaEmision", RFCReceptor?.Replace("'", "''"), EmitDateTime.ToString("yyyy/MM/dd"), EmitDateTime.AddDays(1).ToString("yyyy/MM/dd"));

                return SqlHelper.ExecuteDatatable(queryMetadatos, Connection).Rows.Count;
            }
            catch (Exception e)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + e.Message);
            }
        }
        /// <summary>
        /// Consulta de cuantos cfdis existen en la tabla maestra, por dia y por cliente
        /// </summary>
        /// <param name="FechaInicial">Fecha inicial</param>
        /// <param name="FechaFinal">Fecha final</param>
        /// <param name="CompanyRFC">RFC del cliente</param>
        /// <param name="Connection">Conexion a base de datos</param>
        /// <returns>DataTable de todos los resultados</returns>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            // Reads the gMaestrasat table by its fixed name instead of a resolved header name. It
            // returns one row per day, with Fecha and cantidad, for the days that have a
            // non-deleted invoice emitted by CompanyRFC; days with none are absent.
            try
            {
                string Query = "select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and ";
                        Query += "(Convert(date,FechaFacturacionSAT)) >= '{0}' and (Convert(date,FechaFacturacionSAT)) <'{1}' and ";
                        // LEN(UUIDSAT) = 36 counts only rows whose UUID has full hyphenated
                        // length. Both sides of the RFC comparison are trimmed, so stored padding
                        // does not stop a match.
                        Query += "LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{2}')) ";
                        Query += "group by (Convert(date,FechaFacturacionSAT)) ";
                        Query += "order by fecha";
                return SqlHelper.ExecuteDatatable(string.Format(Query, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"), CompanyRFC?.Replace("'", "''")), Connection);
            }
            catch (Exception e)
            {
                throw new Exception("ConsultarEmitidosBD: " + e.Message);
            }
        }
        /// <summary>
        /// Consulta de cuantos cfdis existen en la tabla maestra, por dia y por cliente
        /// </summary>
        /// <param name="FechaInicial">Fecha inicial</param>
        /// <param name="FechaFinal">Fecha final</param>
        /// <param name="CompanyRFC">RFC del cliente</param>
        /// <param name="Connection">Conexion a base de datos</param>
        /// <returns>DataTable de todos los resultados</returns>
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            // Same daily grouping as ConsultarEmitidosBD, but for invoices received by CompanyRFC.
            try
            {
                string Query = "select Convert(date,FechaFacturacionSAT) as Fecha, count(num_doc) as cantidad from gMaestrasat where NUM_DOC>0 and ";
                Query += "(Convert(date,FechaFacturacionSAT)) >= '{0}' and (Convert(date,FechaFacturacionSAT)) <'{1}' and ";
                Query += "LEN(UUIDSAT) = 36 AND ltrim(rtrim(RFCReceptorSAT)) = ltrim(rtrim('{2}')) ";
                // Invoices the company issued to itself are excluded here, whereas
                // GetEntityObjectByRank counts them as received.
                Query += "AND ltrim(rtrim(RFCEmisorSAT)) <> ltrim(rtrim('{2}')) ";
                Query += "group by (Convert(date,FechaFacturacionSAT)) ";
                Query += "order by fecha";
                // CompanyRFC is trimmed without a null check, so a null RFC throws here and is
                // rewrapped. ConsultarEmitidosBD instead uses ?. and matches an empty RFC.
                return SqlHelper.ExecuteDatatable(string.Format(Query, FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"), CompanyRFC.Trim().Replace("'", "''")), Connection);
            }
            catch (Exception e)
            {
                throw new Exception("ConsultarEmitidosBD: " + e.Message);
            }
        }
        #endregion
    }
}
