/*
 * Maps rows of the "SolicitudUsuario" book table to and from CLS_SolicitudUsuario_Info objects,
 * and runs the queries that list pending or completed requests and count imported SAT metadata.
 * The constructor reads the system connection string and resolves the physical table name through
 * CLS_MAESTRA; the single-record reads, Insert, Update and Delete then use that name and
 * connection. Deletion is soft: the key NUM_DOC is negated, and the list and lookup queries keep
 * only rows with NUM_DOC > 0. The Corp variants take the project and connection string as
 * arguments rather than from global configuration.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    public class CLS_SolicitudUsuario_DAL
    {
        #region Properties

        /// <summary>
        /// Created only when the system connection string is set, so it stays null when that
        /// configuration is empty.
        /// </summary>
        private CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal;
        /// <summary>
        /// Logical book name passed to CLS_MAESTRA and to the InsertinBook and UpdateinBook
        /// helpers, which resolve it to a physical table.
        /// </summary>
        public const string BookName = "SolicitudUsuario";
        /// <summary>
        /// Static, so every instance shares it and the last constructor or getSolicitudesInfo call
        /// to resolve it wins. The literal default means the guards on it stay true unless
        /// GetHeaderTableName returns an empty name.
        /// </summary>
        public static string HeaderTableName = "SolicitudUsuario";

        public string ConnectionString { get; set; }
        #endregion

        #region Constructors
        public CLS_SolicitudUsuario_DAL()
        {
            // With no system connection string, ConnectionString and MaestraDal stay null and
            // HeaderTableName keeps its previous value.
            if (!string.IsNullOrEmpty(PROCNASA.GLOBAL.CONFIG.SystemConnectionString))
            {
                ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
                MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
            }
        }

        #endregion

        #region Read Method
        /// <summary>
        /// Matches NUM_DOC exactly and has no NUM_DOC &gt; 0 filter, so a soft-deleted row can
        /// still be read by passing its negated key. Returns null when no row matches or the table
        /// name is empty.
        /// </summary>
        public EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info GetEntityObject(int Id)
        {
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                DataTable dtSSA = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};", HeaderTableName, Id), ConnectionString);
                if (dtSSA != null && dtSSA.Rows.Count > 0)
                {
                    // Only the first row is mapped. NUM_DOC is expected to be unique.
                    return GetEntityObject(dtSSA.Rows[0]);
                }
            }
            return null;
        }
        /// <summary>
        /// Each column is copied only when it is not DBNull, so a null column leaves the default
        /// value of the new object's property. TipoSolicitud is written by Insert and Update but is
        /// not read back here.
        /// </summary>
        private EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info objSSA = new EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info();

                if (row["NUM_DOC"] != DBNull.Value)
                {
                    objSSA.Id = Convert.ToInt32(row["NUM_DOC"]);
                }
                if (row["IdInterno"] != DBNull.Value)
                {
                    objSSA.IdInterno = row["IdInterno"].ToString();
                }
                if (row["Fecha"] != DBNull.Value)
                {
                    objSSA.Fecha = Convert.ToDateTime(row["Fecha"]);
                }
                if (row["TipoComprobante"] != DBNull.Value)
                {
                    // The column holds the enum as an integer. Enum.Parse accepts the numeric
                    // text, so a stored 2 becomes the member whose value is 2. A value with no
                    // matching member still parses to that number, and non-numeric text that is
                    // not a member name throws.
                    objSSA.TipoComprobante = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante)Enum.Parse(typeof(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante), row["TipoComprobante"].ToString());
                }
                if (row["FechaInicial"] != DBNull.Value)
                {
                    objSSA.FechaInicial = Convert.ToDateTime(row["FechaInicial"]);
                }
                if (row["FechaFinal"] != DBNull.Value)
                {
                    objSSA.FechaFinal = Convert.ToDateTime(row["FechaFinal"]);
                }
                if (row["ModoEnvio"] != DBNull.Value)
                {
                    objSSA.ModoEnvio = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Modo_Envio)Enum.Parse(typeof(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Modo_Envio), row["ModoEnvio"].ToString());
                }
                if (row["TotalComprobantes"] != DBNull.Value)
                {
                    objSSA.TotalComprobantes = Convert.ToInt32(row["TotalComprobantes"]);
                }
                if (row["EstatusSolicitud"] != DBNull.Value)
                {
                    objSSA.EstatusSolicitud = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud)Enum.Parse(typeof(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud), row["EstatusSolicitud"].ToString());
                }
                return objSSA;
            }
            // Reached only when the private overload is given a null row. Both callers pass
            // Rows[0] after checking that the table has rows.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }
        #endregion

        #region Update Method
        /// <summary>
        /// Método para agregar un registro en la base de datos.
        /// </summary>
        /// <returns>El número de documneto generado automaticamente.</returns>
        public int Insert(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            // Any failure is rethrown as a plain Exception that carries only the original message.
            try
            {
                // Enums are stored by their integer value and dates by DateTime.ToString(), so the
                // text written follows the current culture's date format.
                List<CoreFoundation.Common.DataLayer.CLS_FieldValues> lfCol = null;
                if (SolicitudUsuario != null)
                {
                    lfCol = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>()
            {
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("IdInterno", SolicitudUsuario.IdInterno, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha", SolicitudUsuario.Fecha.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoComprobante", ((int)SolicitudUsuario.TipoComprobante).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoSolicitud", SolicitudUsuario.TipoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaInicial", SolicitudUsuario.FechaInicial.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFinal", SolicitudUsuario.FechaFinal.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("ModoEnvio", ((int)SolicitudUsuario.ModoEnvio).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalComprobantes", SolicitudUsuario.TotalComprobantes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusSolicitud", ((int)SolicitudUsuario.EstatusSolicitud).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int)
            };

                    // Checks HeaderTableName but inserts through BookName, which InsertinBook
                    // resolves itself.
                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // Returns the number that InsertinBook reports for the new record. A null
                        // argument skips this and returns 0.
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, lfCol, null, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            // A null request or an empty table name both end here, so 0 means nothing was written.
            return 0;
        }

        /// <summary>
        /// Método para actualizar un registro en la base de datos.
        /// </summary>
        /// <returns>El número de registros afectados por la operación.</returns>
        public int Update(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                List<CoreFoundation.Common.DataLayer.CLS_FieldValues> lfCol = null;
                if (SolicitudUsuario != null)
                {
                    // Sends the same field list as Insert. NUM_DOC is not included; it is passed
                    // separately as the key of the record to update.
                    lfCol = new List<CoreFoundation.Common.DataLayer.CLS_FieldValues>()
            {
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("IdInterno", SolicitudUsuario.IdInterno, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("Fecha", SolicitudUsuario.Fecha.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoComprobante", ((int)SolicitudUsuario.TipoComprobante).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("TipoSolicitud", SolicitudUsuario.TipoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Texto),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaInicial", SolicitudUsuario.FechaInicial.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("FechaFinal", SolicitudUsuario.FechaFinal.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Fecha),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("ModoEnvio", ((int)SolicitudUsuario.ModoEnvio).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("TotalComprobantes", SolicitudUsuario.TotalComprobantes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int),
                new CoreFoundation.Common.DataLayer.CLS_FieldValues("EstatusSolicitud", ((int)SolicitudUsuario.EstatusSolicitud).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Int)
            };

                    if (!string.IsNullOrEmpty(HeaderTableName))
                    {
                        // The record is located by SolicitudUsuario.Id, which GetEntityObject
                        // fills from NUM_DOC.
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, lfCol, null, SolicitudUsuario.Id, ConnectionString);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception(ex.Message);
            }

            return 0;
        }

        /// <summary>
        /// Método para eliminar un registro
        /// </summary>
        /// <param name="Id">Llave de identificador del registro que se eliminará</param>
        public int Delete(int Id)
        {
            // Soft delete: the key is negated, so record 42 becomes -42. The NUM_DOC > 0 filters
            // in the list queries then hide it. A second delete with the same Id finds no row,
            // because the key is now negative. Uses the static HeaderTableName without checking
            // it.
            return Convert.ToInt32(PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id), ConnectionString));
        }
        #endregion

        #region GetMethod
        /// <summary>
        ///  Método para obtener la consulta de las solicitudes
        /// </summary>
        public DataTable GetSolicitudes()
        {
            try
            {
                // Resolves the table name through a fresh CLS_MAESTRA with no connection string
                // assigned, unlike the Corp variant.
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA DALmaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                string tableName = DALmaestra.GetHeaderTableName(BookName);
                string nombre = string.Empty;

                var oCompaniaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL { ConnectionString = ConnectionString };
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo objCompania = oCompaniaBAL.GetCompaniaInfo();

                // The company display name is RazonSocial unless it is blank or whitespace, in
                // which case NombreComercial is used even if it is empty.
                if (!string.IsNullOrWhiteSpace(objCompania.RazonSocial))
                {
                    nombre = objCompania.RazonSocial;
                }
                else
                {
                    nombre = objCompania.NombreComercial;
                }

                StringBuilder stb = new StringBuilder();
                // EscapeSql doubles single quotes, so A'B is written as 'A''B' and the literal
                // stays closed. The name is repeated on every result row as PROJECT_NAME.
                stb.AppendLine("DECLARE @PROJECT_NAME NVARCHAR(150); SET @PROJECT_NAME = '" + EscapeSql(nombre) + "';");
                // The project code is quoted and assigned to an INT variable, so SQL Server
                // converts it implicitly. A non-numeric code makes the batch fail.
                stb.AppendLine("DECLARE @PROJECT_ID INT; SET @PROJECT_ID = '" + PROCNASA.GLOBAL.CONFIG.ProjectCode + "';");
                // Pending list: live rows (NUM_DOC > 0) whose status differs from Completado. The
                // enum's numeric value is written into the SQL text. GetHistorial uses = in place
                // of <> for the completed list.
                stb.AppendFormat("SELECT *, @PROJECT_NAME AS PROJECT_NAME, @PROJECT_ID AS PROJECT_ID FROM {0} WHERE {1} > 0 AND {2} <> {3}", tableName, "NUM_DOC", "EstatusSolicitud", Convert.ToInt16(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));
                return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(stb.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudes: " + ex.Message);
            }
        }
        /// <summary>
        ///  Método para obtener la consulta de las solicitudes
        /// </summary>
        public DataTable GetSolicitudesCorp(LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo, string ConnectionString)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA DALmaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string tableName = DALmaestra.GetHeaderTableName(BookName);
                string nombre = string.Empty;

                var oCompaniaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL { ConnectionString = ConnectionString };
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo objCompania = oCompaniaBAL.GetCompaniaInfo();

                if (!string.IsNullOrWhiteSpace(objCompania.RazonSocial))
                {
                    nombre = objCompania.RazonSocial;
                }
                else
                {
                    nombre = objCompania.NombreComercial;
                }

                StringBuilder stb = new StringBuilder();
                stb.AppendLine("DECLARE @PROJECT_KEY VARCHAR(50);");
                stb.AppendLine("DECLARE @PROJECT_NAME VARCHAR(150);");
                stb.AppendLine("DECLARE @PROJECT_ID INT;");
                // Only the key and the company name pass through EscapeSql. The numeric Id is
                // formatted directly.
                stb.AppendLine("SET @PROJECT_KEY = '" + EscapeSql(ProjectInfo.ProjectKey) + "';");
                stb.AppendLine("SET @PROJECT_NAME = '" + EscapeSql(nombre) + "'");
                // PROJECT_ID comes from ProjectInfo.Id here, while GetHistorialCorp takes it from
                // ProjectInfo.ProjectCode.
                stb.AppendLine(string.Format("SET @PROJECT_ID = '{0}'", ProjectInfo.Id));
                stb.AppendFormat("SELECT *, @PROJECT_KEY AS PROJECT_KEY, @PROJECT_NAME AS PROJECT_NAME, @PROJECT_ID AS PROJECT_ID FROM {0} WHERE {1} > 0 AND {2} <> {3} ", tableName, "NUM_DOC", "EstatusSolicitud", (short)EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado);
                return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(stb.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetSolicitudesCorp: " + ex.Message);
            }
        }
        /// <summary>
        ///  Método para obtener la consulta de las solicitudes
        /// </summary>
        public DataTable GetHistorial()
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA DALmaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                // Resolves the table through the constructor's MaestraDal, so it depends on the
                // system connection string having been set; the local DALmaestra is not used.
                string tableName = MaestraDal.GetHeaderTableName(BookName);
                string nombre = string.Empty;
                var oCompaniaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL { ConnectionString = ConnectionString };
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo objCompania = oCompaniaBAL.GetCompaniaInfo();

                if (!string.IsNullOrWhiteSpace(objCompania.RazonSocial))
                {
                    nombre = objCompania.RazonSocial;
                }
                else
                {
                    nombre = objCompania.NombreComercial;
                }

                StringBuilder stb = new StringBuilder();
                stb.AppendLine("DECLARE @PROJECT_NAME NVARCHAR(150); SET @PROJECT_NAME = '" + EscapeSql(nombre) + "';");
                stb.AppendLine("DECLARE @PROJECT_ID INT; SET @PROJECT_ID = '" + PROCNASA.GLOBAL.CONFIG.ProjectCode + "';");
                stb.AppendFormat("SELECT *, @PROJECT_NAME AS PROJECT_NAME, @PROJECT_ID AS PROJECT_ID FROM {0} WHERE {1} > 0 AND {2} = {3}", tableName, "NUM_DOC", "EstatusSolicitud", Convert.ToInt16(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));
                return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(stb.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetHistorial: " + ex.Message);
            }
        }
        /// <summary>
        ///  Método para obtener la consulta de las solicitudes
        /// </summary>
        public DataTable GetHistorialCorp(LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo ProjectInfo, string ConnectionString)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA DALmaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string tableName = DALmaestra.GetHeaderTableName(BookName);
                string nombre = string.Empty;

                var oCompaniaBAL = new CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL { ConnectionString = ConnectionString };
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo objCompania = oCompaniaBAL.GetCompaniaInfo();

                if (!string.IsNullOrWhiteSpace(objCompania.RazonSocial))
                {
                    nombre = objCompania.RazonSocial;
                }
                else
                {
                    nombre = objCompania.NombreComercial;
                }

                StringBuilder stb = new StringBuilder();
                stb.AppendLine("DECLARE @PROJECT_KEY VARCHAR(50);");
                stb.AppendLine("DECLARE @PROJECT_NAME VARCHAR(150);");
                stb.AppendLine("DECLARE @PROJECT_ID INT;");
                stb.AppendLine("SET @PROJECT_KEY = '" + EscapeSql(ProjectInfo.ProjectKey) + "';");
                stb.AppendLine("SET @PROJECT_NAME = '" + EscapeSql(nombre) + "'");
                // ProjectCode is concatenated inside quotes without escaping and is converted to
                // INT by SQL Server.
                stb.AppendLine("SET @PROJECT_ID = '" + ProjectInfo.ProjectCode + "'");
                stb.AppendFormat("SELECT *, @PROJECT_KEY AS PROJECT_KEY, @PROJECT_NAME AS PROJECT_NAME, @PROJECT_ID AS PROJECT_ID FROM {0} WHERE {1} > 0 AND {2} = {3} ", tableName, "NUM_DOC", "EstatusSolicitud", (short)EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado);
                return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(stb.ToString(), ConnectionString);
            }
            catch (Exception ex)
            {
                throw new Exception("GetHistorialCorp: " + ex.Message);
            }
        }
        /// <summary>
        /// Looks up live rows by IdInterno in the database named by builderConneccion, while the
        /// table name is resolved through MaestraDal on the system connection. Columns are renamed
        /// for the caller, for example IdInterno to IdSolicitud and EstatusSolicitud to
        /// EstatusAuditaNET. The numeric status is returned as is.
        /// </summary>
        public DataTable getSolicitudesInfo(string idGenerico, string builderConneccion)
        {
            try
            {
                // Swaps one fixed server host for another in the given connection string before
                // any query runs. Other hosts pass through unchanged.
                builderConneccion = builderConneccion.Replace("192.168.0.138", "192.168.0.158");
                // Overwrites the shared static table name that every instance uses.
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    return PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("select IdInterno as IdSolicitud,Fecha as FechaSolicitud,TipoComprobante as RFCEmisor, FechaInicial,FechaFinal,EstatusSolicitud as EstatusAuditaNET from {0} where NUM_DOC>0 AND IdInterno='{1}'", HeaderTableName, EscapeSql(idGenerico)), builderConneccion, 999);
                }
                return null;
            }
            catch (Exception ex)
            {
                // Wraps the original exception as InnerException, so its stack trace is kept.
                throw new Exception("Estatus:{0}", ex);
            }
        }
        /// <summary>
        /// Same mapping as GetEntityObject(int), but matches the escaped IdInterno text and skips
        /// soft-deleted rows. Returns null when nothing matches.
        /// </summary>
        public EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info getSolicitudUsuarioInfobyId(string idGenerico)
        {
            if (!string.IsNullOrEmpty(HeaderTableName))
            {
                DataTable dtSSA = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE IdInterno = '{1}' and NUM_DOC>0", HeaderTableName, EscapeSql(idGenerico)), ConnectionString);
                if (dtSSA != null && dtSSA.Rows.Count > 0)
                {
                    return GetEntityObject(dtSSA.Rows[0]);
                }
            }
            return null;
        }
        /// <summary>
        /// Reads the project row from the corporate DBPROJECTS table and builds a SQL connection
        /// string from its decrypted Ebook server, user, password and database. An unknown
        /// projectID leaves the table empty, so Rows[0] throws, and that error is wrapped below.
        /// </summary>
        public string getProjectsMinetraCorp(int projectID)
        {

            try
            {
                var dt = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID), LORVAVEX.EVRERA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);
                var clsProject = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                var projInfo = clsProject.GetEntityObjectDecrypt(dt.Rows[0]);
                return PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(projInfo.EbookServer, projInfo.EbookUser, projInfo.EbookPassword, projInfo.EbookDatabase);
            }
            catch (Exception ex)
            {
                throw new Exception("Error: {0}", ex);
            }
        }
        /// <summary>
        /// Counts imported CFDI metadata whose UUID also appears in the SAT master table, with both
        /// sides live. TipoComprobante selects the origin: 0 for Clientes, 1 for Proveedores.
        /// </summary>
        public int GetCountImportedMetadata(DateTime FechaInicial, DateTime FechaFinal, int TipoComprobante)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA dalMaestra = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                // Both physical table names are resolved through CLS_MAESTRA on this instance's
                // connection.
                string metadatosTable = dalMaestra.GetHeaderTableName("gMetadatosSAT");
                string maestraSatTable = dalMaestra.GetHeaderTableName("gMaestraSAT");
                // COLLATE DATABASE_DEFAULT on both sides lets the UUID columns be compared even
                // when the two tables use different collations.
                string myQuery = "SELECT COUNT(M.UUID) AS REGISTROS FROM " + metadatosTable + " AS M "
                    + "INNER JOIN " + maestraSatTable + " AS MA ON M.UUID COLLATE DATABASE_DEFAULT = MA.UUIDSAT COLLATE DATABASE_DEFAULT AND M.NUM_DOC > 0 AND MA.NUM_DOC > 0 WHERE ";
                switch (TipoComprobante)
                {
                    case 0:
                        myQuery += "MA.OrigenSAT = 'Clientes' ";
                        break;
                    case 1:
                        myQuery += "MA.OrigenSAT = 'Proveedores' ";
                        break;
                    // Any other code throws. The catch below rewraps it with the method-name
                    // prefix.
                    default:
                        throw new Exception("Tipo de comprobante no valido.");
                }

                // The "s" format writes yyyy-MM-ddTHH:mm:ss, which SQL Server reads the same way
                // under any language setting. BETWEEN includes both ends, so a FechaFinal at
                // 00:00:00 counts only emissions up to that exact instant.
                myQuery += "AND M.FechaEmision BETWEEN '" + FechaInicial.ToString("s") + "' AND '" + FechaFinal.ToString("s") + "'";

                DataTable dtCfdis = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(myQuery, this.ConnectionString);
                // COUNT always returns one row, so this check only guards against a null table
                // from the helper.
                if (dtCfdis != null && dtCfdis.Rows.Count > 0)
                {
                    return Convert.ToInt32(dtCfdis.Rows[0]["REGISTROS"]);
                }

                return 0;
            }
            catch (Exception ex)
            {
                throw new Exception("GetCountImportedMetadata: " + ex.Message);
            }
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a T-SQL string literal. A null
        /// value stays null, which would concatenate as empty text.
        /// </summary>
        private static string EscapeSql(string value)
        {
            return value == null ? null : value.Replace("'", "''");
        }
        #endregion
    }
}
