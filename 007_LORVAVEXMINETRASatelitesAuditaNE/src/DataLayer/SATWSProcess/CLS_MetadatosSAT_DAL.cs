/*
 * Reads, writes and counts rows of the gMetadatosSAT book, by Id, by date range, by issuer and by
 * receiver. The constructor settles a connection string and asks CLS_MAESTRA for the physical
 * header table behind the book. Most methods then build SQL text against that table, run it
 * through SqlHelper and map each row into CLS_MetadatoSAT_Info with GetEntityObject(DataRow).
 * Inserts and updates go through the eBOOK Functions helpers by book name rather than by table
 * name. Deletion is logical: it negates NUM_DOC, and every query on the book except the lookup by
 * Id keeps only rows with NUM_DOC > 0. Several methods take their own connection string or look
 * the table name up again instead of using the instance state.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.EVRERA.GLOBAL;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    /// <summary>
    /// Data access for the book named by BookName. An instance is bound at construction to one
    /// connection string and the header table name resolved through it, and the parameterless
    /// queries use that pair.
    /// </summary>
    public class CLS_MetadatosSAT_DAL
    {
        /// <summary>
        /// Lookup helper created in the constructor with the same connection string; it resolves
        /// book names to table names, and GetCountImportedMetadata and GetCanceled also use it for
        /// their lookups.
        /// </summary>
        CLS_MAESTRA MaestraDal;

        public string ConnectionString { get; set; }
        /// <summary>
        /// Set once in the constructor. Methods that test it return null or 0, or throw, when the
        /// lookup gave an empty name, so an instance on a database without this book does not query
        /// anything.
        /// </summary>
        public string HeaderTableName = String.Empty;
        /// <summary>
        /// Logical book name handed to CLS_MAESTRA and to the eBOOK insert and update helpers; the
        /// physical table name comes from it.
        /// </summary>
        public const String BookName = "gMetadatosSAT";

        public CLS_MetadatosSAT_DAL(String ConnectionString = "")
        {
            // A null, empty or whitespace argument falls back to CONFIG.SystemConnectionString, so
            // the default constructor targets the system database.
            if (String.IsNullOrWhiteSpace(ConnectionString)) this.ConnectionString = CONFIG.SystemConnectionString;
            else this.ConnectionString = ConnectionString;

            this.MaestraDal = new CLS_MAESTRA()
            {
                ConnectionString = this.ConnectionString
            };

            // Must run after MaestraDal has received the connection string, or the lookup would go
            // to the wrong database; if it throws, the constructor throws too.
            HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }
        
        /// <summary>
        /// Gets one record by NUM_DOC and maps only the first row returned. It does not filter on
        /// NUM_DOC &gt; 0, so after Delete(42) the row is found by GetEntityObject(-42) and no
        /// longer by GetEntityObject(42). It returns null when the table name is empty or no row
        /// matches.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(int Id)
        {
            //Comprobar que no venga vacío de la tabla gMetadatosSAT encabezado.
            if (!String.IsNullOrEmpty(HeaderTableName))
            {
                //Generar la instrucción 
                string sSQL = String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id);
                //Buscar el registro en nuestra base de datos
                DataTable tableMetadatosSAT = SqlHelper.ExecuteDatatable(sSQL, ConnectionString);
                //Verificar que hayan registros
                if (tableMetadatosSAT != null && tableMetadatosSAT.Rows.Count > 0) return GetEntityObject(tableMetadatosSAT.Rows[0]);
                
            }
            // Reached when the table name is empty or the query gave no rows; callers must handle
            // null.
            return null;
        }

        /// <summary>
        /// Copies the columns of one row into a new entity. The row must carry every column read
        /// here, because indexing a missing column throws; a DBNull column leaves that property at
        /// its default. NUM_DOC becomes Id, Monto stays text, and the three date columns are
        /// converted to DateTime. A null row throws instead of returning null.
        /// </summary>
        public CLS_MetadatoSAT_Info GetEntityObject(DataRow row)
        {
            //Verificar que el row pasado como parámetro no sea nulo
            if (row != null)
            {
                //Declarar el objeto que se puede ocupar.
                CLS_MetadatoSAT_Info info = new CLS_MetadatoSAT_Info();
                // LLenar el entity object con las columnas de la fila.
                if (row["NUM_DOC"] != DBNull.Value) info.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["UUID"] != DBNull.Value) info.UUID = row["UUID"].ToString();
                if (row["RFCEmisor"] != DBNull.Value) info.RFCEmisor = row["RFCEmisor"].ToString();
                if (row["NombreEmisor"] != DBNull.Value) info.NombreEmisor = row["NombreEmisor"].ToString();
                if (row["RfcReceptor"] != DBNull.Value) info.RfcReceptor = row["RfcReceptor"].ToString();
                if (row["NombreReceptor"] != DBNull.Value) info.NombreReceptor = row["NombreReceptor"].ToString();
                if (row["RfcPac"] != DBNull.Value) info.RfcPac = row["RfcPac"].ToString();
                // The column FechaCertificacionSat maps to the property FechaCertificacion; the
                // names differ, so keep both in step when renaming.
                if (row["FechaCertificacionSat"] != DBNull.Value) info.FechaCertificacion = Convert.ToDateTime(row["FechaCertificacionSat"]);
                if (row["FechaEmision"] != DBNull.Value) info.FechaEmision = Convert.ToDateTime(row["FechaEmision"]);
                if (row["Monto"] != DBNull.Value) info.Monto = row["Monto"].ToString();
                if (row["EfectoComprobante"] != DBNull.Value) info.EfectoComprobante = row["EfectoComprobante"].ToString();
                if (row["Estatus"] != DBNull.Value) info.Estatus = row["Estatus"].ToString();
                // FechaCancelacion is parsed from its string form rather than converted directly,
                // so a maintainer changing the column type should check this line.
                if (row["FechaCancelacion"] != DBNull.Value) info.FechaCancelacion = Convert.ToDateTime(row["FechaCancelacion"].ToString());
                //Retornar el objeto
                return info;
            }
            else
            {
                //Lanzar una excepción de que el dato no existe.
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
            }
        }
        
        /// <summary>
        /// Adds a record through InsertinBook using the book name, and returns whatever that helper
        /// returns. NUM_DOC is not among the fields, so the value is not taken from the entity. It
        /// returns 0 without touching the database when MetadatoSAT is null or the header table
        /// name is empty.
        /// </summary>
        public int Insert(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            try
            {
                if (MetadatoSAT != null)
                {
                    //Arreglos para guardado
                    //Arreglo con campos normales
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues("UUID", MetadatoSAT.UUID),
                        new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor),
                        new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor),
                        new CLS_FieldValues("RfcReceptor", MetadatoSAT.RfcReceptor),
                        new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor),
                        new CLS_FieldValues("RfcPac", MetadatoSAT.RfcPac),
                        new CLS_FieldValues("FechaCertificacionSat", MetadatoSAT.FechaCertificacion.ToString(), ModEnums.FieldType.DateTime),
                        new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), ModEnums.FieldType.DateTime),
                        new CLS_FieldValues("Monto", MetadatoSAT.Monto),
                        new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante),
                        new CLS_FieldValues("Estatus", MetadatoSAT.Estatus),
                        new CLS_FieldValues("FechaCancelacion", MetadatoSAT.FechaCancelacion.ToString())
                    };
                    

                    //comprobar que se haya cargado el nombre del libro y los campos
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        //Insertar los datos.
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, FieldValues, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                // Rewraps any failure, including one from InsertinBook, in a plain Exception that
                // carries only the message, so the original type and stack trace do not reach the
                // caller.
                throw new Exception(ex.Message);
            }
            // Null entity or empty table name: nothing is written and 0 comes back, the same value
            // the caller sees for a no-op.
            return 0;
        }
        
        /// <summary>
        /// Overwrites the record whose NUM_DOC equals MetadatoSAT.Id through UpdateinBook, sending
        /// the same twelve columns as Insert. It returns the helper's result, or 0 when the entity
        /// is null or the table name is empty. Every column is sent, so unset properties are
        /// written as their default string forms.
        /// </summary>
        public int Update(CLS_MetadatoSAT_Info MetadatoSAT)
        {
            try
            {
                if (MetadatoSAT != null)
                {   //Arreglo con campos normales
                    // Dates are sent as the text of DateTime.ToString, so the format follows the
                    // current culture at the moment of the call.
                    List<CLS_FieldValues> FieldValues = new List<CLS_FieldValues>()
                    {
                        new CLS_FieldValues("UUID", MetadatoSAT.UUID),
                        new CLS_FieldValues("RFCEmisor", MetadatoSAT.RFCEmisor),
                        new CLS_FieldValues("NombreEmisor", MetadatoSAT.NombreEmisor),
                        new CLS_FieldValues("RfcReceptor", MetadatoSAT.RfcReceptor),
                        new CLS_FieldValues("NombreReceptor", MetadatoSAT.NombreReceptor),
                        new CLS_FieldValues("RfcPac", MetadatoSAT.RfcPac),
                        new CLS_FieldValues("FechaCertificacionSat", MetadatoSAT.FechaCertificacion.ToString()),
                        new CLS_FieldValues("FechaEmision", MetadatoSAT.FechaEmision.ToString().Trim(), ModEnums.FieldType.DateTime),
                        new CLS_FieldValues("Monto", MetadatoSAT.Monto),
                        new CLS_FieldValues("EfectoComprobante", MetadatoSAT.EfectoComprobante),
                        new CLS_FieldValues("Estatus", MetadatoSAT.Estatus),
                        new CLS_FieldValues("FechaCancelacion",MetadatoSAT.FechaCancelacion.ToString())
                    };

                    //Verificar que no haya venido vacío el nombre de la tabla y que venga los registros.
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        //Guardar el Update
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, FieldValues, null, MetadatoSAT.Id, ConnectionString);
                    }
                }

            }
            catch (Exception ex)
            {
                // Same rewrap as Insert: only the message survives.
                throw new Exception(ex.Message);

            }
            // Null entity or empty header table name: no update is attempted.
            return 0;
        }

        // Función de borrado lógico
        public int Delete(int Id)
        {
            // Logical delete. NUM_DOC is multiplied by -1, so 42 becomes -42 and drops out of
            // every query that keeps NUM_DOC > 0. A second Delete(42) matches nothing, because the
            // row now holds -42. The method returns whatever SqlHelper.ExecuteNonQuery reports for
            // the batch, and 0 without a query when the table name is empty.
            if (String.IsNullOrEmpty(HeaderTableName))
                return 0;
            //Ejecutar el Delete en la columna
            String sSQL = String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id);
            //Ejecutando delete lógico y obtener número de registros cambiados
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(sSQL, ConnectionString));
        }

        // Llenar registro temporal
        private Boolean BulkInserts(DataTable data, SqlConnection SqlConnection)
        {
            // Creates the session-local table #TEMP_METADATA on the given connection and
            // bulk-copies data into it. A # table lives only as long as that connection's session,
            // so the caller must keep the same SqlConnection open for any statement that reads it.
            // A second call on the same session hits CREATE TABLE on an existing name and throws.
            try
            {
                //Nombre de la tabla temporal
                string tmpTable = "#TEMP_METADATA";
                //Construir la tabla de reconocimiento de inserción masiva
                StringBuilder querytable = new StringBuilder();
                // Column list of the staging table; each name must match a destination name in the
                // mappings below, and data must be convertible to these SQL types, for example
                // Monto to FLOAT.
                querytable.Append("CREATE TABLE[dbo].[" + tmpTable + "](");
                querytable.Append("UUID NVARCHAR(50),");
                querytable.Append("RFCEmisor NVARCHAR(50),");
                querytable.Append("NombreEmisor NVARCHAR(200),");
                querytable.Append("RfcReceptor NVARCHAR(50), ");
                querytable.Append("NombreReceptor NVARCHAR(200),");
                querytable.Append("RfcPac NVARCHAR(50),");
                querytable.Append("FechaCertificacionSat DATETIME,");
                querytable.Append("FechaEmision DATETIME,");
                querytable.Append("Monto FLOAT,");
                querytable.Append("EfectoComprobante NVARCHAR(50),");
                querytable.Append("Estatus NVARCHAR(50), ");
                querytable.Append("FechaCancelacion DATETIME)");
                //Ejecutar la creación de esta tabla auxiliar.
                SqlHelper.ExecuteDatatable(querytable.ToString(), SqlConnection);
                //Crear el objeto para hacer el Bulkcopy
                using (SqlBulkCopy bulkCopy = new SqlBulkCopy(SqlConnection))
                {
                    // La tabla en la BD tiene una columna AutoNum que se llama NUM_DOC
                    // Le pido que no haga Mapping con dicha columna, y el motor la llena
                    // automáticamente almacenando los ID generados.
                    bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("UUID", "UUID"));
                    // Mappings go by name, so the source DataTable must have columns spelled
                    // exactly as in the first argument of each mapping. A source column that is
                    // not mapped is ignored, and a mapped name it lacks makes WriteToServer fail.
                    // The timeout set below is in seconds.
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
                    //Determinar los tiempos de espera para la carga
                    bulkCopy.BulkCopyTimeout = 1000;
                    //Destinar la tabla de resultados
                    bulkCopy.DestinationTableName = tmpTable;
                    //hacer la copia masiva
                    bulkCopy.WriteToServer(data);
                }
                //retornar el valor de éxito
                return true;
            }
            catch (Exception ex)
            {
                // Success returns true; every failure surfaces as an exception prefixed
                // "BulkInserts:", so the method never returns false.
                throw new Exception(string.Format("BulkInserts: {0}", ex.Message));
            }
        }



        /// <summary>
        /// Counts book rows whose UUID matches UUIDSAT in the gMaestraSAT table, with both sides
        /// not deleted, filtered by origin and by the emission date. TipoComprobante 0 selects
        /// OrigenSAT 'Clientes', 1 selects 'Proveedores', and any other value throws before a query
        /// runs. The bounds use the "s" format with BETWEEN, which includes both ends: a FechaFinal
        /// at midnight drops rows later that same day.
        /// </summary>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante)
        {
            //Intentar ejecutar
            try
            {
                // Creando una instancia de maestra BLL
                CLS_MAESTRA maestraDal = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString,
                };

                //Obtener las tablas con la clase MaestraBLL
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
                // Both table names come from the instance field MaestraDal, so the lookup goes to
                // the connection given at construction.
                string MaestraSATTableName = MaestraDal.GetHeaderTableName("gMaestraSAT");

                //Preparar las instrucciones
                string strSql = "SELECT COUNT(M.UUID) AS REGISTROS FROM " + HeaderTableName + " AS M INNER JOIN " + MaestraSATTableName + " AS MA ON " +
                    "M.UUID = MA.UUIDSAT AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 " +
                    "WHERE ";
                //Ahora validando DISTINGUIENDO ENTRE GASTOS Y VENTAS
                switch (TipoComprobante)
                {
                    //Verificar los emitidos a clientes
                    case 0: strSql += "MA.OrigenSAT = 'Clientes' "; break;
                    //Verificar los recibidos de proveedores
                    case 1: strSql += "MA.OrigenSAT = 'Proveedores' "; break;
                    //Lanzar excepción
                    default: throw new Exception("Tipo de comprobante no valido.");
                }
                //Finalizar la sentencia cuando obtenemos los metadatos necesarios.
                strSql += string.Format("AND M.FechaEmision BETWEEN '{0}' AND '{1}'", FechaInicial.ToString("s"), FechaFinal.ToString("s"));
                //Obtener tabla de resultados
                DataTable table = SqlHelper.ExecuteDatatable(strSql, ConnectionString);
                //Obtener el número de registros encontrados.
                return Convert.ToInt32(table.Rows[0]["REGISTROS"]);
            }
            catch (Exception ex)
            {
                // Every failure, including the invalid TipoComprobante, comes back prefixed
                // "GetCountImportedMetadata:" with only the message kept.
                throw new Exception("GetCountImportedMetadata: " + ex.Message);
            }
        }

        /**
         * Obtener lista de metadatos cancelados.
         */
        public DataTable GetCanceled(DateTime FechaInicial, DateTime FechaFinal)
        {
            //Intentar obtener los resultados de la consulta
            try
            {
                //Determinar el nombre de la tabla del libro
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
                //Generar la instrucción para buscar aquellos que tienen Estatus = 0 y dentro del rango de fechas proporcionadas.
                string SQL = "SELECT * FROM " + HeaderTableName + " WHERE Estatus = 0 AND NUM_DOC > 0 AND FechaEmision >= '" + FechaInicial.ToString("yyyy-MM-dd") + "' AND FechaEmision < '" + FechaFinal.AddDays(1).ToString("yyyy-MM-dd") + "'";
                //Obtener la respuesta de la plicación de la base de datos.
                return SqlHelper.ExecuteDatatable(SQL, ConnectionString);
            }
            catch (Exception)
            {
                // A bare throw keeps the original exception and stack. GetCanceled returns the raw
                // table of rows with Estatus = 0 whose FechaEmision lies on any day from
                // FechaInicial through FechaFinal. The upper bound is midnight after FechaFinal
                // with <, and times of day in the arguments are dropped by the "yyyy-MM-dd"
                // format.
                throw;
            }


        }

        /// <summary>
        /// Builds a SQL connection string for a project. It reads the DBPROJECTS row for projectID
        /// from the corporate database and has CLS_Project.GetEntityObjectDecrypt turn it into a
        /// CLS_ProjectInfo. The server, user, password and database come from its Ebook properties.
        /// An unknown projectID leaves the table empty, so Rows[0] throws, and that surfaces with
        /// the "getConnectionMinetraCorp:" prefix.
        /// </summary>
        public String getConnectionMinetraCorp(Int32 projectID) {
            try {
                var cmd = string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID);
                var table = SqlHelper.ExecuteDatatable(cmd, CONFIG_CORP.DbMinetraConnectionString, 999);

                CLS_Project bl = new CLS_Project();
                CLS_ProjectInfo projectInfo = bl.GetEntityObjectDecrypt(table.Rows[0]);
                return SqlHelper.BuildSQLConnectionString(projectInfo.EbookServer, projectInfo.EbookUser, projectInfo.EbookPassword, projectInfo.EbookDatabase);
            }
            catch (Exception ex) {
                throw new Exception("getConnectionMinetraCorp: " + ex.Message);
            }
        }

        /// <summary>
        /// Loads and maps every live row whose FechaEmision falls on a day from InitialDate through
        /// FinalDate and whose Monto is not null. It ignores the instance connection: both the
        /// table-name lookup and the query use builderconnection, for example one returned by
        /// getConnectionMinetraCorp. No matching rows gives an empty list, not null.
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankandproject(DateTime InitialDate, DateTime FinalDate, String builderconnection)
        {
            try
            {
                List<CLS_MetadatoSAT_Info> list = new List<CLS_MetadatoSAT_Info>();

                CLS_MAESTRA maestraDal = new CLS_MAESTRA()
                {
                    ConnectionString = builderconnection,
                };
                // The table name is resolved on the target database, since the same book can have
                // a different physical name there.
                string HeaderTableName = maestraDal.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    //02/02/2016 - Se necesita comparar la fecha de AAAA-MM-DD e ignorar Horas, Minutos y segundos.
                    string SQL = string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<'{3}' AND NUM_DOC>0 AND {4} is not null", HeaderTableName, "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto");
                    // The query runs on builderconnection as well, not on ConnectionString.
                    DataTable table = SqlHelper.ExecuteDatatable(SQL, builderconnection);
                    if (table != null && table.Rows.Count > 0)
                    {
                        foreach (DataRow row in table.Rows)
                            list.Add(GetEntityObject(row));
                    }

                    return list;
                }

                // Raised when the book has no header table on the target database; the catch below
                // adds a second prefix.
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                // All failures are rewrapped under the "GetEntityObjectByRank" prefix, so that
                // text does not tell this method apart from its siblings.
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Same day-based range query as GetEntityObjectByRankandproject, but run on the instance
        /// ConnectionString. Each row is mapped through GetEntityObject(DataRow), and the result is
        /// an empty list when no row matches.
        /// </summary>
        public List<CLS_MetadatoSAT_Info> GetEntityObjectByRankFechas(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                List<CLS_MetadatoSAT_Info> list = new List<CLS_MetadatoSAT_Info>();

                CLS_MAESTRA maestraDal = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString,
                };
                string HeaderTableName = maestraDal.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(this.HeaderTableName))
                {
                    //02/02/2016 - Se necesita comparar la fecha de AAAA-MM-DD e ignorar Horas, Minutos y segundos.
                    string SQL = string.Format("SELECT * FROM {0} WHERE {1}>='{2}' AND {1}<'{3}' AND NUM_DOC>0 AND {4} is not null", HeaderTableName, "FechaEmision", InitialDate.ToString("yyyy-MM-dd"), FinalDate.AddDays(1).ToString("yyyy-MM-dd"), "Monto"); 
                    DataTable table = SqlHelper.ExecuteDatatable(SQL, ConnectionString);
                    if (table != null && table.Rows.Count > 0)
                    {
                        foreach (DataRow row in table.Rows)
                            list.Add(GetEntityObject(row));
                    }

                    return list;
                }

                // Thrown when no header table name is available; the catch wraps it again.
                throw new Exception(string.Format("No encontré la tabla de encabezado del book [{0}].", BookName));
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Produces per-day counts for the company whose Rfc comes from
        /// CLS_CompaniaBAL.GetCompaniaInfo on the instance connection. It loads the live rows of
        /// the whole range once, then filters them in memory for each day. The list holds one
        /// Emitidos entry per day in date order, then one Recibidos entry per day, so a three-day
        /// range gives six entries. When the range holds no rows at all, the list is empty rather
        /// than filled with zero counts.
        /// </summary>
        public List<CLS_SatCfdiDiarioInfo> GetEntityObjectByRank(DateTime InitialDate, DateTime FinalDate)
        {
            try
            {
                //Determinar el Nombre de la tabla
                CLS_MAESTRA maestraDal = new CLS_MAESTRA()
                {
                    ConnectionString = ConnectionString,
                };
                string HeaderTableName = maestraDal.GetHeaderTableName(BookName);
                //Generar la lista que se regresa como resultado del método.
                List<CLS_SatCfdiDiarioInfo> list = new List<CLS_SatCfdiDiarioInfo>();

                // The company record is read before the table-name check, so a failure here
                // surfaces even when the book is missing.
                CLS_CompaniaBAL detailBll = new CLS_CompaniaBAL()
                {
                    ConnectionString = ConnectionString
                };

                CLS_CompaniaInfo companyInfo = detailBll.GetCompaniaInfo();

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    //Generar la rurina con el string builder para agregar las líneas.
                    StringBuilder strSql = new StringBuilder();
                    // The upper bound is the day after FinalDate with "<", so every row on
                    // FinalDate is returned. The per-day filters below only see what this query
                    // loaded.
                    strSql.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE FechaEmision >= '" + InitialDate.ToString("yyyy-MM-dd") + "'");
                    strSql.AppendLine("AND FechaEmision < '" + FinalDate.AddDays(1).ToString("yyyy-MM-dd") + "' AND NUM_DOC > 0");
                    // Sorting by FechaEmision does not affect the counts, because each day is
                    // counted through DataTable.Select.
                    strSql.AppendLine("ORDER BY FechaEmision");

                    //Generar la sentencia a SQL para la obtención de metadatos entre las fechas.
                    String sql = strSql.ToString();

                    //Comprobar que haya obtenido información de la fila
                    DataTable TablaMetadatosSAT = SqlHelper.ExecuteDatatable(sql, ConnectionString);
                    //Verificar que el metadato exista
                    if (TablaMetadatosSAT != null && TablaMetadatosSAT.Rows.Count > 0)
                    {
                        //Generar una colección con la información obtenida.
                        //Primero vamos a sacar las fechas del periodo que necesitamos.
                        List<string> fechas = new List<string>();
                        // Walks whole days, since .Date drops the time: InitialDate at 15:00 still
                        // starts that day at 00:00, and FinalDate's day is included.
                        for (DateTime dia = InitialDate.Date; dia <= FinalDate.Date; dia = dia.AddDays(1))
                        {
                            string yyyymmdd = dia.ToString("yyyy-MM-dd");
                            if (!(fechas.Contains(yyyymmdd)))
                                fechas.Add(yyyymmdd);
                        }


                        for (int i = 0; i < fechas.Count; i++)
                        {
                            // DataTable.Select runs in memory on the loaded rows. Issued documents
                            // are matched where RFCEmisor equals the company Rfc exactly, with no
                            // trimming, inside the day's 00:00:00 to 23:59:59 window, and the
                            // length of the match array becomes Cantidad.
                            DataRow[] EmitidosFiltrado = TablaMetadatosSAT.Select("RFCEmisor = '" + companyInfo.Rfc + "' " + 
                                "AND FechaEmision >= '" + fechas[i] + " 00:00:00' " +
                                "AND FechaEmision <= '" + fechas[i] + " 23:59:59'");

                            CLS_SatCfdiDiarioInfo row = new CLS_SatCfdiDiarioInfo();
                            // Each entry gets fixed values here: MasQuinientos false, Estatus
                            // Existente and IdSolicitud 0, whatever the data holds.
                            row.MasQuinientos = false;
                            // Parsing the "yyyy-MM-dd" text gives midnight of that day.
                            row.Fecha = Convert.ToDateTime(fechas[i]);
                            row.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            row.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Emitidos;
                            row.Cantidad = EmitidosFiltrado.Length;
                            row.IdSolicitud = 0;

                            list.Add(row);
                        }

                        for (int i = 0; i < fechas.Count; i++)
                        {
                            // Same in-memory count for received documents, matching RfcReceptor to
                            // the company Rfc. A row whose issuer and receiver are both the
                            // company is counted in both loops.
                            DataRow[] RecibidosFiltrado = TablaMetadatosSAT.Select("RfcReceptor = '" + companyInfo.Rfc + "' " +
                                "AND FechaEmision >= '" + fechas[i] + " 00:00:00' " +
                           "AND FechaEmision <= '" + fechas[i] + " 23:59:59' ");

                            CLS_SatCfdiDiarioInfo row = new CLS_SatCfdiDiarioInfo();
                            row.MasQuinientos = false;
                            row.Fecha = Convert.ToDateTime(fechas[i]);
                            row.Estatus = CLS_SatCfdiDiarioInfo.TEstatus.Existente;
                            row.TipoComprobante = CLS_SatCfdiDiarioInfo.Tipo.Recibidos;
                            row.Cantidad = RecibidosFiltrado.Length;
                            row.IdSolicitud = 0;

                            list.Add(row);
                        }

                    }
                    // Reached both when rows were counted and when the range query found nothing,
                    // so an empty list means no live rows in the range.
                    return list;
                }

                // The header table name for the book could not be resolved on the instance
                // connection.
                throw new Exception("No encontré la tabla de encabezado del book [gMetadatosSAT].");
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetEntityObjectByRank: {0}", ex.Message));
            }
        }

        
        /// <summary>
        /// Unlike the day-based methods, this keeps the time of both arguments. The lower bound is
        /// inclusive, and the upper is FechaFinal plus one second with &lt;: for FechaFinal at
        /// 18:30:00 the bound is 18:30:01, so 18:30:00.5 is included. Only live rows with a
        /// non-null Monto are returned.
        /// </summary>
        public DataTable GetMetadatosByFechas(DateTime FechaInicial, DateTime FechaFinal)
        {
            try
            {
                //Crear la clase de Data Access de la base de datos faltante
                String HeaderTableName = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName("gMetadatosSAT");
                // A fresh CLS_MAESTRA is used here, so the name is looked up on the instance
                // connection on every call, not taken from the field.
                if (String.IsNullOrWhiteSpace(HeaderTableName)) throw new Exception("No se cargo el nombre del encabezado del book");

                //Crear la instrucción para la consulta
                StringBuilder stSQL = new StringBuilder();
                stSQL.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0 AND");
                stSQL.AppendLine("FechaEmision >= '" + FechaInicial.ToString("s") + "' AND");
                stSQL.AppendLine("FechaEmision < '" + FechaFinal.AddSeconds(1).ToString("s") + "' AND");
                stSQL.AppendLine("Monto IS NOT NULL");

                //Ejecutar el comando
                DataTable DT_Metadatos = SqlHelper.ExecuteDatatable(stSQL.ToString(), ConnectionString);
                // An empty result throws instead of returning an empty table, so callers must
                // treat "No se encontraron registros" as a normal outcome.
                if (DT_Metadatos == null || DT_Metadatos.Rows.Count == 0) throw new Exception("No se encontraron registros");
                //Retornar tabla
                return DT_Metadatos;

            }
            catch (Exception)
            {
                // Bare rethrow: the two exceptions above and any SqlHelper failure reach the
                // caller unchanged.
                throw;
            }
        }

        /// <summary>
        /// Counts live rows issued by RFCEmisor on the calendar day of Fecha, using the given
        /// Connection for both the table-name lookup and the query. Fecha is parsed with
        /// Convert.ToDateTime, so it must be readable in the current culture. A null RFCEmisor is
        /// treated as an empty string, and single quotes are doubled before the value goes into the
        /// SQL. The count is the number of rows fetched.
        /// </summary>
        public int ConteoMetadatosEmitidos(string Fecha, string RFCEmisor, string Connection)
        {
            try
            {
                //Crear la clase de Data Access de la base de datos faltante
                String HeaderTableName = new CLS_MAESTRA() { ConnectionString = Connection }.GetHeaderTableName(BookName);
                //Obtener fecha del datetime asignada como string
                DateTime Fechasdt = Convert.ToDateTime(Fecha);
                //Preparar el comando
                String CMD = string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' AND {2} >= '{4}' AND {2} < '{5}'",
                    HeaderTableName, "RFCEmisor", "FechaEmision", (RFCEmisor ?? String.Empty).Replace("'", "''"), Fechasdt.ToString("yyyy/MM/dd"), Fechasdt.AddDays(1).ToString("yyyy/MM/dd"));
                //Ejecutar el comando
                DataTable DT_Emitidos = SqlHelper.ExecuteDatatable(CMD, Connection);
                return DT_Emitidos.Rows.Count;

            }
            catch (Exception ex)
            {
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Mirror of ConteoMetadatosEmitidos that matches RfcReceptor instead of RFCEmisor. It
        /// parses the date, looks up the table on Connection and counts the rows fetched for that
        /// one day.
        /// </summary>
        public int ConteoMetadatosRecibidos(string Fecha, string RFCReceptor, string Connection)
        {
            try
            {
                //Obtener fecha del datetime asignada como string
                DateTime Fechasdt = Convert.ToDateTime(Fecha);
                String HeaderTableName = new CLS_MAESTRA() { ConnectionString = Connection }.GetHeaderTableName(BookName);
                String CMD = string.Format(" select * FROM {0} where NUM_DOC > 0 AND {1}= '{3}' AND {2} >= '{4}' AND {2} < '{5}'",
                    HeaderTableName, "RfcReceptor", "FechaEmision", (RFCReceptor ?? String.Empty).Replace("'", "''"), Fechasdt.ToString("yyyy/MM/dd"), Fechasdt.AddDays(1).ToString("yyyy/MM/dd"));
                //Ejecutar el comando
                DataTable DT_Recibidos = SqlHelper.ExecuteDatatable(CMD, Connection);
                //Obtener el número de registros
                return DT_Recibidos.Rows.Count;

            }
            catch (Exception ex)
            {
                // Failures here carry the prefix "ConteoMetadatosEmitidos:", so that text cannot
                // tell which of the two count methods failed.
                throw new Exception("ConteoMetadatosEmitidos: " + ex.Message);
            }
        }

        /// <summary>
        /// Counts documents per day from gMaestrasat, named directly instead of looked up, where
        /// the trimmed RFCEmisorSAT equals the trimmed CompanyRFC. Only rows whose UUIDSAT is 36
        /// characters long and whose NUM_DOC is above 0 count, and days run from FechaInicial
        /// through FechaFinal. Days without documents are absent from the result, unlike the
        /// zero-count entries of GetEntityObjectByRank, and a null CompanyRFC becomes an empty
        /// string.
        /// </summary>
        public DataTable ConsultarEmitidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                String CMD = String.Format("select " +
                    "Convert(date,FechaFacturacionSAT) as Fecha, " +
                    "count(num_doc) as cantidad " +
                    "from gMaestrasat " +
                    "where " +
                    "NUM_DOC>0 And " +
                    "(Convert(date,FechaFacturacionSAT)) >= '{0}' And " +
                    "(Convert(date,FechaFacturacionSAT)) <'{1}' And " +
                    "LEN(UUIDSAT) = 36 AND " +
                    "ltrim(rtrim(RFCEmisorSAT)) = ltrim(rtrim('{2}')) " +
                    "group by " +
                    "(Convert(date,FechaFacturacionSAT)) " +
                    "order by fecha", FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"), (CompanyRFC ?? String.Empty).Replace("'", "''"));

                // The result has two columns, Fecha as a date and cantidad, ordered by date.
                DataTable Emitidos = SqlHelper.ExecuteDatatable(CMD, Connection);
                return Emitidos;
            }
            catch (Exception ex)
            {
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }

        /// <summary>
        /// Per-day counts of documents received by CompanyRFC from gMaestrasat, using the same
        /// UUID-length, live-row and day-range rules as ConsultarEmitidosBD. Rows where the company
        /// is also the issuer are excluded, so a self-issued document is not counted. CompanyRFC
        /// must not be null, since it is trimmed before its quotes are doubled.
        /// </summary>
        public DataTable ConsultarRecibidosBD(DateTime FechaInicial, DateTime FechaFinal, string CompanyRFC, string Connection)
        {
            try
            {
                String CMD = String.Format("select " +
                    "Convert(date,FechaFacturacionSAT) as Fecha, " +
                    "count(num_doc) as cantidad " +
                    "from gMaestrasat " +
                    "where " +
                    "NUM_DOC>0 And " +
                    "(Convert(date,FechaFacturacionSAT)) >= '{0}' And " +
                    "(Convert(date,FechaFacturacionSAT)) <'{1}' And " +
                    "LEN(UUIDSAT) = 36 AND " +
                    "ltrim(rtrim(RFCReceptorSAT)) = ltrim(rtrim('{2}')) AND " +
                    "ltrim(rtrim(RFCEmisorSAT)) <> ltrim(rtrim('{2}')) " +
                    "group by " +
                    "(Convert(date,FechaFacturacionSAT)) " +
                    "order by fecha", FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.AddDays(1).ToString("yyyy-MM-dd"), CompanyRFC.Trim().Replace("'", "''"));

                // Same two-column shape as the issued counts: one row per date that has at least
                // one match.
                DataTable Recibidos = SqlHelper.ExecuteDatatable(CMD, Connection);
                return Recibidos;
            }
            catch (Exception ex)
            {
                // Failures here carry the prefix "ConsultarEmitidosBD:", the same text as the
                // issued query.
                throw new Exception("ConsultarEmitidosBD: " + ex.Message);
            }
        }

    }
}
