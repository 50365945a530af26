/*
 * Reads and writes rows of the "controlsolicitud" book, which records each step of a request's
 * processing: its identifiers, action, previous and new status, attempt counter, queue flag, code
 * and message. The constructor resolves the connection string and the physical header table once.
 * Every query afterwards is built as SQL text against that table, with string arguments passed
 * through EscapeSqlValue first. Result rows are turned into CLS_controlsolicitudInfo objects by
 * one of two private mappers. Most methods serialize on a static lock shared by all instances, and
 * rows are soft-deleted by negating NUM_DOC, which the methods that filter on NUM_DOC > 0 then
 * skip.
 */
using System;
using System.Collections.Generic;
using System.Data;
using LORVAVEX.EVRERA.DataAccess;
using LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer;
using LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer;
using System.Text;
using SATProcessCore.EntityObjects.Enums;
using SATProcessCore.EntityObjects;
using SATProcessCore.DataLayer;

namespace LORVAVEX.MINETRA.Satelites.AuditaNET.Core.DataLayer.SATWSProcess {
    
    
    /// <summary>
    /// Most public methods wrap failures in a new Exception whose message is a method-name prefix
    /// plus the inner message. The original exception is attached only in GetAllByIdSolicitud.
    /// </summary>
    public class CLS_controlsolicitudDAL {
        
        /// <summary>
        /// Used to look up the header tables of other books by name, as in
        /// GetHistoryControlByIdSolicitud and GetAllByIdSolicitud. It shares this instance's
        /// connection string.
        /// </summary>
        private LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA MaestraDal;
        
        /// <summary>
        /// Logical book name. It is resolved to the physical header table in the constructor and
        /// passed as-is to the book insert and update functions.
        /// </summary>
        public const string BookName = "controlsolicitud";
        
        /// <summary>
        /// Static, so every instance of this class in the process shares one lock. Reads and writes
        /// made through different instances therefore run one at a time. The history and list
        /// methods run without it.
        /// </summary>
        private static readonly object LockObject = new object();
        
        public SATProcessCore.DataLayer.CLS_SQLFunctions SQLFunctions;
        
        public string ConnectionString { get; set; }
        
        /// <summary>
        /// Physical table that every hand-written query targets, resolved once from BookName.
        /// Several methods check it for empty before running, but not all of them.
        /// </summary>
        public string HeaderTableName = string.Empty;
        
        /// <summary>
        /// A null, empty or whitespace argument falls back to the system-wide connection string.
        /// Any other value is used exactly as given.
        /// </summary>
        public CLS_controlsolicitudDAL(string ConnectionString = "") {
            if ( string.IsNullOrWhiteSpace( ConnectionString)) {
                this.ConnectionString = LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString;
            }
            else {
                this.ConnectionString = ConnectionString;
            }
            // MaestraDal and SQLFunctions must be created after ConnectionString is set, because
            // both are handed that value.
            this.MaestraDal = new LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() { ConnectionString = this.ConnectionString };
            this.SQLFunctions = new SATProcessCore.DataLayer.CLS_SQLFunctions(this.ConnectionString);
            // Resolved here only, so a table renamed later is not seen by this instance until it
            // is rebuilt.
            this.HeaderTableName = this.SQLFunctions.GetHeaderTableName(BookName);
        }
        
        /// <summary>
        /// Doubles each single quote so the value can sit inside a quoted SQL literal. For example,
        /// it's becomes it''s. A null input stays null, and string.Format, string.Concat and +
        /// render null as empty, so a null id ends up compared against ''.
        /// </summary>
        private static string EscapeSqlValue(string value) {
            if (value == null) {
                return null;
            }
            return value.Replace("\'", "\'\'");
        }
        
