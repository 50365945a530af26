/*
 * Reads and writes route rows of the "rutasolicitudes" book, each pairing a status and result with
 * an action, a priority and retry counts, and maps each row to CLS_rutasolicitudesInfo. The
 * constructor resolves the physical table name once through CLS_MAESTRA, and most queries splice
 * that name into their SQL. Lookups pick a route by status, or by the control row of a request;
 * two methods instead ask stored procedures for the next action. Writes go through
 * Functions.InsertinBook and UpdateinBook, Delete hides rows by negating NUM_DOC, and two methods
 * only return SQL text for a next-step script.
 */
using System;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using System.Collections.Generic;
using static LORVAVEX.EVRERA.GLOBAL;
using SATProcessCore.EntityObjects.Enums;
using System.Collections;
using System.Text;



namespace SATProcessCore.DataLayer.SATWSProcess
{
    /// <summary>
    /// Route rows are matched on estatus, accion, resultado and prioridad; NUM_DOC is the row key
    /// and turns negative once Delete has run on it.
    /// </summary>
    public class CLS_rutasolicitudesDAL
    {
        #region "Properties "

        /// <summary>
        /// Used by the constructor to turn BookName into the physical table name stored in
        /// HeaderTableName.
        /// </summary>
        private CLS_MAESTRA MaestraDal;
        public string ConnectionString { get; set; }
        public const string BookName = "rutasolicitudes";
        /// <summary>
        /// Filled by the constructor; while it is empty, Insert and Update write nothing and return
        /// 0, and every SELECT built here names no table.
        /// </summary>
        public string HeaderTableName = String.Empty;
        /// <summary>
        /// Static, so one lock is shared by every instance in the process; the row lookups, Insert,
        /// Update and Delete serialize on it, while both GetNextStep overloads and the script
        /// builders do not take it.
        /// </summary>
        private static readonly object LockObject = new object();
        readonly string SP_NEXT_STEP = "SATProcess_NextStep";

        #endregion "Properties "

        #region "Constructors "
        /// <summary>
        /// A null, empty or whitespace argument falls back to CONFIG.SystemConnectionString; both
        /// branches then build CLS_MAESTRA on the chosen string.
        /// </summary>
        public CLS_rutasolicitudesDAL(string ConnectionString = "")
        {
            if (string.IsNullOrWhiteSpace(ConnectionString))
            {
                this.ConnectionString = CONFIG.SystemConnectionString;
                MaestraDal = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            }
            else
            {
                this.ConnectionString = ConnectionString;
                MaestraDal = new CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            }
            // Resolved once here, so setting ConnectionString later changes where queries run but
            // not which table name they use.
            HeaderTableName = MaestraDal.GetHeaderTableName(BookName);
        }
        #endregion "Constructors "


        #region "metodos adicionales"

        public CLS_rutasolicitudesInfo GetEntityObject(CLS_EstatusInfo.valEstatus estatus)
        {
            try
            {
                lock (LockObject)
                {
                    // The status goes in by its integer value, as Insert and Update write it; only
                    // the first matching row is returned, and null when none exists.
                    var dt = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE estatus = '{(int)estatus}';", ConnectionString);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                    return null;
                }
            }
            catch (Exception ex)
            {
                // Only the message is kept, prefixed with the method name; the original exception
                // is not passed on as the inner exception, unlike in the GetNextStep overloads.
                throw new Exception(nameof(GetEntityObject) + ": " + ex.Message);
            }
        }

        /// <summary>
        /// Each column is optional: a DBNull leaves the matching property at its default, so a row
        /// with a null prioridad maps to 0.
        /// </summary>
        private CLS_rutasolicitudesInfo GetEntityObject(DataRow row)
        {
            if (row != null)
            {
                var Entity = new CLS_rutasolicitudesInfo();
                if (row["NUM_DOC"] != DBNull.Value)
                    Entity.Id = Convert.ToInt32(row["NUM_DOC"]);
                if (row["estatus"] != DBNull.Value)
                    Entity.Estatus = (CLS_EstatusInfo.valEstatus)Enum.Parse(typeof(CLS_EstatusInfo.valEstatus), row["estatus"].ToString());
                if (row["accion"] != DBNull.Value)
                    Entity.Accion = (Acciones)Enum.Parse(typeof(Acciones), row["accion"].ToString());
                if (row["prioridad"] != DBNull.Value)
                    Entity.Prioridad = Convert.ToDouble(row["prioridad"]);
                if (row["resultado"] != DBNull.Value)
                    Entity.Resultado = row["resultado"].ToString();
                if (row["Tipo_Intento"] != DBNull.Value)
                    Entity.TipoIntento = Convert.ToInt32(row["Tipo_Intento"]);
                if (row["Total_Intentos"] != DBNull.Value)
                    Entity.TotalIntentos = Convert.ToInt32(row["Total_Intentos"]);
                return Entity;
            }
            else throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }

