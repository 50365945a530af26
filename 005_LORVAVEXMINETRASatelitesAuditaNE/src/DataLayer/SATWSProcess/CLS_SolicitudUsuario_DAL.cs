/*
 * Reads and writes the records of the "SolicitudUsuario" book, looking up the physical table name
 * from the book name through CLS_MAESTRA before most queries. Every reader that returns entities
 * turns rows into CLS_SolicitudUsuario_Info objects through GetEntityObject(DataRow), while Insert
 * and Update go the other way, building CLS_FieldValues lists for the book insert and update
 * functions. Queries are built as SQL text: string values pass through EscapeSql, and enums are
 * written as their integer values. A record whose NUM_DOC is not positive counts as deleted:
 * Delete negates NUM_DOC, and most readers filter on NUM_DOC > 0, though the two key lookups in
 * GetEntityObject do not. Several methods take a connection string parameter that hides the
 * ConnectionString property, so they run against whatever database the caller names.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects;
using LORVAVEX.EVRERA.DataAccess;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess
{
    public class CLS_SolicitudUsuario_DAL
    {
        /// <summary>
        /// Holds the CLS_MAESTRA used for table-name lookups. GetHistorial and GetHistorialCentral
        /// use it as it stands. The other methods either reassign it from the current
        /// ConnectionString or build a local one, so its connection is whatever the last such
        /// assignment left.
        /// </summary>
        CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal;
        /// <summary>
        /// The book name is the key given to GetHeaderTableName in every lookup, and to
        /// InsertinBook and UpdateinBook, which take the book name rather than the table name.
        /// </summary>
        public const string BookName = "SolicitudUsuario";

        private string _ConnectionString;

        /// <summary>
        /// Setting the connection string rebuilds MaestraDal for the new string and looks the table
        /// name up again into the static HeaderTableName. Each assignment therefore runs a lookup
        /// against the new database.
        /// </summary>
        public string ConnectionString
        {
            get { return _ConnectionString; }
            set
            {
                _ConnectionString = value;
                MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = _ConnectionString };
                HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
            }
        }

        string _ConnectionStringCentral;
        public string ConnectionStringCentral
        {
            get { return _ConnectionStringCentral; }
            set
            {
                _ConnectionStringCentral = value;
            }
        }

        /// <summary>
        /// The value is shared across all instances and threads, and the constructor and the
        /// ConnectionString setter overwrite it. Instance methods read the name into a local
        /// variable instead.
        /// </summary>
        public static string HeaderTableName = "SolicitudUsuario";

        /// <summary>
        /// A null, empty or whitespace argument falls back to
        /// PROCNASA.GLOBAL.CONFIG.SystemConnectionString. The backing field is assigned directly,
        /// bypassing the setter, so the constructor repeats the setter's steps of building
        /// MaestraDal and fetching the table name itself.
        /// </summary>
        public CLS_SolicitudUsuario_DAL(string ConnectionString = "")
        {
            if (string.IsNullOrWhiteSpace(ConnectionString))
            {
                _ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString;
            }
            else
            {
                _ConnectionString = ConnectionString;
            }

            MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = _ConnectionString };
            HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }

        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal; for example,
        /// O'Neil becomes O''Neil. It does not add the surrounding quotes, which the callers write
        /// into their format strings.
        /// </summary>
        private static string EscapeSql(object value)
        {
            return Convert.ToString(value).Replace("'", "''");
        }

        /// <summary>
        /// Looks up a record by NUM_DOC, returning null when the table name is empty or no row
        /// matches. There is no NUM_DOC &gt; 0 filter here, so passing -42 finds the row that
        /// Delete(42) negated.
        /// </summary>
        public EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info GetEntityObject(int Id)
        {
            MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
            string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

            // An empty table name skips the query entirely, and the method falls through to return
            // null.
            if (!String.IsNullOrEmpty(HeaderTableName))
            {
                DataTable dtDetailHeader = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE NUM_DOC = {1};",
                                                                 HeaderTableName,
                                                                 Id), ConnectionString);

                // Only the first matching row is converted; any further rows are ignored.
                if (dtDetailHeader != null && dtDetailHeader.Rows.Count > 0)
                {
                    return GetEntityObject(dtDetailHeader.Rows[0]);
                }
            }

            return null;
        }

        /// <summary>
        /// Same as the integer lookup but keyed on IdInterno, with the escaped value in quotes. It
        /// also has no NUM_DOC &gt; 0 filter, unlike getSolicitudUsuarioInfobyId, which matches the
        /// same column but skips deleted rows.
        /// </summary>
        public EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info GetEntityObject(string Id)
        {
            MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
            string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

            if (!String.IsNullOrEmpty(HeaderTableName))
            {
                DataTable dtDetailHeader = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE IdInterno = '{1}';",
                                                                 HeaderTableName,
                                                                 EscapeSql(Id)), ConnectionString);

                if (dtDetailHeader != null && dtDetailHeader.Rows.Count > 0)
                {
                    return GetEntityObject(dtDetailHeader.Rows[0]);
                }
            }

            return null;
        }

        /// <summary>
        /// Maps one row onto a new entity, copying only the columns that are not DBNull, so
        /// properties for null columns keep their defaults. Every column named below must exist in
        /// the row, or the DataRow indexer throws. Rows from SELECT * on the header table satisfy
        /// this, but the aliased subset returned by getSolicitudesInfo does not.
        /// </summary>
        public EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info mSolicitudUsuario = new EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info();

                if (row["NUM_DOC"] != DBNull.Value) mSolicitudUsuario.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["IdInterno"] != DBNull.Value) mSolicitudUsuario.IdInterno = row["IdInterno"].ToString();
                if (row["Fecha"] != DBNull.Value) mSolicitudUsuario.Fecha = Convert.ToDateTime(row["Fecha"]);
                // Enum.Parse accepts either a member name or a numeric string, matching the
                // integer text Insert writes. For example, "2" gives the member with value 2, and
                // a number with no defined member still parses to that value rather than failing.
                if (row["TipoComprobante"] != DBNull.Value) mSolicitudUsuario.TipoComprobante = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante)Enum.Parse(typeof(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Comprobante), row["TipoComprobante"].ToString());
                if (row["TipoSolicitud"] != DBNull.Value) mSolicitudUsuario.TipoSolicitud = row["TipoSolicitud"].ToString();
                if (row["FechaInicial"] != DBNull.Value) mSolicitudUsuario.FechaInicial = Convert.ToDateTime(row["FechaInicial"]);
                if (row["FechaFinal"] != DBNull.Value) mSolicitudUsuario.FechaFinal = Convert.ToDateTime(row["FechaFinal"]);
                if (row["ModoEnvio"] != DBNull.Value) mSolicitudUsuario.ModoEnvio = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Modo_Envio)Enum.Parse(typeof(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Modo_Envio), row["ModoEnvio"].ToString());
                if (row["TotalComprobantes"] != DBNull.Value) mSolicitudUsuario.TotalComprobantes = Convert.ToInt32(row["TotalComprobantes"]);
                if (row["EstatusSolicitud"] != DBNull.Value) mSolicitudUsuario.EstatusSolicitud = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud)Enum.Parse(typeof(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud), row["EstatusSolicitud"].ToString());
                // Convert.ToBoolean handles both a bit column read as bool and the strings "True"
                // and "False".
                if (row["Metadatos"] != DBNull.Value) mSolicitudUsuario.Metadatos = Convert.ToBoolean(row["Metadatos"]);
                if (row["CFDI"] != DBNull.Value) mSolicitudUsuario.CFDI = Convert.ToBoolean(row["CFDI"]);
                if (row["CheckMetadatos"] != DBNull.Value) mSolicitudUsuario.CheckMetadatos = Convert.ToBoolean(row["CheckMetadatos"]);
                if (row["CheckCFDI"] != DBNull.Value) mSolicitudUsuario.CheckCFDI = Convert.ToBoolean(row["CheckCFDI"]);
                if (row["CheckSolicitudesSAT"] != DBNull.Value) mSolicitudUsuario.CheckSolicitudesSAT = Convert.ToBoolean(row["CheckSolicitudesSAT"]);
                if (row["PorcentajeDescarga"] != DBNull.Value) mSolicitudUsuario.PorcentajeDescarga = Convert.ToDouble(row["PorcentajeDescarga"]);
                if (row["Mensaje"] != DBNull.Value) mSolicitudUsuario.Mensaje = row["Mensaje"].ToString();

                // The project and repass columns are read like the others. These include
                // idProyecto, which is a separate property from the IdProject set in
                // GetSolicitudesUsuarioParaPorcentaje.
                if (row["idProyecto"] != DBNull.Value) mSolicitudUsuario.idProyecto = Convert.ToInt32(row["idProyecto"]);
                if (row["NombreProyecto"] != DBNull.Value) mSolicitudUsuario.NombreProyecto = row["NombreProyecto"].ToString();
                if (row["TipoRepaso"] != DBNull.Value) mSolicitudUsuario.TipoRepaso = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Repaso)Enum.Parse(typeof(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Repaso), row["TipoRepaso"].ToString());
                if (row["IdRepaso"] != DBNull.Value) mSolicitudUsuario.IdRepaso = Convert.ToInt32(row["IdRepaso"]);

                return mSolicitudUsuario;
            }
            else
            {
                // A null row throws instead of returning null. The key lookups above return null
                // for "not found" and never pass a null row here.
                throw new ArgumentNullException("El Valor del registro especificado está vacio.");
            }
        }

        /// <summary>
        /// Builds the field list from the entity and hands it to InsertinBook, returning its
        /// result. It returns 0 when the entity is null or the table name is empty. NUM_DOC is not
        /// among the fields, so Id on the entity is not written.
        /// </summary>
        public int Insert(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                // A null entity skips everything and falls through to return 0, without throwing.
                if (SolicitudUsuario != null)
                {
                    List<CLS_FieldValues> lstFileds = new List<CLS_FieldValues>();
                    lstFileds.Add(new CLS_FieldValues("IdInterno", SolicitudUsuario.IdInterno, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText));
                    // DateTime.ToString() without a format uses the current culture, so the text
                    // handed over for each TypeDate field follows the thread's culture settings.
                    lstFileds.Add(new CLS_FieldValues("Fecha", SolicitudUsuario.Fecha.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDate));
                    // Enums are stored as their integer value in text form, which GetEntityObject
                    // reads back with Enum.Parse.
                    lstFileds.Add(new CLS_FieldValues("TipoComprobante", ((Int32)SolicitudUsuario.TipoComprobante).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));
                    lstFileds.Add(new CLS_FieldValues("TipoSolicitud", SolicitudUsuario.TipoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText));
                    lstFileds.Add(new CLS_FieldValues("FechaInicial", SolicitudUsuario.FechaInicial.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDate));
                    lstFileds.Add(new CLS_FieldValues("FechaFinal", SolicitudUsuario.FechaFinal.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDate));
                    lstFileds.Add(new CLS_FieldValues("ModoEnvio", ((Int32)SolicitudUsuario.ModoEnvio).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));
                    lstFileds.Add(new CLS_FieldValues("TotalComprobantes", SolicitudUsuario.TotalComprobantes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));
                    lstFileds.Add(new CLS_FieldValues("EstatusSolicitud", ((Int32)SolicitudUsuario.EstatusSolicitud).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));
                    lstFileds.Add(new CLS_FieldValues("Mensaje", SolicitudUsuario.Mensaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText));
                    lstFileds.Add(new CLS_FieldValues("Metadatos", SolicitudUsuario.Metadatos.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean));
                    lstFileds.Add(new CLS_FieldValues("CFDI", SolicitudUsuario.CFDI.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean));
                    lstFileds.Add(new CLS_FieldValues("CheckMetadatos", SolicitudUsuario.CheckMetadatos.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean));
                    lstFileds.Add(new CLS_FieldValues("CheckCFDI", SolicitudUsuario.CheckCFDI.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean));
                    lstFileds.Add(new CLS_FieldValues("CheckSolicitudesSAT", SolicitudUsuario.CheckSolicitudesSAT.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean));
                    lstFileds.Add(new CLS_FieldValues("PorcentajeDescarga", SolicitudUsuario.PorcentajeDescarga.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));

                    lstFileds.Add(new CLS_FieldValues("idProyecto", SolicitudUsuario.idProyecto.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));
                    // A blank NombreProyecto is stored as an empty string. IdInterno,
                    // TipoSolicitud and Mensaje are passed exactly as they are, including null.
                    lstFileds.Add(new CLS_FieldValues("NombreProyecto", string.IsNullOrWhiteSpace(SolicitudUsuario.NombreProyecto) ? "" : SolicitudUsuario.NombreProyecto.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText));
                    lstFileds.Add(new CLS_FieldValues("TipoRepaso", ((Int32)SolicitudUsuario.TipoRepaso).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));
                    lstFileds.Add(new CLS_FieldValues("IdRepaso", SolicitudUsuario.IdRepaso.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue));

                    // The table name acts only as a gate here; the insert itself is addressed by
                    // BookName.
                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        return CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, lstFileds, null, ConnectionString);
                    }
                }
            }
            catch (Exception e)
            {
                // The rethrow replaces the original exception with a plain Exception that carries
                // only the original message, so callers see neither the original type nor the
                // inner exception.
                throw new Exception(e.Message);
            }

            return 0;
        }

        /// <summary>
        /// Writes the same fields as Insert over the record identified by SolicitudUsuario.Id and
        /// returns UpdateinBook's result. It returns 0 for a null entity or an empty table name.
        /// </summary>
        public int Update(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                if (SolicitudUsuario != null)
                {
                    List<CLS_FieldValues> lstFileds = new List<CLS_FieldValues>
                    {
                    new CLS_FieldValues("IdInterno", SolicitudUsuario.IdInterno, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText),
                    new CLS_FieldValues("Fecha", SolicitudUsuario.Fecha.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDate),
                    new CLS_FieldValues("TipoComprobante", ((Int32)SolicitudUsuario.TipoComprobante).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue),
                    new CLS_FieldValues("TipoSolicitud", SolicitudUsuario.TipoSolicitud, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText),
                    new CLS_FieldValues("FechaInicial", SolicitudUsuario.FechaInicial.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDate),
                    new CLS_FieldValues("FechaFinal", SolicitudUsuario.FechaFinal.ToString().Trim(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeDate),
                    new CLS_FieldValues("ModoEnvio", ((Int32)SolicitudUsuario.ModoEnvio).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue),
                    new CLS_FieldValues("TotalComprobantes", SolicitudUsuario.TotalComprobantes.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue),
                    new CLS_FieldValues("EstatusSolicitud", ((Int32)SolicitudUsuario.EstatusSolicitud).ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue),
                    new CLS_FieldValues("Mensaje", SolicitudUsuario.Mensaje, CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText),
                    new CLS_FieldValues("Metadatos", SolicitudUsuario.Metadatos.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean),
                    new CLS_FieldValues("CFDI", SolicitudUsuario.CFDI.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean),
                    new CLS_FieldValues("CheckMetadatos",SolicitudUsuario.CheckMetadatos.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean),
                    new CLS_FieldValues("CheckCFDI", SolicitudUsuario.CheckCFDI.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean),
                    new CLS_FieldValues("CheckSolicitudesSAT", SolicitudUsuario.CheckSolicitudesSAT.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeBoolean),
                    new CLS_FieldValues("PorcentajeDescarga",SolicitudUsuario.PorcentajeDescarga.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue),

                    new CLS_FieldValues("idProyecto", SolicitudUsuario.idProyecto.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue),
                    new CLS_FieldValues("NombreProyecto",string.IsNullOrWhiteSpace(SolicitudUsuario.NombreProyecto) ? "" : SolicitudUsuario.NombreProyecto.ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeText),
                    new CLS_FieldValues("TipoRepaso",((Int32)SolicitudUsuario.TipoRepaso).ToString(),CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue),
                    new CLS_FieldValues("IdRepaso", SolicitudUsuario.IdRepaso.ToString(), CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.TypeValue)
                    };

                    // This is a second reference to the same list, not a copy.
                    List<CLS_FieldValues> lstFields = lstFileds;

                    if (!String.IsNullOrEmpty(HeaderTableName))
                    {
                        // The record key comes from SolicitudUsuario.Id, which GetEntityObject
                        // fills from NUM_DOC. An entity built without reading a row keeps whatever
                        // Id it was given.
                        return CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, lstFields, null, SolicitudUsuario.Id, ConnectionString);
                    }
                }
            }
            catch (Exception e)
            {
                throw new Exception(e.Message);
            }

            return 0;
        }

        /// <summary>
        /// Soft-deletes by negating NUM_DOC, so the row drops out of every query that requires
        /// NUM_DOC &gt; 0. For example, NUM_DOC 42 becomes -42. A second Delete(42) then matches no
        /// row, because no row still has NUM_DOC = 42.
        /// </summary>
        public int Delete(int Id)
        {
            MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
            string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

            // The batch ends with SELECT @@RowCount, and the method returns whatever
            // ExecuteNonQuery reports, converted to int. The table name is not checked for
            // emptiness before use.
            return Convert.ToInt32(SqlHelper.ExecuteNonQuery(String.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ",
                                                                           HeaderTableName,
                                                                           Id), ConnectionString));
        }
        
        /// <summary>
        /// Returns all live requests whose EstatusSolicitud is anything other than Completado. This
        /// is the complement of GetHistorial's filter.
        /// </summary>
        public DataTable GetSolicitudes()
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                StringBuilder squery = new StringBuilder();

                // Convert.ToInt16 on the enum member puts its numeric value in the SQL, matching
                // the integer form Insert stores.
                squery.AppendFormat("SELECT * FROM {0} WHERE {1} > 0 AND {2} <> {3}", HeaderTableName,
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.NUM_DOC,
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.EstatusSolicitud,
                    Convert.ToInt16(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));

                return SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("GetSolicitudes: " + e.Message);
            }
        }

        /// <summary>
        /// Builds the same query as GetSolicitudes and runs it on this instance's ConnectionString.
        /// ConnectionStringCentral is not read here.
        /// </summary>
        public DataTable GetSolicitudesCentral()
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                StringBuilder squery = new StringBuilder();

                squery.AppendFormat("SELECT * FROM {0} WHERE {1} > 0 AND {2} <> {3}", HeaderTableName,
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.NUM_DOC,
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.EstatusSolicitud,
                    Convert.ToInt16(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));

                return SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("GetSolicitudes: " + e.Message);
            }
        }
        /// <summary>
        /// The ConnectionString parameter hides the property, so both the table lookup and the
        /// query run against the database the caller passes. The caller's ProjectKey is attached to
        /// every returned row as a PROJECT_KEY column.
        /// </summary>
        public DataTable GetSolicitudesCorp(CLS_ProjectInfo ProjectInfo, string ConnectionString)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                StringBuilder squery = new StringBuilder();
                squery.AppendLine("DECLARE @PROJECT_KEY VARCHAR(50);");
                squery.AppendLine("DECLARE @PROJECT_NAME VARCHAR(150);");
                squery.AppendLine("DECLARE @PROJECT_ID INT;");

                // ProjectInfo must not be null; reading ProjectKey from null throws, and the catch
                // wraps the error with the method name.
                squery.AppendLine("SET @PROJECT_KEY = '" + EscapeSql(ProjectInfo.ProjectKey) + "';");

                // Unlike GetSolicitudes, this filters on the TipoSolicitud text rather than on
                // status, keeping live rows whose TipoSolicitud is not 'Metadatos', whatever their
                // status.
                squery.AppendFormat("SELECT *, @PROJECT_KEY AS PROJECT_KEY FROM {0} WHERE {1} > 0 AND {2} <> 'Metadatos'", HeaderTableName,
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.NUM_DOC, EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.TipoSolicitud);

                return SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("GetSolicitudesCorp: " + e.Message);
            }
        }
        /// <summary>
        /// Returns the completed live requests, adding the company name and the configured project
        /// code as PROJECT_NAME and PROJECT_ID columns on each row.
        /// </summary>
        public DataTable GetHistorial()
        {
            try
            {
                // This uses the MaestraDal field rather than a fresh instance, so the lookup runs
                // on whatever connection that field was last built with.
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                string NOMBRE_PROYECTO = string.Empty;

                CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CompaniaBAL cia = new CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                cia.ConnectionString = ConnectionString;
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo CompaniaInfo = cia.GetCompaniaInfo();
                // The company's RazonSocial is used when it is not blank; otherwise
                // NombreComercial is used, even if that is blank too.
                if (!string.IsNullOrWhiteSpace(CompaniaInfo.RazonSocial))
                    NOMBRE_PROYECTO = CompaniaInfo.RazonSocial;
                else
                    NOMBRE_PROYECTO = CompaniaInfo.NombreComercial;

                StringBuilder squery = new StringBuilder();
                squery.AppendLine("DECLARE @PROJECT_NAME NVARCHAR(150); SET @PROJECT_NAME = '" + EscapeSql(NOMBRE_PROYECTO) + "';");
                // ProjectCode is written as a quoted literal into an INT variable, which relies on
                // SQL Server converting the text. A non-numeric code makes the whole batch fail.
                squery.AppendLine("DECLARE @PROJECT_ID INT; SET @PROJECT_ID = '" + PROCNASA.GLOBAL.CONFIG.ProjectCode + "';");

                // EqualsCompletado is the exact opposite of the <> test in GetSolicitudes, so
                // together the two methods split the live rows.
                squery.AppendFormat("SELECT *, @PROJECT_NAME AS PROJECT_NAME, @PROJECT_ID AS PROJECT_ID FROM {0} " +
                   "WHERE {1} > 0 AND {2} = {3}", HeaderTableName,
                   EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.NUM_DOC,
                   EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.EstatusSolicitud,
                   Convert.ToInt16(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));

                return SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("GetHistorial: " + e.Message);
            }
        }

        /// <summary>
        /// Returns the completed live requests without the extra project columns, using the
        /// MaestraDal field for the lookup and this instance's ConnectionString for the query.
        /// </summary>
        public DataTable GetHistorialCentral()
        {
            try
            {
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                StringBuilder squery = new StringBuilder();

                squery.AppendFormat("SELECT * FROM {0} " +
                   "WHERE {1} > 0 AND {2} = {3}", HeaderTableName,
                   EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.NUM_DOC,
                   EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.EstatusSolicitud,
                   Convert.ToInt16(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado));

                return SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("GetHistorial: " + e.Message);
            }
        }

        /// <summary>
        /// Returns the completed live requests from the database the caller passes, adding the
        /// caller's ProjectKey as a PROJECT_KEY column. The (short) cast yields the same number
        /// that Convert.ToInt16 gives in the other history queries.
        /// </summary>
        public DataTable GetHistorialCorp(CLS_ProjectInfo ProjectInfo, string ConnectionString)
        {
            try
            {

                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                StringBuilder squery = new StringBuilder();
                squery.AppendLine("DECLARE @PROJECT_KEY VARCHAR(50);");
                squery.AppendLine("DECLARE @PROJECT_NAME VARCHAR(150);");
                squery.AppendLine("DECLARE @PROJECT_ID INT;");

                squery.AppendLine("SET @PROJECT_KEY = '" + EscapeSql(ProjectInfo.ProjectKey) + "';");

                squery.AppendFormat("SELECT *, @PROJECT_KEY AS PROJECT_KEY FROM {0} " +
                   "WHERE {1} > 0 AND {2} = {3} ", HeaderTableName,
                   EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.NUM_DOC,
                   EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.EstatusSolicitud,
                   (short)EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud.Completado);

                return SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
            }
            catch (Exception e)
            {
                throw new Exception("GetHistorialCorp: " + e.Message);
            }
        }

        /// <summary>
        /// Returns the live rows with the given IdInterno as a reduced, renamed column set. It
        /// returns null when the table name is empty. Both the lookup and the query use the
        /// ConnectionString parameter, which hides the property.
        /// </summary>
        public DataTable getSolicitudesInfo(string idGenerico, string ConnectionString)
        {
            DataTable ret = null;
            try
            {
                string HeaderTableName = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString }.GetHeaderTableName(BookName);
                if (!string.IsNullOrEmpty(HeaderTableName))
                {
                    // The columns come back under aliases: IdInterno as IdSolicitud, Fecha as
                    // FechaSolicitud, TipoComprobante as RFCEmisor and EstatusSolicitud as
                    // EstatusAuditaNET. Callers must read them by those names.
                    ret = SqlHelper.ExecuteDatatable(
                                string.Format("select IdInterno as IdSolicitud,Fecha as FechaSolicitud,TipoComprobante as RFCEmisor, FechaInicial,FechaFinal,EstatusSolicitud as EstatusAuditaNET from {0} where NUM_DOC>0 AND IdInterno='{1}'", 
                                    HeaderTableName,
                                    EscapeSql(idGenerico)),
                ConnectionString, 999
                    );
                }
                return ret;

            }
            catch (Exception exc)
            {
                // This overload passes the caught exception as the inner exception. The message is
                // the literal text, with {0} left unfilled, rather than the original message.
                throw new Exception("getSolicitudesInfo:{0}", exc);
            }
        }

        /// <summary>
        /// Looks up a record by IdInterno like GetEntityObject(string), but skips soft-deleted
        /// rows. It returns null when nothing matches or the table name is empty.
        /// </summary>
        public EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info getSolicitudUsuarioInfobyId(string idGenerico)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                if (!String.IsNullOrEmpty(HeaderTableName))
                {
                    DataTable dtDetailHeader = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0} WHERE IdInterno = '{1}' and NUM_DOC>0",
                                                                     HeaderTableName,
                                                                     EscapeSql(idGenerico)), ConnectionString);

                    if (dtDetailHeader != null && dtDetailHeader.Rows.Count > 0)
                    {
                        return GetEntityObject(dtDetailHeader.Rows[0]);
                    }
                }

                return null;
            }
            catch (Exception e)
            {
                throw new Exception("getSolicitudUsuarioInfobyId: " + e.Message);
            }
        }

        /// <summary>
        /// Reads the DBPROJECTS row for the given PROJECTID from the corporate database, then
        /// builds a SQL connection string from that project's Ebook server, user, password and
        /// database.
        /// </summary>
        public string getProjectsMinetraCorp(int projectID)
        {
            try
            {
                DataTable dtprojects = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM DBPROJECTS WHERE PROJECTID={0}", projectID),
                        PROCNASA.GLOBAL.CONFIG_CORP.DbMinetraConnectionString, 999);

                CoreFoundation.Chk_Net.BusinessLayer.CLS_Project bProject = new CoreFoundation.Chk_Net.BusinessLayer.CLS_Project();
                // Rows[0] throws when no project has that ID, and the catch then wraps the error.
                // GetEntityObjectDecrypt supplies the Ebook connection parts used on the next
                // line.
                CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo projectinfo = bProject.GetEntityObjectDecrypt(dtprojects.Rows[0]);

                return SqlHelper.BuildSQLConnectionString(projectinfo.EbookServer, projectinfo.EbookUser, projectinfo.EbookPassword, projectinfo.EbookDatabase);
            }
            catch (Exception e)
            {
                // As in getSolicitudesInfo, the original exception becomes the inner exception and
                // the message keeps its literal {0}.
                throw new Exception("getProjectsMinetraCorp: {0}", e);
            }
        }

        /// <summary>
        /// Counts metadata UUIDs that have a matching master record. It limits them to those where
        /// the company's RFC is the emitter or the receiver, depending on TipoComprobante, and to
        /// those whose emission date falls between the two dates.
        /// </summary>
        public int GetCountImportedMetadata(DateTime FechaInicial , DateTime FechaFinal , int TipoComprobante)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA();
                MaestraDal.ConnectionString = ConnectionString;

                CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CompaniaBAL bCompania = new CoreFoundation.eBOOK.BusinessLayer.DefaultBooks.CLS_CompaniaBAL();
                bCompania.ConnectionString = ConnectionString;
                CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo companiaInfo = bCompania.GetCompaniaInfo();

                // Two other books are resolved through the same CLS_MAESTRA: gMetadatosSAT is
                // aliased as M and gMaestraSAT as MA in the query.
                string HeaderTablenameEncabezadoCFDFactura = MaestraDal.GetHeaderTableName("gMetadatosSAT");
                string HeaderTablenameEncabezadoFactura = MaestraDal.GetHeaderTableName("gMaestraSAT");

                StringBuilder squery = new StringBuilder();
                squery.AppendLine(String.Format("SELECT COUNT(M.{0}) AS REGISTROS FROM {1} AS M ", NombreCampos.gMetadatosSAT.UUID, HeaderTablenameEncabezadoCFDFactura));
                squery.AppendLine(String.Format("INNER JOIN {0} AS MA ", HeaderTablenameEncabezadoFactura));
                // COLLATE DATABASE_DEFAULT on both sides makes the UUID comparison use one
                // collation, so columns whose collations differ can still be joined.
                squery.AppendLine(String.Format("ON M.{0} COLLATE DATABASE_DEFAULT = MA.{1} COLLATE DATABASE_DEFAULT ", NombreCampos.gMetadatosSAT.UUID, NombreCampos.gMaestraSAT.UUIDSAT));
                // The NUM_DOC > 0 tests sit in the ON clause, so soft-deleted rows on either side
                // never join.
                squery.AppendLine(String.Format("AND M.{0} > 0 ", NOMBRECAMPOS.NUM_DOC));
                squery.AppendLine(String.Format("AND MA.{0} > 0 ", NOMBRECAMPOS.NUM_DOC));
                squery.AppendLine("WHERE ");

                // Emitido matches the company RFC against the master's emitter RFC, and Recibido
                // against its receiver RFC. Both sides are trimmed, so padded values still match.
                switch (TipoComprobante)
                {
                    case (int)EntityObjects.DataLayer.CoreEncabezadoCFDIFactura.Tipos_de_Comprobante.Emitido:
                        squery.AppendLine(String.Format("LTRIM(RTRIM(MA.{0})) = '{1}' ", NombreCampos.gMaestraSAT.RFCEmisorSAT, EscapeSql(companiaInfo.Rfc)));
                        break;
                    case (int)EntityObjects.DataLayer.CoreEncabezadoCFDIFactura.Tipos_de_Comprobante.Recibido:
                        squery.AppendLine(String.Format("LTRIM(RTRIM(MA.{0})) = '{1}' ", NombreCampos.gMaestraSAT.RFCReceptorSAT, EscapeSql(companiaInfo.Rfc)));
                        break;
                    default:
                        // Any other TipoComprobante value throws before a query runs, and the
                        // catch rewraps it with the method name.
                        throw new Exception("Tipo de comprobante no valido.");
                }

                // The "s" format writes dates as yyyy-MM-ddTHH:mm:ss, and BETWEEN includes both
                // ends. A FechaFinal at 00:00:00 therefore leaves out rows emitted later on that
                // same day.
                squery.AppendLine(String.Format("AND M.{0} BETWEEN '{1}' AND '{2}'", NombreCampos.gMetadatosSAT.FechaEmision , FechaInicial.ToString("s"), FechaFinal.ToString("s")));
                DataTable dtResult = SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);

                // REGISTROS holds the COUNT from the single result row. The method returns 0 only
                // when no table or row comes back.
                if (dtResult != null && dtResult.Rows.Count > 0)
                    return Convert.ToInt32(dtResult.Rows[0]["REGISTROS"]);

                return 0;
            }
            catch(Exception e)
            {
                throw new Exception("GetCountImportedMetadata: " + e.Message);
            }
        }

        /// <summary>
        /// Static, so it uses the passed connection string and the constant BookName. It sets
        /// TipoSolicitud to the CFDI member's name and TotalComprobantes to NumeroCFDIs on every
        /// row whose IdInterno equals IdSolicitudUsuario.
        /// </summary>
        public static int UpdateTipoSolicitud(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_SolicitudInfo SolicitudInfo, string ConnectionString)
        {
            try
            {
                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                // A missing table name throws here, rather than returning 0 as Insert and Update
                // do.
                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se ha obtenido el book de encabezado");

                // The enum member is formatted by name inside quotes, while NumeroCFDIs is
                // inserted unquoted as a number.
                int result = SqlHelper.ExecuteNonQuery("UPDATE " + HeaderTableName + String.Format(" SET {0} = ", EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.TipoSolicitud) +
                    String.Format("'{0}', {1} = {2} WHERE {3} = '{4}'", EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI, EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.TotalComprobantes, SolicitudInfo.NumeroCFDIs, EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.IdInterno, EscapeSql(SolicitudInfo.IdSolicitudUsuario)), ConnectionString);

                // It returns 1 whenever the statement runs without error, however many rows were
                // updated, including none.
                return 1;
            }
            catch (Exception e)
            {
                throw new Exception("UpdateTipoSolicitud: " + e.Message);
            }
        }

        /// <summary>
        /// Finds live CFDI-type requests that asked for metadata whose metadata check is still
        /// false and whose status is not 1. Results are ordered by NUM_DOC from highest to lowest,
        /// and the table name lookup and query use the ConnectionString parameter.
        /// </summary>
        public List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> GetSolicitudUsuarioMetadata(string ConnectionString)
        {
            try
            {
                List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> ListInfo = new List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info>();

                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro encabezado");

                StringBuilder squery = new StringBuilder();

                squery.AppendLine("SELECT * FROM " + HeaderTableName);
                squery.AppendLine(String.Format("WHERE {0} > 0", NOMBRECAMPOS.NUM_DOC)); //NUM_DOC > 0
                // Formatting the enum member into the string writes its name, which is compared as
                // text with TipoSolicitud.
                squery.AppendLine(String.Format("AND {0} = '{1}'", EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.TipoSolicitud, EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Tipo_Solicitud.CFDI)); //TipoSolicitud = CFDI
                // The text literals 'true' and 'false' are compared against the flag columns,
                // relying on SQL Server converting them the same way bit values convert.
                squery.AppendLine("AND Metadatos = 'true'");
                squery.AppendLine("AND CheckMetadatos = 'false'");
                squery.AppendLine(String.Format("AND {0} <> {1}", EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.EstatusSolicitud, 1));
                squery.AppendLine(String.Format("ORDER BY {0} DESC", NOMBRECAMPOS.NUM_DOC)); //NUM_DOC DESC

                DataTable dtResult = SqlHelper.ExecuteDatatable(squery.ToString(), ConnectionString);
                // An empty result gives null rather than an empty list; any failure is rethrown
                // by the catch below.
                if (dtResult == null || dtResult.Rows.Count < 1)
                {
                    return null;
                }

                // Each row goes through GetEntityObject, so a row with a null in any required
                // column still converts; that property simply keeps its default.
                foreach (DataRow row in dtResult.Rows)
                {
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudInfo = GetEntityObject(row);
                    ListInfo.Add(SolicitudInfo);
                }

                return ListInfo;
            }
            catch (Exception e)
            {
                throw new Exception("GetSolicitudUsuarioMetadata: " + e.Message);
            }
        }

        /// <summary>
        /// Returns every live request as an entity and throws when the table name cannot be found.
        /// </summary>
        public List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> GetSolicitudesUsuario()
        {
            try
            {
                List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> ListInfo = new List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info>();

                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro el encabezado del Book");

                StringBuilder SQL = new StringBuilder();
                SQL.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0");

                DataTable dtResult = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);

                // Unlike the other list readers, this returns an empty list when no rows match.
                // There is no null check on the table here.
                foreach (DataRow row in dtResult.Rows)
                {
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudInfo = GetEntityObject(row);
                    ListInfo.Add(SolicitudInfo);
                }

                return ListInfo;
            }
            catch (Exception e)
            {
                throw new Exception("GetSolicitudesUsuario: " + e.Message);
            }
        }

        /// <summary>
        /// Checks whether a live request already exists for the same date range and
        /// TipoComprobante. If one does, it copies that row's status onto the passed entity, sets
        /// its TipoSolicitud to "CFDI" and returns true.
        /// </summary>
        public bool VerificarExistenciaEnBaseLocal(EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudUsuario)
        {
            try
            {
                DateTime Fechainicial = SolicitudUsuario.FechaInicial;
                DateTime Fechafinal = SolicitudUsuario.FechaFinal;

                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro encabezado");

                // The range is matched exactly against the start of FechaInicial's day and the
                // last second of FechaFinal's day. For example, a FechaInicial at 14:30 is
                // compared as that day at 00:00:00, so a stored row must hold exactly those two
                // boundary times to match.
                DataTable dt = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE {1} > 0 AND {2} = '{3}' AND {4} = '{5}' AND {6} = '{7}'",
                    HeaderTableName, NOMBRECAMPOS.NUM_DOC, EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.FechaInicial, 
                    Fechainicial.ToString("yyyy-MM-dd 00:00:00"), EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.FechaFinal,
                    Fechafinal.ToString("yyyy-MM-dd 23:59:59"), EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.TipoComprobante,
                    (Int32)SolicitudUsuario.TipoComprobante) , ConnectionString);

                // When several rows match, only the first row's status is used.
                if(dt.Rows.Count >= 1)
                {
                    // This changes the caller's object in place: EstatusSolicitud is parsed from
                    // the stored integer text, and TipoSolicitud is overwritten whatever it held
                    // before.
                    SolicitudUsuario.EstatusSolicitud = (EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Estatus_Solicitud)Convert.ToInt32(dt.Rows[0]["EstatusSolicitud"].ToString());
                    SolicitudUsuario.TipoSolicitud = "CFDI";
                    return true;
                }
                return false;

            }
            catch(Exception e)
            {
                throw new Exception("VerificarExistenciaEnBaseLocal: " + e.Message);
            }
        }

        /// <summary>
        /// Lists live requests ready for counting, as entities, using this instance's
        /// ConnectionString.
        /// </summary>
        public List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> GetSolicitudesUsuarioParaConteo()
        {
            try
            {
                List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> ListInfo = new List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info>();

                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se encontro encabezado");

                StringBuilder SQL = new StringBuilder();
                SQL.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0");
                // Requests that have both kinds of download and checked metadata, but where
                // neither the CFDI check nor the SAT request check is done yet. An empty result
                // yields null.
                SQL.AppendLine("AND CFDI = 'true'");
                SQL.AppendLine("AND Metadatos = 'true'");
                SQL.AppendLine("AND CheckMetadatos = 'true'");
                SQL.AppendLine("AND CheckCFDI = 'false'");
                SQL.AppendLine("AND CheckSolicitudesSAT = 'false'");

                DataTable dtResult = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);
                // Both a null table and zero rows return null, so callers must check for null
                // before iterating.
                if (dtResult == null || dtResult.Rows.Count <= 0) { return null; }

                foreach (DataRow row in dtResult.Rows)
                {
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudInfo = GetEntityObject(row);
                    ListInfo.Add(SolicitudInfo);
                }

                return ListInfo;
            }
            catch (Exception e)
            {
                throw new Exception("GetSolicitudesUsuarioParaConteo: " + e.Message);
            }
        }

        /// <summary>
        /// Lists live CFDI requests whose metadata and SAT request checks are done, whose download
        /// is below 100 percent and which have no Mensaje. It tags each result with the given
        /// project ID.
        /// </summary>
        public List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> GetSolicitudesUsuarioParaPorcentaje(int IdProject)
        {
            try
            {
                // The threshold is formatted straight into the SQL. The whole number 100 has no
                // decimal separator, so the text does not depend on culture.
                double Porcentaje = 100;
                List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info> ListInfo = new List<EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info>();

                CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal = new CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA { ConnectionString = ConnectionString };
                string HeaderTableName = MaestraDal.GetHeaderTableName(BookName);

                if (string.IsNullOrWhiteSpace(HeaderTableName))
                    throw new Exception("No se obtuvo el encabezado del book");

                StringBuilder SQL = new StringBuilder();
                SQL.AppendLine("SELECT * FROM " + HeaderTableName + " WHERE NUM_DOC > 0");
                SQL.AppendLine("AND CFDI = 'true'");
                SQL.AppendLine("AND Metadatos = 'true'");
                SQL.AppendLine("AND CheckMetadatos = 'true'");
                SQL.AppendLine("AND CheckSolicitudesSAT = 'true'");
                // The strict < comparison excludes a request at exactly 100. For example, 99.5 is
                // listed but 100 is not.
                SQL.AppendLine(string.Format("AND {0} < {1}", EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.PorcentajeDescarga , Porcentaje));
                SQL.AppendLine("AND TipoSolicitud = 'CFDI'");
                // Any non-null Mensaje, even an empty string, takes the request out of this list.
                SQL.AppendLine(string.Format("AND {0} IS NULL", EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info.Fields.Mensaje));

                DataTable dtResult = SqlHelper.ExecuteDatatable(SQL.ToString(), ConnectionString);

                if (dtResult == null || dtResult.Rows.Count <= 0) { return null; }

                foreach (DataRow row in dtResult.Rows)
                {
                    EntityObjects.SATWSProcess.CLS_SolicitudUsuario_Info SolicitudInfo = GetEntityObject(row);
                    // IdProject comes from the argument, not from the row. It is set after
                    // mapping, so it overrides anything GetEntityObject left in it.
                    SolicitudInfo.IdProject = IdProject;
                    ListInfo.Add(SolicitudInfo);
                }

                return ListInfo;
            }
            catch (Exception e)
            {
                throw new Exception("GetSolicitudesUsuarioParaPorcentaje: " + e.Message);
            }
        }
    }
}