        /// <summary>
        /// Looks a row up by its SAT request id. If several rows match, the first row the server
        /// returns is used, because no ORDER BY is given. There is no NUM_DOC filter, so
        /// soft-deleted rows can be returned. Returns null when nothing matches.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo GetEntityObject(string Id) {
            try {
                lock (LockObject) {
                    DataTable dtbl = SqlHelper.ExecuteDatatable(string.Format("SELECT * FROM {0} WHERE idsolicitud= \'{1}\';", this.HeaderTableName, EscapeSqlValue(Id)), this.ConnectionString, 999);
                    if (((dtbl != null) 
                                && (dtbl.Rows.Count > 0))) {
                        // Uses the mapper that does not read FHA_ALTA, so FechaAlta keeps its
                        // default value on the returned object.
                        return GetEntityObject(dtbl.Rows[0]);
                    }
                    return null;
                }
            }
            catch (Exception e) {
                throw new Exception(string.Concat("GetEntityObject: ", e.Message));
            }
        }
        
        /// <summary>
        /// Picks, among the rows with this SAT request id and previous status, the first row by
        /// NUM_DOC whose intentos is not above zero. The T-SQL batch copies the matching rows into
        /// #control and walks them in NUM_DOC order, skipping each row with intentos &gt; 0.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo getEntityEstatus(string idsolicitud, int estatus) {
            try {
                lock (LockObject) {
                    StringBuilder sql = new StringBuilder();
                    sql.AppendLine("declare @i int");
                    sql.AppendLine("declare @idsolicitud varchar(50)");
                    sql.AppendLine("declare @estatus int");
                    sql.AppendLine("set @i=0");
                    // The status number is written as a quoted literal and converted implicitly
                    // into the int variable @estatus.
                    sql.AppendLine(string.Format("set @estatus=\'{0}\'", estatus));
                    sql.AppendLine("set @idsolicitud=\'" + EscapeSqlValue(idsolicitud) + "\'");
                    // Only the listed columns are copied into #control, so the row returned below
                    // holds exactly these columns plus the rn column.
                    sql.AppendLine("select NUM_DOC, idsolicitud,idSolicitudUsuario,accion,estatusA,estatusN,resultado,Fecha,FHA_ALTA,intentos,encola,codigo,mensaje  into #control from " + this.HeaderTableName + " where idsolicitud=@idsolicitud and estatusA=@estatus");
                    sql.AppendLine("if(select COUNT(idsolicitud) from #control)>0");
                    sql.AppendLine("begin");
                    sql.AppendLine("while @i<(select COUNT(idsolicitud) from #control)");
                    sql.AppendLine("begin");
                    // @i is zero-based and rn is one-based, hence rn=@i+1. A NULL intentos makes
                    // the comparison unknown, so control takes the else branch and that row is
                    // selected as if it were zero.
                    sql.AppendLine("if(select intentos from (select intentos, ROW_NUMBER() over (order by NUM_DOC) rn from #control) t where rn=@i+1)>0");
                    sql.AppendLine("begin");
                    sql.AppendLine("set @i=@i+1");
                    sql.AppendLine("end");
                    sql.AppendLine("else");
                    sql.AppendLine("begin");
                    // Example: rows with NUM_DOC 10, 12 and 15 and intentos 2, 0 and 0. Row 10 is
                    // skipped and @i becomes 1, then row 12 is selected. Row 15 is never reached.
                    sql.AppendLine("select * from (select *, ROW_NUMBER() over (order by NUM_DOC) rn from #control) t where rn=@i+1");
                    // Setting @i to the row count ends the WHILE right after the first match, so
                    // the batch selects at most one row.
                    sql.AppendLine("set @i=(select COUNT(idsolicitud) from #control)");
                    sql.AppendLine("end");
                    sql.AppendLine("end");
                    sql.AppendLine("end");
                    // With no matching rows this selects from the empty #control, which gives an
                    // empty result and makes the method return null.
                    sql.AppendLine("else");
                    sql.AppendLine("begin");
                    sql.AppendLine("select * from #control");
                    sql.AppendLine("end");
                    // Drops #control explicitly so the temporary table does not persist on the
                    // connection after the batch.
                    sql.AppendLine("drop table #control");
                    DataTable dtbl = SqlHelper.ExecuteDatatable(sql.ToString(), this.ConnectionString, 999);
                    if (((dtbl != null) 
                                && (dtbl.Rows.Count > 0))) {
                        // The extra rn column in the row is ignored, because the mapper reads
                        // columns by name.
                        return GetEntityEstatus(dtbl.Rows[0]);
                    }
                    return null;
                }
            }
            catch (Exception e) {
                throw new Exception(string.Concat("getEntityEstatus: ", e.Message));
            }
        }
        
        /// <summary>
        /// Same row-walking logic as getEntityEstatus, but it matches idSolicitudUsuario, the user
        /// request id, instead of the SAT request id. It also returns the first row by NUM_DOC
        /// whose intentos is not above zero.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo GetControlSolicitudInfo(string idsolicitud, int estatus) {
            try {
                lock (LockObject) {
                    StringBuilder sql = new StringBuilder();
                    sql.AppendLine("declare @i int");
                    sql.AppendLine("declare @idsolicitud varchar(50)");
                    sql.AppendLine("declare @estatus int");
                    sql.AppendLine("set @i=0");
                    sql.AppendLine(string.Format("set @estatus=\'{0}\'", estatus));
                    sql.AppendLine("set @idsolicitud=\'" + EscapeSqlValue(idsolicitud) + "\'");
                    sql.AppendLine("select NUM_DOC, idsolicitud,idSolicitudUsuario,accion,estatusA,estatusN,resultado,Fecha,FHA_ALTA,intentos,encola,codigo,mensaje  into #control from " + this.HeaderTableName + " where idSolicitudUsuario=@idsolicitud and estatusA=@estatus");
                    sql.AppendLine("if(select COUNT(idSolicitudUsuario) from #control)>0");
                    sql.AppendLine("begin");
                    sql.AppendLine("while @i<(select COUNT(idSolicitudUsuario) from #control)");
                    sql.AppendLine("begin");
                    sql.AppendLine("if(select intentos from (select intentos, ROW_NUMBER() over (order by NUM_DOC) rn from #control) t where rn=@i+1)>0");
                    sql.AppendLine("begin");
                    sql.AppendLine("set @i=@i+1");
                    sql.AppendLine("end");
                    sql.AppendLine("else");
                    sql.AppendLine("begin");
                    sql.AppendLine("select * from (select *, ROW_NUMBER() over (order by NUM_DOC) rn from #control) t where rn=@i+1");
                    sql.AppendLine("set @i=(select COUNT(idSolicitudUsuario) from #control)");
                    sql.AppendLine("end");
                    sql.AppendLine("end");
                    sql.AppendLine("end");
                    sql.AppendLine("else");
                    sql.AppendLine("begin");
                    sql.AppendLine("select * from #control");
                    sql.AppendLine("end");
                    sql.AppendLine("drop table #control");
                    DataTable dtbl = SqlHelper.ExecuteDatatable(sql.ToString(), this.ConnectionString, 999);
                    if (((dtbl != null) 
                                && (dtbl.Rows.Count > 0))) {
                        return GetEntityEstatus(dtbl.Rows[0]);
                    }
                    return null;
                }
            }
            catch (Exception e) {
                throw new Exception(string.Concat("GetControlSolicitudInfo: ", e.Message));
            }
        }
        
        /// <summary>
        /// Returns the newest row, meaning the highest NUM_DOC, for this pair of user and SAT
        /// request ids, whatever its status. Soft-deleted rows carry a negative NUM_DOC and
        /// therefore sort last.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo GetLastControlSolicitud(string idSolicitudUsuario, string idSolicitudSAT) {
            try {
                lock (LockObject) {
                    // This exception is thrown inside the try, so callers receive it re-wrapped
                    // with the "getControlSolicitud " prefix.
                    if (string.IsNullOrEmpty(this.HeaderTableName)) {
                        throw new Exception("No se encontro el Book Encabezado");
                    }
                    DataTable dtbl = SqlHelper.ExecuteDatatable(string.Concat("select TOP 1 * FROM ", this.HeaderTableName, 
                                    " WHERE idSolicitudUsuario=\'", EscapeSqlValue(idSolicitudUsuario), "\' AND idsolicitud=\'", EscapeSqlValue(idSolicitudSAT), "\' ORDER BY NUM_DOC DESC"), this.ConnectionString, 999);
                    if (((dtbl != null) 
                                && (dtbl.Rows.Count > 0))) {
                        return GetEntityEstatus(dtbl.Rows[0]);
                    }
                    return null;
                }
            }
            catch (Exception ex) {
                throw new Exception("getControlSolicitud " + ex.Message);
            }
        }
        
        /// <summary>
        /// Same as GetLastControlSolicitud, but it also requires estatusA to equal the enum's
        /// integer value, which is embedded as an unquoted number. It returns the highest NUM_DOC
        /// of that status.
        /// </summary>
        public LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo GetLastControlSolicitudwithEstatus(string idSolicitudUsuario, string idSolicitudSAT, SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status Estatus) {
            try {
                lock (LockObject) {
                    DataTable dtbl = SqlHelper.ExecuteDatatable(string.Format("select TOP 1 * FROM {0} WHERE idSolicitudUsuario=\'{1}\' AND idsolicitud=\'{2}\' and estatusA={3} ORDER BY NUM_DOC DESC", this.HeaderTableName, EscapeSqlValue(idSolicitudUsuario), EscapeSqlValue(idSolicitudSAT), ((int)(Estatus))), this.ConnectionString, 999);
                    if (((dtbl != null) 
                                && (dtbl.Rows.Count > 0))) {
                        return GetEntityEstatus(dtbl.Rows[0]);
                    }
                    return null;
                }
            }
            catch (Exception ex) {
                throw new Exception("getControlSolicitud " + ex.Message);
            }
        }
        
        /// <summary>
        /// Counts the rows for this user request, SAT request and previous status, so each matching
        /// row counts as one attempt.
        /// </summary>
        public int GetCantidadIntentos(string idSolicitudUsuario, string idSolicitud, SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status Estatus) {
            try {
                lock (LockObject) {
                    if (string.IsNullOrEmpty(this.HeaderTableName)) {
                        throw new Exception("No se encontro el Book Encabezado");
                    }
                    DataTable dtbl = SqlHelper.ExecuteDatatable(string.Format("select * from {0} WHERE idSolicitudUsuario = \'{1}\' and idsolicitud = \'{2}\' and estatusA = {3}", this.HeaderTableName, EscapeSqlValue(idSolicitudUsuario), EscapeSqlValue(idSolicitud), ((int)(Estatus))), this.ConnectionString, 999);
                    if (((dtbl != null) 
                                && (dtbl.Rows.Count > 0))) {
                        return dtbl.Rows.Count;
                    }
                    // Zero matches give -1, never 0, so callers must treat -1 as "no rows". For
                    // example, three matching rows return 3 and none return -1.
                    return -1;
                }
            }
            catch (Exception ex) {
                throw new Exception("GetCantidadIntentos " + ex.Message);
            }
        }
        
        /// <summary>
        /// Maps a result row into an entity without reading FHA_ALTA. Each column is read by name
        /// and skipped when DBNull, so that property keeps its default value. A column missing from
        /// the row throws.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo GetEntityObject(DataRow row) {
            if ((row != null)) {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo objEntity = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo();
                if ((row["NUM_DOC"] != System.DBNull.Value)) {
                    objEntity.Id = Convert.ToInt32(row["NUM_DOC"]);
                }
                if ((row["idsolicitud"] != System.DBNull.Value)) {
                    objEntity.Idsolicitud = row["idsolicitud"].ToString();
                }
                if ((row["idSolicitudUsuario"] != System.DBNull.Value)) {
                    objEntity.IdSolicitudUsuario = row["idSolicitudUsuario"].ToString();
                }
                if ((row["accion"] != System.DBNull.Value)) {
                    // Enum.Parse accepts the stored number as text, for example "3", and yields
                    // that enum value even if no member is defined for it. Text that is neither a
                    // number nor a member name throws.
                    objEntity.Accion = ((SATProcessCore.EntityObjects.Enums.Acciones)(Enum.Parse(typeof(SATProcessCore.EntityObjects.Enums.Acciones), row["accion"].ToString())));
                }
                if ((row["estatusA"] != System.DBNull.Value)) {
                    objEntity.EstatusA = ((SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status)(Enum.Parse(typeof(SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status), row["estatusA"].ToString())));
                }
                if ((row["estatusN"] != System.DBNull.Value)) {
                    objEntity.EstatusN = ((SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status)(Enum.Parse(typeof(SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status), row["estatusN"].ToString())));
                }
                if ((row["Fecha"] != System.DBNull.Value)) {
                    objEntity.Fecha = Convert.ToDateTime(row["Fecha"]);
                }
                if ((row["resultado"] != System.DBNull.Value)) {
                    objEntity.Resultado = row["resultado"].ToString();
                }
                if ((row["intentos"] != System.DBNull.Value)) {
                    // intentos and encola are read as double whatever their database type.
                    objEntity.Intentos = Convert.ToDouble(row["intentos"]);
                }
                if ((row["encola"] != System.DBNull.Value)) {
                    objEntity.EnCola = Convert.ToDouble(row["encola"]);
                }
                if ((row["codigo"] != System.DBNull.Value)) {
                    objEntity.Codigo = row["codigo"].ToString();
                }
                if ((row["mensaje"] != System.DBNull.Value)) {
                    objEntity.Mensaje = row["mensaje"].ToString();
                }
                return objEntity;
            }
            // Reached only for a null row, which none of this class's callers pass.
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }
        
        /// <summary>
        /// Same mapping as GetEntityObject(DataRow), plus FHA_ALTA into FechaAlta. This requires
        /// the row to contain an FHA_ALTA column, which every query feeding it selects.
        /// </summary>
        private LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo GetEntityEstatus(DataRow row) {
            if ((row != null)) {
                LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo objEntity = new LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo();
                if ((row["NUM_DOC"] != System.DBNull.Value)) {
                    objEntity.Id = Convert.ToInt32(row["NUM_DOC"]);
                }
                if ((row["idsolicitud"] != System.DBNull.Value)) {
                    objEntity.Idsolicitud = row["idsolicitud"].ToString();
                }
                if ((row["idSolicitudUsuario"] != System.DBNull.Value)) {
                    objEntity.IdSolicitudUsuario = row["idSolicitudUsuario"].ToString();
                }
                if ((row["accion"] != System.DBNull.Value)) {
                    objEntity.Accion = ((SATProcessCore.EntityObjects.Enums.Acciones)(Enum.Parse(typeof(SATProcessCore.EntityObjects.Enums.Acciones), row["accion"].ToString())));
                }
                if ((row["estatusA"] != System.DBNull.Value)) {
                    objEntity.EstatusA = ((SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status)(Enum.Parse(typeof(SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status), row["estatusA"].ToString())));
                }
                if ((row["estatusN"] != System.DBNull.Value)) {
                    objEntity.EstatusN = ((SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status)(Enum.Parse(typeof(SATProcessCore.EntityObjects.Enums.SolicitudSAT.Status), row["estatusN"].ToString())));
                }
                if ((row["Fecha"] != System.DBNull.Value)) {
                    objEntity.Fecha = Convert.ToDateTime(row["Fecha"]);
                }
                if ((row["FHA_ALTA"] != System.DBNull.Value)) {
                    objEntity.FechaAlta = Convert.ToDateTime(row["FHA_ALTA"]);
                }
                if ((row["resultado"] != System.DBNull.Value)) {
                    objEntity.Resultado = row["resultado"].ToString();
                }
                if ((row["intentos"] != System.DBNull.Value)) {
                    objEntity.Intentos = Convert.ToDouble(row["intentos"]);
                }
                if ((row["encola"] != System.DBNull.Value)) {
                    objEntity.EnCola = Convert.ToDouble(row["encola"]);
                }
                if ((row["codigo"] != System.DBNull.Value)) {
                    objEntity.Codigo = row["codigo"].ToString();
                }
                if ((row["mensaje"] != System.DBNull.Value)) {
                    objEntity.Mensaje = row["mensaje"].ToString();
                }
                return objEntity;
            }
            throw new ArgumentNullException("El Valor del registro especificado está vacio.");
        }
        
        /// <summary>
        /// Sends eleven field values to the book insert routine. NUM_DOC and FHA_ALTA are not in
        /// the list. The enum values are sent as their integer text, for example the action 2
        /// becomes "2". Returns whatever InsertinBook returns, or 0 when the entity is null or
        /// HeaderTableName is empty.
        /// </summary>
        public int Insert(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo controlsolicitud) {
            try {
                lock (LockObject) {
                    if ((controlsolicitud != null)) {
                        List<CLS_FieldValues> ListFV = new List<CLS_FieldValues>();
                        ListFV.Add(new CLS_FieldValues("idsolicitud", controlsolicitud.Idsolicitud, ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("idSolicitudUsuario", controlsolicitud.IdSolicitudUsuario, ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("accion", ((int)controlsolicitud.Accion).ToString(), ModEnums.FieldType.Integer));
                        ListFV.Add(new CLS_FieldValues("estatusA", ((int)controlsolicitud.EstatusA).ToString(), ModEnums.FieldType.Integer));
                        ListFV.Add(new CLS_FieldValues("estatusN", ((int)controlsolicitud.EstatusN).ToString(), ModEnums.FieldType.Integer));
                        // Fecha, Intentos and EnCola are turned into text with the current
                        // culture's default formatting before being handed to the book layer.
                        ListFV.Add(new CLS_FieldValues("Fecha", controlsolicitud.Fecha.ToString().Trim(), ModEnums.FieldType.Date));
                        ListFV.Add(new CLS_FieldValues("resultado", controlsolicitud.Resultado, ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("intentos", controlsolicitud.Intentos.ToString().Trim(), ModEnums.FieldType.Integer));
                        ListFV.Add(new CLS_FieldValues("encola", controlsolicitud.EnCola.ToString().Trim(), ModEnums.FieldType.Integer));
                        ListFV.Add(new CLS_FieldValues("codigo", controlsolicitud.Codigo, ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("mensaje", controlsolicitud.Mensaje, ModEnums.FieldType.STRING));
                        // This gate only checks that the table name was resolved. The insert
                        // itself is addressed by BookName, not by the table name.
                        if (!string.IsNullOrEmpty(this.HeaderTableName)) {
                            return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.InsertinBook(BookName, ListFV, null, this.ConnectionString);
                        }
                    }
                }
            }
            catch ( Exception exp) {
                // Only the message is kept. The original exception type and stack trace are not
                // passed on.
                throw new Exception( exp.Message);
            }
            return 0;
        }
        
        /// <summary>
        /// Writes the same eleven fields back to the row whose NUM_DOC equals controlsolicitud.Id.
        /// Returns whatever UpdateinBook returns, or 0 when the entity is null or the table name is
        /// empty.
        /// </summary>
        public int Update(LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo controlsolicitud) {
            try {
                lock (LockObject) {
                    if ((controlsolicitud != null)) {
                        List<CLS_FieldValues> ListFV = new List<CLS_FieldValues>();
                        ListFV.Add(new CLS_FieldValues("idsolicitud", controlsolicitud.Idsolicitud, ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("idSolicitudUsuario", controlsolicitud.IdSolicitudUsuario, ModEnums.FieldType.STRING));
                        // In this list accion, estatusA and estatusN are declared as STRING, while
                        // Insert declares them Integer. In both cases the value is the enum's
                        // integer text.
                        ListFV.Add(new CLS_FieldValues("accion", ((int)controlsolicitud.Accion).ToString(), ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("estatusA", ((int)controlsolicitud.EstatusA).ToString(), ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("estatusN", ((int)controlsolicitud.EstatusN).ToString(), ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("Fecha", controlsolicitud.Fecha.ToString().Trim(), ModEnums.FieldType.Date));
                        ListFV.Add(new CLS_FieldValues("resultado", controlsolicitud.Resultado, ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("intentos", controlsolicitud.Intentos.ToString().Trim(), ModEnums.FieldType.Integer));
                        ListFV.Add(new CLS_FieldValues("encola", controlsolicitud.EnCola.ToString().Trim(), ModEnums.FieldType.Integer));
                        ListFV.Add(new CLS_FieldValues("codigo", controlsolicitud.Codigo, ModEnums.FieldType.STRING));
                        ListFV.Add(new CLS_FieldValues("mensaje", controlsolicitud.Mensaje, ModEnums.FieldType.STRING));
                        if (!string.IsNullOrEmpty(this.HeaderTableName)) {
                            // controlsolicitud.Id is the NUM_DOC read by the mappers, so the
                            // entity should come from one of this class's queries.
                            return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.Functions.UpdateinBook(BookName, ListFV, null, controlsolicitud.Id, this.ConnectionString);
                        }
                    }
                }
            }
            catch ( Exception exp) {
                throw new Exception( exp.Message);
            }
            return 0;
        }
        
        /// <summary>
        /// Soft delete that flips the sign of NUM_DOC, so 42 becomes -42. Methods that filter
        /// NUM_DOC &gt; 0 then skip the row. Calling it again with 42 matches nothing, and Id is
        /// embedded unquoted as a number.
        /// </summary>
        public int Delete(int Id) {
            lock (LockObject) {
                // The value returned is whatever SqlHelper.ExecuteNonQuery reports for the whole
                // batch, converted to int.
                return System.Convert.ToInt32( SqlHelper.ExecuteNonQuery(string.Format("UPDATE {0} SET NUM_DOC = NUM_DOC * -1 WHERE NUM_DOC = {1}; SELECT @@RowCount ", this.HeaderTableName, Id), this.ConnectionString, 999));
            }
        }
        
        /// <summary>
        /// Physically deletes every row with this SAT request id, including soft-deleted ones.
        /// </summary>
        public int EliminarRegistro(string idSolicitud) {
            lock (LockObject) {
                return Convert.ToInt32(SqlHelper.ExecuteNonQuery(string.Format("DELETE FROM {0} WHERE {1} = \'{2}\'", this.HeaderTableName, "idsolicitud", EscapeSqlValue(idSolicitud)), this.ConnectionString, 999));
            }
        }
        
        /// <summary>
        /// Builds a display history for a SAT request by joining each row with the Estatus and
        /// Accion books, whose header tables are resolved through MaestraDal on every call. Rows
        /// come in NUM_DOC order, including negated NUM_DOC rows.
        /// </summary>
        public DataTable GetHistoryControlByIdSolicitud(string idSolicitud) {
            string estatusHeader = MaestraDal.GetHeaderTableName("Estatus");
            string accionHeader = MaestraDal.GetHeaderTableName("Accion");
            string estatusAColumn = "estatusA";
            StringBuilder sql = new StringBuilder();
            sql.AppendLine("SELECT ");
            // For previous statuses 0, 1 and 2 the shown date is FHA_CAMBIO, or FHA_ALTA when
            // FHA_CAMBIO is NULL. Every other status shows Fecha. For example, a row with estatusA
            // 1 and no FHA_CAMBIO shows its FHA_ALTA.
            sql.AppendLine("CASE WHEN C." + estatusAColumn + " = 0 OR C." + estatusAColumn + " = 1 OR C." + estatusAColumn + " = 2 THEN");
            sql.AppendLine("     CASE WHEN C.FHA_CAMBIO IS NULL THEN C.FHA_ALTA ELSE C.FHA_CAMBIO END");
            sql.AppendLine("ELSE");
            sql.AppendLine("     C.Fecha");
            sql.AppendLine("END AS Fecha, ");
            sql.AppendLine("C.resultado AS Resultado, ");
            sql.AppendLine("S.Estatus AS Estatus, ");
            sql.AppendLine("A.Accion AS Accion, ");
            sql.AppendLine("C.intentos AS Intentos, ");
            sql.AppendLine("C.mensaje AS Mensaje ");
            sql.AppendLine("FROM " + this.HeaderTableName + " C ");
            // These are inner joins, so a row whose estatusA has no TEstatus match, or whose
            // accion has no TAccion match, is left out of the history.
            sql.AppendLine("INNER JOIN " + estatusHeader + " S ON C." + estatusAColumn + " = S.TEstatus ");
            sql.AppendLine("INNER JOIN " + accionHeader + " A ON C.accion = A.TAccion ");
            sql.AppendLine("WHERE IdSolicitud = \'" + EscapeSqlValue(idSolicitud) + "\'");
            sql.AppendLine("ORDER BY C.NUM_DOC ");
            return SqlHelper.ExecuteDatatable(sql.ToString(), this.ConnectionString, 999);
        }
        
        /// <summary>
        /// Returns all live rows of a SAT request in NUM_DOC order as entities without FechaAlta.
        /// When nothing matches, the list is empty. The query runs without the shared lock.
        /// </summary>
        public List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo> GetAllByIdSolicitud(string idSolicitud) {
            try {
                List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo> result = new List<LORVAVEX.MINETRA.Satelites.AuditaNET.Core.EntityObjects.SATWSProcess.CLS_controlsolicitudInfo>();
                // The header table is resolved again through MaestraDal instead of reusing
                // HeaderTableName, so this method sees the table's current mapping.
                string BookNameHeader = MaestraDal.GetHeaderTableName(BookName);
                StringBuilder sql = new StringBuilder();
                sql.AppendLine("SELECT");
                sql.AppendLine("*");
                sql.AppendLine("FROM " + BookNameHeader);
                // Excludes rows soft-deleted by Delete, whose NUM_DOC is negative.
                sql.AppendLine("WHERE NUM_DOC > 0");
                sql.AppendLine("AND idsolicitud = \'" + EscapeSqlValue(idSolicitud) + "\'");
                sql.AppendLine("ORDER BY NUM_DOC");
                sql.AppendLine("");
                DataTable dtbl = SqlHelper.ExecuteDatatable(sql.ToString(), this.ConnectionString, 999);
                foreach (DataRow row in dtbl.Rows) {
                    result.Add(GetEntityObject(row));
                }
                return result;
            }
            catch ( Exception ex) {
                throw new Exception("GetAllByIdSolicitud:" + ex.Message, ex);
            }
        }
        
        /// <summary>
        /// Physically deletes the rows of a user request that have not yet been bound to a SAT
        /// request. ISNULL(idsolicitud, '') = '' treats NULL and the empty string alike, and rows
        /// that do have a SAT request id are kept.
        /// </summary>
        public int DeleteRegistersByUserRequestID(string UserRequestID) {
            lock (LockObject) {
                StringBuilder sbQuery = new StringBuilder();
                sbQuery.AppendLine("DELETE FROM " + this.HeaderTableName);
                sbQuery.AppendLine("WHERE idSolicitudUsuario = \'" + EscapeSqlValue(UserRequestID) + "\'");
                sbQuery.AppendLine("AND ISNULL(idsolicitud, \'\') = \'\'");
                return System.Convert.ToInt32(SqlHelper.ExecuteNonQuery(sbQuery.ToString(), this.ConnectionString, 999));
            }
        }
        
        /// <summary>
        /// Re-points every live row of a SAT request to another user request id. The affected-row
        /// count is discarded, so callers cannot tell whether any row matched.
        /// </summary>
        public void ReassignUserRequestToSATRequest(string satRequestGuid, string newUserRequestGuid) {
            lock (LockObject) {
                StringBuilder sbQuery = new StringBuilder();
                sbQuery.AppendLine("UPDATE " + this.HeaderTableName);
                sbQuery.AppendLine("SET idSolicitudUsuario = \'" + EscapeSqlValue(newUserRequestGuid) + "\'");
                sbQuery.AppendLine("WHERE idsolicitud = \'" + EscapeSqlValue(satRequestGuid) + "\' AND");
                // Soft-deleted rows have a negative NUM_DOC and keep their old user request id.
                sbQuery.AppendLine("NUM_DOC > 0");
                SqlHelper.ExecuteNonQuery(sbQuery.ToString(), this.ConnectionString, 999);
            }
        }
    }
}