        /// <summary>
        /// Runs a single T-SQL batch that picks a route from the request's control row; only the
        /// first returned row is mapped, and null comes back when no route matches.
        /// </summary>
        public CLS_rutasolicitudesInfo getEntityStatus(string idsolicitud, int estatus)
        {
            try
            {
                lock (LockObject)
                {
                    // The control table name is resolved on every call, unlike HeaderTableName,
                    // which is resolved once in the constructor.
                    string HeaderTable = new CLS_MAESTRA() { ConnectionString = ConnectionString }.GetHeaderTableName("controlsolicitud");
                    StringBuilder sql = new StringBuilder();
                    sql.AppendLine("Declare @estatus Int");
                    sql.AppendLine("Declare @accion Int");
                    sql.AppendLine("Declare @idsolictud varchar(50)");
                    sql.AppendLine("Declare @prioridad int");
                    // Single quotes are doubled so the id stays inside the string literal, and a
                    // null id is sent as an empty string.
                    sql.AppendLine("set @idsolictud='" + (idsolicitud ?? string.Empty).Replace("'", "''") + "'");
                    sql.AppendLine($"set @estatus='{estatus}'");
                    // Copies the control row's accion and estatusA into variables and keeps its
                    // intentos in @prioridad, so that count decides which branch runs below.
                    sql.AppendLine("select @accion=accion,@estatus=estatusA, @prioridad=intentos from " + HeaderTable + " where idsolicitud=@idsolictud and estatusA=@estatus");
                    sql.AppendLine("if(select COUNT(NUM_DOC) from " + HeaderTable + " where idsolicitud=@idsolictud and estatusA=@estatus)>0");
                    sql.AppendLine("begin");
                    // With at least one attempt recorded, the batch finds the priority of the
                    // route for this status and action and returns the route one priority higher:
                    // a route at priority 2 leads to the route at priority 3 of the same status.
                    sql.AppendLine("if(@prioridad)>0");
                    sql.AppendLine("begin");
                    sql.AppendLine("select @prioridad=prioridad from " + HeaderTableName + " WHERE estatus=@estatus and accion=@accion");
                    sql.AppendLine("set @prioridad=@prioridad+1");
                    sql.AppendLine("select NUM_DOC,estatus,estatusN,accion,resultado,prioridad,intentos,Tipo_Intento,Total_Intentos from " + HeaderTableName + " where estatus=@estatus and prioridad=@prioridad");
                    sql.AppendLine("end");
                    sql.AppendLine("else");
                    sql.AppendLine("begin");
                    // With no attempts recorded, the route for the same status and action is
                    // returned unchanged.
                    sql.AppendLine("select NUM_DOC,estatus,estatusN,accion,resultado,prioridad,intentos,Tipo_Intento,Total_Intentos from " + HeaderTableName + " where @estatus=estatus and @accion=accion");
                    sql.AppendLine("end");
                    sql.AppendLine("end");
                    sql.AppendLine("else");
                    sql.AppendLine("begin");
                    // With no control row for this request and status, every route for the status
                    // that Delete has not soft-deleted comes back and only the first row is used,
                    // so the order the table returns decides the result.
                    sql.AppendLine("select * from " + HeaderTableName + " where @estatus=estatus and NUM_DOC > 0");
                    sql.AppendLine("end");
                    var dt = SqlHelper.ExecuteDatatable(sql.ToString(), ConnectionString);
                    // A null table and an empty table both end in null below.
                    if (dt != null && dt.Rows.Count > 0)
                    {

                        return GetEntityObject(dt.Rows[0]);

                    }
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(nameof(getEntityStatus) + ": " + ex.Message);
            }
        }

        /// <summary>
        /// A null or empty UUID is sent as an empty string; the value in the first column of the
        /// first row becomes the action, and an empty result gives Acciones.Nada.
        /// </summary>
        public Acciones GetNextStep(string UUIDSolicitud)
        {
            try
            {
                Hashtable parameters = new Hashtable();
                parameters["@UUID_SAT"] = string.IsNullOrEmpty(UUIDSolicitud) ? string.Empty : UUIDSolicitud;
                System.Data.DataTable Lista = SqlHelper.GetTableFromStoredProcedure("usp_RPT_SATPROCESS_NEXTSTEP", parameters, ConnectionString, 999);
                if (Lista.Rows.Count > 0)
                {
                    // The cell goes through ToString and then Convert.ToInt32, so a NULL cell
                    // becomes empty text, and the resulting FormatException surfaces as the
                    // wrapped exception below.
                    return (Acciones)Convert.ToInt32(Lista.Rows[0][0].ToString());
                }
                else
                {
                    return Acciones.Nada;
                }
            }
            catch (Exception ex)
            {
                // Unlike the row lookups, the original exception is kept as the inner exception.
                throw new Exception(nameof(GetNextStep) + ": " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Obtiene la Acción a ejecutar de acuerdo al Estatus de la Solicitud SAT y al Nivel de División
        /// </summary>
        public Acciones GetNextStep(CLS_SolicitudInfo solicitudSAT)
        {
            try
            {
                // A null solicitudSAT throws on the next line and reaches the caller wrapped by
                // the catch below; the request's date, status and division level go to the
                // procedure as they are.
                Hashtable parameters = new Hashtable();
                parameters["@SOLICITUD_SAT"] = string.IsNullOrEmpty(solicitudSAT.IdSolicitud) ? string.Empty : solicitudSAT.IdSolicitud;
                parameters["@FECHA_SOLICITUD"] = solicitudSAT.FechaSolicitud;
                parameters["@ESTATUS_SOLICITUD"] = solicitudSAT.Status;
                parameters["@NIVEL_DIVISION"] = solicitudSAT.NivelDivision;
                System.Data.DataTable Lista = SqlHelper.GetTableFromStoredProcedure("usp_RPT_GETNEXTSTEP", parameters, ConnectionString, 999);
                if (Lista.Rows.Count > 0)
                {
                    // As in the UUID overload, the first column of the first row is the action and
                    // an empty result gives Acciones.Nada.
                    return (Acciones)Convert.ToInt32(Lista.Rows[0][0].ToString());
                }
                else
                {
                    return Acciones.Nada;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(nameof(GetNextStep) + ": " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns the first route that has not been deleted and has the given status; with several
        /// such routes, the order the table returns decides which one comes back.
        /// </summary>
        public CLS_rutasolicitudesInfo getNextStep(SolicitudSAT.Status estatusA)
        {
            try
            {
                lock (LockObject)
                {
                    // NUM_DOC > 0 leaves out routes soft-deleted by Delete. The status is compared
                    // as its integer value, as in GetEntityObject(estatus).
                    var dt = SqlHelper.ExecuteDatatable($"SELECT * FROM {HeaderTableName} WHERE NUM_DOC > 0 AND estatus = {((int)estatusA)}", ConnectionString, 999);
                    if (dt != null && dt.Rows.Count > 0)
                    {
                        return GetEntityObject(dt.Rows[0]);
                    }
                    return null;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(nameof(getNextStep) + ": " + ex.Message);
            }
        }

        #endregion "metodos adicionales"


        #region "Variables de Configuración y métodos"

        /// <summary>
        /// Returns what InsertinBook reports; 0 means the entity was null or the table name could
        /// not be resolved.
        /// </summary>
        public int Insert(CLS_rutasolicitudesInfo rutasolicitudes)
        {
            try
            {
                lock (LockObject)
                {
                    if (rutasolicitudes != null)
                    {
                        List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                        // Both enums are stored as their integer text, which is the form the row
                        // lookups compare against and Enum.Parse reads back.
                        Fields.Add(new CLS_FieldValues("estatus", ((int)rutasolicitudes.Estatus).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        Fields.Add(new CLS_FieldValues("accion", ((int)rutasolicitudes.Accion).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                        Fields.Add(new CLS_FieldValues("prioridad", rutasolicitudes.Prioridad.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        Fields.Add(new CLS_FieldValues("resultado", rutasolicitudes.Resultado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                        Fields.Add(new CLS_FieldValues("Tipo_Intento", string.Format("{0}", rutasolicitudes.TipoIntento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        Fields.Add(new CLS_FieldValues("Total_Intentos", string.Format("{0}", rutasolicitudes.TotalIntentos), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        if (!string.IsNullOrEmpty(HeaderTableName))
                        {
                            return Functions.InsertinBook(BookName, Fields, null, ConnectionString);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Only the message survives the rethrow; the exception type and stack trace of the
                // failure are lost.
                throw new Exception(ex.Message);
            }
            return 0;
        }

        /// <summary>
        /// Rewrites the columns of the row whose NUM_DOC equals rutasolicitudes.Id; as with Insert,
        /// 0 means nothing was written.
        /// </summary>
        public int Update(CLS_rutasolicitudesInfo rutasolicitudes)
        {
            try
            {
                lock (LockObject)
                {
                    if (rutasolicitudes != null)
                    {
                        List<CLS_FieldValues> Fields = new List<CLS_FieldValues>();
                        Fields.Add(new CLS_FieldValues("estatus", ((int)rutasolicitudes.Estatus).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        Fields.Add(new CLS_FieldValues("accion", ((int)rutasolicitudes.Accion).ToString(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        Fields.Add(new CLS_FieldValues("prioridad", rutasolicitudes.Prioridad.ToString().Trim(), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        Fields.Add(new CLS_FieldValues("resultado", rutasolicitudes.Resultado, LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Text));
                        Fields.Add(new CLS_FieldValues("Tipo_Intento", string.Format("{0}", rutasolicitudes.TipoIntento), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));
                        Fields.Add(new CLS_FieldValues("Total_Intentos", string.Format("{0}", rutasolicitudes.TotalIntentos), LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.ModEnums.FieldType.Numero));

                        if (!string.IsNullOrEmpty(HeaderTableName))
                        {
                            // Id must be the row's current NUM_DOC: after Delete the key is
                            // negative, so the old positive Id no longer matches.
                            return Functions.UpdateinBook(BookName, Fields, null, rutasolicitudes.Id, ConnectionString);
                        }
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
        /// Not wrapped in try/catch, so database errors reach the caller unchanged; the count
        /// returned is whatever SqlHelper.ExecuteNonQuery reports, converted to int.
        /// </summary>
        public int Delete(int Id)
        {
            lock (LockObject)
            {
                // Negating the key keeps the row but hides it from queries that filter on NUM_DOC
                // > 0: key 42 becomes -42, a second call with 42 matches nothing, and a call with
                // -42 turns it back into 42.
                return Convert.ToInt32(SqlHelper.ExecuteNonQuery($"UPDATE {HeaderTableName} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {Id}; SELECT @@RowCount ", ConnectionString));
            }
        }

        public string GetNextStepScript()
        {
            CLS_MAESTRA MaestraDal = new CLS_MAESTRA() { ConnectionString = ConnectionString };
            string rutasolicitudesTable = MaestraDal.GetHeaderTableName(CLS_rutasolicitudesDAL.BookName);
            string controlSolicitudTable = MaestraDal.GetHeaderTableName("controlsolicitud");

            StringBuilder sql = new StringBuilder();
            sql.AppendLine("DECLARE @LAST_STATUS INT");
            sql.AppendLine("DECLARE @LAST_RESULT NVARCHAR(50)");
            sql.AppendLine("DECLARE @LAST_ACTION INT");
            sql.AppendLine("DECLARE @EXECUTE_ACTION INT");
            // When several control rows share the id, SELECT assignment leaves the variables
            // holding the values of the last row the server processes.
            sql.AppendLine("SELECT");
            sql.AppendLine("  @LAST_STATUS = [estatusA],");
            sql.AppendLine("  @LAST_RESULT = [resultado],");
            sql.AppendLine("  @LAST_ACTION = [accion]");
            sql.AppendLine($"FROM {controlSolicitudTable}");
            sql.AppendLine("WHERE idSolicitud = @UUID_SAT");
            sql.AppendLine($"SELECT accion AS NEXT_ACTION FROM {rutasolicitudesTable}");
            // ISNULL on both sides lets a NULL result in the control row match a NULL result in a
            // route, which a plain equality would never match.
            sql.AppendLine("WHERE ISNULL(resultado, '') = ISNULL(@LAST_RESULT, '')");
            sql.AppendLine("AND ISNULL(estatus,'') = ISNULL(@LAST_STATUS, '')");
            return sql.ToString();
        }

        /// <summary>
        /// Fills a script kept as a project resource: each $BOOK_CONTROL$ and $BOOK_RUTAS$
        /// placeholder is replaced with a table name resolved at call time, and the text is
        /// returned without being run.
        /// </summary>
        public string GetScriptNextStep()
        {
            CLS_MAESTRA _MaestraDal;
            _MaestraDal = new CLS_MAESTRA() { ConnectionString = ConnectionString };
            string rutasolicitudesTable = _MaestraDal.GetHeaderTableName(BookName);
            string controlSolicitudTable = _MaestraDal.GetHeaderTableName("controlsolicitud");

            var content_script = Properties.Resources.usp_GetNextStep.
                           Replace("$BOOK_CONTROL$", controlSolicitudTable).
                           Replace("$BOOK_RUTAS$", rutasolicitudesTable);

            return content_script;
        }

        #endregion "Variables de Configuración y métodos"


    }
}
